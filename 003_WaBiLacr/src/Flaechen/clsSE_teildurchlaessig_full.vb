' Computes the precipitation split for a surface element under ISystemelement along the same path
' as the Rasengitter element: inputs in, three factors out, normalisation, then mm and m³ volumes.
' Only the regression formulas differ. Here gef enters through Math.Exp(constant / gef) and kff
' through Math.Log(kff), so fewer input values give finite results. Callers must set Parameter,
' Niederschlag_mm, Verdunstung_mm_pot and Groesse_m2 before calling CalculateAufteilungsfaktoren,
' which overwrites every factor and volume property it computes.
Imports System.ComponentModel

Namespace Flaechen
    Public Class clsSE_teildurchlaessig_full
        Implements ISystemelement


        ''' <summary>
        ''' Read by position in CalculateAufteilungsfaktoren: entry 0 is kff, entry 1 is nied and
        ''' entry 2 is gef. At least three entries are required.
        ''' </summary>
        Private _Parameter As BindingList(Of clsParameter)
        Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
            Set(value As BindingList(Of clsParameter))
                _Parameter = value
            End Set
            Get
                Return _Parameter
            End Get
        End Property
        Private _kfWert_mmh As Double = 36
        Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
            Set(value As Double)
                _kfWert_mmh = value
            End Set
            Get
                Return _kfWert_mmh
            End Get
        End Property
        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
        ''' <summary>
        ''' Fixed at False regardless of Groesse_m2.
        ''' </summary>
        Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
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
        Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
        Public Property SystemVariante As clsSystemVariante Implements iSystemelement.SystemVariante
        ''' <summary>
        ''' Returns "" when every step succeeds and ex.ToString otherwise. The caller has to check
        ''' the returned string, since Fehlermeldung is not written here.
        ''' </summary>
        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
            Dim strTMP As String

            Try
                ' A Nothing list, or one with fewer than three entries, throws here before any
                ' property is written.
                Dim kff = Me._Parameter(0).Wert
                Dim nied = Me._Parameter(1).Wert
                Dim gef = Me._Parameter(2).Wert

                '----------------------------------------------------------------------------------------------------------------
                'Die Formeln stammen vom Excel und wurden anhand der Versuchsergebnisse kalibriert (20.05.2019)
                '----------------------------------------------------------------------------------------------------------------
                Me.aAbfluss = 0.01753 * Math.Exp(4.576 / gef) + 0.000001969 * Me.Niederschlag_mm + -0.005116 * Math.Log(kff) + -0.0001051 * nied
                ' nied enters aAbfluss and aGWN only as a linear term. Niederschlag_mm must be
                ' above 0 for its logarithm here and in aVerdunstung to stay finite.
                Me.aGWN = -0.6703502 * Math.Exp(0.1122885 / gef) + 0.2468883 * Math.Log(Me.Niederschlag_mm) + -0.0003938 * Me.Verdunstung_mm_pot + 0.0017083 * kff + -0.0015998 * nied
                ' Also takes Math.Log of Verdunstung_mm_pot and of nied, so either at 0 gives
                ' -Infinity. For example, Niederschlag_mm = 1, Verdunstung_mm_pot = 1 and nied = 1
                ' reduce all three logs to 0, leaving 0.2111 + 0.0006249 * kff - 0.000002806 *
                ' gef.
                Me.aVerdunstung = 0.2111 + -0.2544 * Math.Log(Me.Niederschlag_mm) + 0.2073 * Math.Log(Me.Verdunstung_mm_pot) + 0.0006249 * kff + 0.123 * Math.Log(nied) + -0.000002806 * gef

                '----------------------------------------------------------------------------------------------------------------
                clsSystemelement.NormlizeAufteilungsfaktoren(Me.aAbfluss, Me.aGWN, Me.aVerdunstung, 0)
                '----------------------------------------------------------------------------------------------------------------

                '----------------------------------------------------------------------------------------------------------------
                'Aufteilung der Niederschlags-Zuflüsse in mm
                '---------------------------------------------------------------------------------------------------------------- 
                Me.Zufluss_mm = Me.Niederschlag_mm             'Der Zufluss über Niederschlag kommt von ausßerhalb des Gerinnes und ist zunächst mal ein Verlust für den Wasserkreislauf (wird später evtl. durch Flächen mit Zufluss kompensiert)

                ' Each share is precipitation times its factor; for example, Niederschlag_mm = 800
                ' and aGWN = 0.25 give GWN_mm = 200.
                Me.Abfluss_mm = (Me.Niederschlag_mm) * Me.aAbfluss
                Me.GWN_mm = (Me.Niederschlag_mm) * Me.aGWN
                Me.Verdunstung_mm = (Me.Niederschlag_mm) * Me.aVerdunstung
                '----------------------------------------------------------------------------------------------------------------

                '----------------------------------------------------------------------------------------------------------------
                'Umrechnen auf Zuflüsse in m³
                '----------------------------------------------------------------------------------------------------------------
                Me.Zufluss_m3 = Me.Niederschlag_mm / 1000 * Me.Groesse_m2

                ' Dividing by 1000 converts mm times m² into m³, so GWN_mm = 200 over Groesse_m2 =
                ' 500 gives GWN_m3 = 100.
                Me.Abfluss_m3 = Me.Groesse_m2 * Me.Abfluss_mm / 1000
                Me.GWN_m3 = Me.Groesse_m2 * Me.GWN_mm / 1000
                Me.Verdunstung_m3 = Me.Groesse_m2 * Me.Verdunstung_mm / 1000
                '----------------------------------------------------------------------------------------------------------------
                strTMP = ""
            Catch ex As Exception
                strTMP = ex.ToString
            End Try

            Return strTMP
        End Function


        Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
    End Class


End Namespace
