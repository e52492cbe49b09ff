' Computes the same runoff, recharge and evaporation split as clsSE_Flachdach, but with a
' regression over three parameters plus precipitation and potential evaporation.
' CalculateAufteilungsfaktoren first sets the inflow from precipitation and area. It then replaces
' zero or non-positive divisor and logarithm arguments with a tiny value and evaluates the runoff
' formula, giving the rest to evaporation. The factors are normalized, and the volumes are taken
' as Zufluss_m3 times each factor, so Zufluss_m3 must be assigned before those lines run.
Imports System.ComponentModel

Namespace Flaechen
Public Class clsSE_Gruendach
    Implements ISystemelement

    'Berechnung Aufteilungsfaktoren
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            ' Parameter needs at least three entries in fixed order: index 0 is storage, 1 is
            ' intensity, 2 is root depth. A shorter list throws, and the exception text is
            ' returned.
            Dim Intensitaet_Intervall As Double = _Parameter.Item(1).Wert
            Dim Speicher As Double = _Parameter.Item(0).Wert
            Dim wrbDurchwurzelungstiefe As Double = _Parameter.Item(2).Wert

            Zufluss_mm = Niederschlag_mm
            Zufluss_m3 = Groesse_m2 * Niederschlag_mm / 1000

            'Berechnung Aufteilungsfaktoren mit den Parameter
            Dim Niederschlag As Double = Niederschlag_mm
            Dim Verdunstung_pot_mm As Double = Verdunstung_mm_pot

            'Treten Deivision durch NULL auf werden diese unterdrückt
            Dim Speicher1 As Double = If(Speicher = 0, 0.000000000001, Speicher)
            Dim Intensitaet1 As Double = If(Intensitaet_Intervall > 0, Intensitaet_Intervall, 0.000000000001)
            Dim Niederschlag1 As Double = If(Niederschlag > 0, Niederschlag, 0.000000000001)

            ' The linear and squared terms use the unguarded Niederschlag. As an example, depth
            ' 0.1, intensity 1, storage 0.3, precipitation 800 and potential evaporation 600 give
            ' about 1.23. That makes aVerdunstung about −0.23 before normalization.
            aAbfluss = -8.3518 -
                        0.2455 * wrbDurchwurzelungstiefe -
                        0.1095 * Math.Log(Intensitaet1) -
                        0.05748 / Speicher1 -
                        0.4256 * Speicher1 +
                        1.781 * Math.Log(Niederschlag1) -
                        0.002133 * Niederschlag +
                        0.00000077488 * (Niederschlag - Verdunstung_pot_mm) ^ 2 -
                        0.0005051 * Verdunstung_pot_mm

            ' With recharge fixed at zero and evaporation as the remainder, the three factors add
            ' up to 1 before normalization.
            aGWN = 0.0
            aVerdunstung = 1 - aAbfluss

            ' Locals go to the normalizer and are copied back afterwards; the adjusted withdrawal
            ' value is dropped and aEntnahme is left unchanged.
            Dim dbAbfluss As Double = aAbfluss
            Dim dbGWN As Double = aGWN
            Dim dbVerdunstung As Double = aVerdunstung
            Dim dbEntnahme As Double = 0
            clsSystemelement.NormlizeAufteilungsfaktoren(dbAbfluss, dbGWN, dbVerdunstung, dbEntnahme)
            aVerdunstung = dbVerdunstung
            aGWN = dbGWN
            aAbfluss = dbAbfluss

            ' Volumes come from Zufluss_m3 rather than from area and mm. This equals Groesse_m2 ×
            ' Zufluss_mm / 1000 × factor only because both inflow fields were set from the same
            ' precipitation above.
            GWN_m3 = Zufluss_m3 * aGWN
            Abfluss_m3 = Zufluss_m3 * aAbfluss
            Verdunstung_m3 = Zufluss_m3 * aVerdunstung
            GWN_mm = Zufluss_mm * aGWN
            Abfluss_mm = Zufluss_mm * aAbfluss
            Verdunstung_mm = Zufluss_mm * aVerdunstung
            ' Returns an empty string on success or the exception text on failure. Fields assigned
            ' before a failure keep their new values.
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function

#Region "Berechnung Parameter"

#Region "Eigenschaften"
    ''' <summary>
    ''' kf-Wert nach Berechung in Abhängigkeit des Bodens
    ''' </summary>
    Private _kfWert_mmh As Double = 36
    ''' <summary>
    ''' The default of 36 is not read by CalculateAufteilungsfaktoren here; it is only stored for
    ''' callers of the interface.
    ''' </summary>
    Public Property kfWert_mmh() As Double Implements ISystemelement.kfWert_mmh
        Get
            Return _kfWert_mmh
        End Get
        Set(ByVal value As Double)
            _kfWert_mmh = value
        End Set
    End Property


    '###########################################################################################################
    '####################################Berechnung Parameter###################################################
    Private _Parameter As BindingList(Of clsParameter)
    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            Return _Parameter
        End Get
        Set(value As BindingList(Of clsParameter))
            _Parameter = value
        End Set
    End Property

#End Region

#End Region

#Region "Berechnung Seweage"
#Region "Eigenschaften"
    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2

    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

    ''' <summary>
    ''' Ausgabestring der prüft ob Flächengröße größer als Null ist
    ''' </summary>
    Public ReadOnly Property IsGroesse_null() As Boolean Implements ISystemelement.IsGroesse_null
        Get
            ' Always False, independent of Groesse_m2.
            Return False
        End Get
    End Property

    Public Property ID As Integer Implements ISystemelement.ID

    Public Property Name As String

    Public Property ElementTyp As String Implements ISystemelement.ElementTyp

    Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption

    Public Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn

    Public Property Gleichung As String Implements ISystemelement.Gleichung

    Public Property aAbfluss As Double Implements ISystemelement.aAbfluss

    Public Property aGWN As Double Implements ISystemelement.aGWN

    Public Property aVerdunstung As Double Implements ISystemelement.aVerdunstung

    Public Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm

    Public Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot

    Public Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3

    Public Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm

    Public Property Abfluss_m3 As Double Implements ISystemelement.Abfluss_m3

    Public Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm

    Public Property GWN_m3 As Double Implements ISystemelement.GWN_m3

    Public Property GWN_mm As Double Implements ISystemelement.GWN_mm

    Public Property Verdunstung_m3 As Double Implements ISystemelement.Verdunstung_m3

    Public Property Verdunstung_mm As Double Implements ISystemelement.Verdunstung_mm

    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme

    Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3

    Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm

    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung

    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region

#End Region
End Class
End Namespace
