' Models one surface element as an ISystemelement whose CalculateAufteilungsfaktoren splits
' precipitation into runoff, groundwater recharge and evaporation. The caller sets Parameter,
' Niederschlag_mm, Verdunstung_mm_pot and Groesse_m2 first. The calculation reads them, writes the
' factors aAbfluss, aGWN and aVerdunstung, and then derives the mm and m³ volumes from those
' factors. The factors come from logarithmic regression terms over the three parameter values and
' the climate inputs, and pass through clsSystemelement.NormlizeAufteilungsfaktoren before they
' are multiplied out.
Imports System.ComponentModel

Namespace Flaechen
    Public Class clsSE_teildurchlaessig_Rasengitter
        Implements ISystemelement
        ''' <summary>
        ''' Backing list for Parameter. CalculateAufteilungsfaktoren reads entries 0, 1 and 2 by
        ''' position, so the list must hold at least three entries in that order.
        ''' </summary>
        Private _Parameter As BindingList(Of clsParameter)
        Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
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
        Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
        ''' <summary>
        ''' Always reports False for this element type, whatever Groesse_m2 holds.
        ''' </summary>
        ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
                Return False
            End Get
        End Property
        Property ID As Integer Implements ISystemelement.ID
        Property Name As String
        Property ElementTyp As String Implements ISystemelement.ElementTyp
        Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
        Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn
        Property Gleichung As String Implements ISystemelement.Gleichung
        Property aAbfluss As Double Implements ISystemelement.aAbfluss
        Property aGWN As Double Implements ISystemelement.aGWN
        Property aVerdunstung As Double Implements ISystemelement.aVerdunstung
        Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm
        Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot
        Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3
        Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm
        Property Abfluss_m3 As Double Implements ISystemelement.Abfluss_m3
        Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm
        Property GWN_m3 As Double Implements ISystemelement.GWN_m3
        Property GWN_mm As Double Implements ISystemelement.GWN_mm
        Property Verdunstung_m3 As Double Implements ISystemelement.Verdunstung_m3
        Property Verdunstung_mm As Double Implements ISystemelement.Verdunstung_mm
        Property aEntnahme As Double Implements ISystemelement.aEntnahme
        Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
        Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm
        Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung
        Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
        Property SystemVariante As clsSystemVariante Implements iSystemelement.SystemVariante
        ''' <summary>
        ''' Returns an empty string on success and the full exception text on failure. The text goes
        ''' back to the caller rather than into Fehlermeldung.
        ''' </summary>
        Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
            Dim strTMP As String
            Try
                ' If the list is Nothing or has fewer than three entries, this line throws before
                ' any output is written, and control passes to the Catch branch.
                Dim kff = Me._Parameter(0).Wert
                Dim nied = Me._Parameter(1).Wert
                ' nied and gef enter aAbfluss through Math.Log, and a value of 0 or below gives
                ' -Infinity or NaN rather than an exception. For example, nied = 1, gef = 1 and
                ' kff = 0 leave aAbfluss = 0.145704.
                Dim gef = Me._Parameter(2).Wert

                '----------------------------------------------------------------------------------------------------------------
                'Die Formeln stammen vom Excel und wurden anhand der Versuchsergebnisse kalibriert (20.05.2019)
                '----------------------------------------------------------------------------------------------------------------
                Me.aAbfluss = 0.145704 _
                            - 0.059177 * Math.Log(nied) _
                            - 0.050531 * Math.Log(gef) _
                            - 0.007354 * kff
                ' Uses Math.Log(1 + kff), so kff = 0 adds nothing, and it uses Me.Niederschlag_mm
                ' rather than nied. With kff = 0 and Niederschlag_mm = 1, both log terms vanish
                ' and aGWN = -0.02927 - 0.000269 * Verdunstung_mm_pot + 0.05222 * gef.
                Me.aGWN = -0.02927 _
                        - 0.09913 * Math.Log(1 + kff) _
                        + 0.1483 * Math.Log(Me.Niederschlag_mm) _
                        - 0.000269 * Me.Verdunstung_mm_pot _
                        + 0.05222 * gef
                ' Carries the same two logarithms as aGWN with opposite signs. Niederschlag_mm = 0
                ' makes Math.Log return -Infinity, which turns aGWN into -Infinity and
                ' aVerdunstung into +Infinity without raising an error.
                Me.aVerdunstung = 1.106 _
                                + 0.1131 * Math.Log(1 + kff) _
                                - 0.1625 * Math.Log(Me.Niederschlag_mm) _
                                + 0.0001282 * Me.Verdunstung_mm_pot _
                                + 0.2848 * gef

                '----------------------------------------------------------------------------------------------------------------
                Call clsSystemelement.NormlizeAufteilungsfaktoren(Me.aAbfluss, Me.aGWN, Me.aVerdunstung, 0)
                '----------------------------------------------------------------------------------------------------------------

                '----------------------------------------------------------------------------------------------------------------
                'Aufteilung der Niederschlags-Zuflüsse in mm
                '---------------------------------------------------------------------------------------------------------------- 
                Me.Zufluss_mm = Me.Niederschlag_mm             'Der Zufluss über Niederschlag kommt von ausßerhalb des Gerinnes und ist zunächst mal ein Verlust für den Wasserkreislauf (wird später evtl. durch Flächen mit Zufluss kompensiert)

                ' The split runs after the normalisation call, so the mm values use the factors as
                ' they stand after that call. For example, Niederschlag_mm = 600 and aAbfluss =
                ' 0.1 give Abfluss_mm = 60.
                Me.Abfluss_mm = (Me.Niederschlag_mm) * Me.aAbfluss
                Me.GWN_mm = (Me.Niederschlag_mm) * Me.aGWN
                Me.Verdunstung_mm = (Me.Niederschlag_mm) * Me.aVerdunstung
                '----------------------------------------------------------------------------------------------------------------

                '----------------------------------------------------------------------------------------------------------------
                'Umrechnen auf Zuflüsse in m³
                '----------------------------------------------------------------------------------------------------------------
                Me.Zufluss_m3 = Me.Niederschlag_mm / 1000 * Me.Groesse_m2

                ' Millimetres times square metres divided by 1000 give cubic metres, so Groesse_m2
                ' = 1000 with Abfluss_mm = 60 gives Abfluss_m3 = 60. Zufluss_m3 follows the same
                ' rule from Niederschlag_mm.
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
