' Splits the precipitation on a surface into runoff, groundwater recharge and evaporation for the
' ISystemelement contract. CalculateAufteilungsfaktoren reads storage from the first Parameter
' entry and gets the runoff factor from a regression on precipitation, potential evaporation and
' storage. It fixes recharge at zero, gives the remainder to evaporation and passes the three
' factors through clsSystemelement.NormlizeAufteilungsfaktoren. It then scales them into mm and,
' with Groesse_m2, into m³. Niederschlag_mm, Verdunstung_mm_pot, Groesse_m2 and Parameter must be
' set before the call; the auto-properties only hold values.
Imports System.ComponentModel

Namespace Flaechen
Public Class clsSE_Flachdach
    Implements ISystemelement

    ''' <summary>
    ''' The initial 0.6 is overwritten by the first parameter before the formula reads it, so it
    ''' never reaches the result.
    ''' </summary>
    Private Speicher As Double = 0.6
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try

            ' Parameter must be non-Nothing with at least one entry, or the read throws and the
            ' exception text is returned. The formula takes Log(Speicher + 1), so storage at or
            ' below -1 yields -Infinity or NaN.
            Speicher = _Parameter.Item(0).Wert

            'Berechnung Abflussbeiwert aus der Excel-Datei
            aAbfluss = 0.8658 + 0.0001659 * Niederschlag_mm - 0.00009945 * Verdunstung_mm_pot - 0.1542 * Math.Log(Speicher + 1)

            aGWN = 0
            ' Evaporation takes whatever runoff leaves. For example, Niederschlag 800, Verdunstung
            ' 600 and Speicher 0.6 give aAbfluss ≈ 0.8658 + 0.1327 − 0.0597 − 0.0725 ≈ 0.866 and
            ' aVerdunstung ≈ 0.134 before normalization.
            aVerdunstung = 1 - aAbfluss

            ' Locals are handed to the normalizer and copied back afterwards. The withdrawal slot
            ' starts at zero, and whatever the method leaves there is discarded, so aEntnahme
            ' stays untouched.
            Dim aab As Double = aAbfluss
            Dim agn As Double = aGWN
            Dim av As Double = aVerdunstung
            Dim ae As Double = 0
            clsSystemelement.NormlizeAufteilungsfaktoren(aab, agn, av, ae)
            aVerdunstung = av
            aGWN = agn
            aAbfluss = aab

            ' The mm outputs are precipitation times each factor. The m³ outputs divide mm by 1000
            ' and multiply by area: 800 mm on 100 m² gives Zufluss_m3 = 80 and, at 0.866,
            ' Abfluss_m3 ≈ 69.3.
            Zufluss_mm = Niederschlag_mm
            Abfluss_mm = Niederschlag_mm * aAbfluss
            GWN_mm = Niederschlag_mm * aGWN
            Verdunstung_mm = Niederschlag_mm * aVerdunstung

            Zufluss_m3 = ((Niederschlag_mm / 1000.0) * Groesse_m2)
            Abfluss_m3 = (Groesse_m2 * Abfluss_mm / 1000.0)
            GWN_m3 = (Groesse_m2 * GWN_mm / 1000.0)
            Verdunstung_m3 = (Groesse_m2 * Verdunstung_mm / 1000.0)

            ' An empty string signals success. On failure the caller gets the exception text, and
            ' properties assigned before the throw keep their new values.
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

#Region "Eigenschaften"

    '###########################################################################################################
    '####################################Berechnung Parameter###################################################
    Private _Parameter As BindingList(Of clsParameter)

#Region "Eigenschaften"
    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            Return _Parameter
        End Get
        Set(value As BindingList(Of clsParameter))
            _Parameter = value
        End Set
    End Property


    ''' <summary>
    ''' kf-Wert nach Berechung in Abhängigkeit des Bodens
    ''' </summary>
    Private _kfWert_mmh As Double = 36
    Public Property kfWert_mmh() As Double Implements ISystemelement.kfWert_mmh
        Get
            Return _kfWert_mmh
        End Get
        Set(ByVal value As Double)
            _kfWert_mmh = value
        End Set
    End Property


#End Region

#Region "Berechnung Seweage"

    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2

    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

    ''' <summary>
    ''' Ausgabestring der prüft ob Flächengröße größer als Null ist
    ''' </summary>
    Public ReadOnly Property IsGroesse_null() As Boolean Implements ISystemelement.IsGroesse_null
        Get
            ' Returns False whatever Groesse_m2 holds.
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


#End Region

#Region "Berechnung Entnahme"
    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme

    Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3

    Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm

    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung

    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region

#End Region
End Class

End Namespace
