' Works out how a swale-trench element's inflow splits into runoff, groundwater recharge and
' evaporation. Each method takes its inputs from the properties on the element.
' CalculateAufteilungsfaktoren derives the upstream area's runoff share and the element's size
' relative to it. It then sizes the element if needed and checks that size with Check_kfGroesse.
' It finishes with either fixed factors or regression factors, scaled to m³ and mm. The first
' entry of Parameter is shared state: the kfWert_mmh setter writes it, the calculation reads it as
' the swale depth, and Check_kfGroesse derives its size limits from it.
Namespace Flaechen
Public Class clsSE_MuldenRigole
    Implements ISystemelement


    'Die Muldenrigole entwasser ihr Niederschlag in die Mulde, bis diese überläuft. Dann fliest das Wasser zum 
    'Rigolenelement. In der Mulde muss genung platz vohanden sein, sonst ist die Anlage zu klein

    Dim a_EZG As Double

    ''' <summary>
    ''' Must hold at least one entry before Groesse_m2 is set, because that setter reads
    ''' _Parameter(0) through Check_kfGroesse.
    ''' </summary>
    Private _Parameter As System.ComponentModel.BindingList(Of clsParameter)
    Public Property Parameter As Global.System.ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            Return _Parameter
        End Get
        Set(ByVal value As Global.System.ComponentModel.BindingList(Of clsParameter))
            _Parameter = value
        End Set
    End Property

    ''' <summary>
    ''' Allowed range for relGroese in percent, recomputed by each Check_kfGroesse call from
    ''' _Parameter(0).Wert.
    ''' </summary>
    Dim Groesse_rel_Min As Double
    Dim Groesse_rel_Max As Double
    ''' <summary>
    ''' Starts as NaN and is only set by CalculateAufteilungsfaktoren, so Check_kfGroesse returns
    ''' False until a calculation has run.
    ''' </summary>
    Dim relGroese As Double = Double.NaN

    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Get
            Return _Groesse_m2
        End Get
        Set(value As Double)
            _Groesse_m2 = value
            ' The Boolean result is discarded here; the call only leaves a message in
            ' Fehlermeldung.
            Call Check_kfGroesse()
        End Set
    End Property
    Private _Groesse_m2 As Double

    Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
        Get
            Return _kfWert_mmh
        End Get
        Set(value As Double)
            _kfWert_mmh = value
            ' Writes into the same parameter entry that CalculateAufteilungsfaktoren reads as
            ' Muldentiefe_cm.
            If _Parameter.Count > 0 Then _Parameter(0).Wert = _kfWert_mmh

        End Set
    End Property

    Private _kfWert_mmh As Double = 36

    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            Return False
        End Get
    End Property

#Region "Allgemein"
    ''' <summary>
    ''' Includes the element's own area, which is why the code subtracts Groesse_m2 to get the
    ''' upstream area.
    ''' </summary>
    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try

            ' Parameter der Regressionsgleichung wird festgelegt


            Dim Muldentiefe_cm As Double = Parameter(0).Wert

            ' No inflow leaves all three factors NaN and returns a text without setting
            ' Fehlermeldung.
            If Me.Zufluss_m3 = 0 Then
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN
                Return "Das Muldenrigolenelement hat keinen Zufluss"
            End If

            ' EZG
            a_EZG = Zufluss_m3 / (EZGGroesse_m2 - Groesse_m2) * 1000 / Niederschlag_mm 'unbekannt Teileinzugsgebiet in m2

            ' Einzugsgebiet Siehe Merkblatt DWA-M 178 Bemessung von Flächen für die Versickerung, Verdunstung, Regenwassernutzung

            If _Groesse_m2 = 0.0# Then
                ' Auto-sizing when no size is given. Example: inflow 450 m³, EZG 1000 m², rainfall
                ' 600 mm gives a_EZG 0.75. With depth 30 the factor is 21.86·30^-0.348 ≈ 6.69, so
                ' the size is Int(1000·0.75·6.69/100) = 50 m².
                _Groesse_m2 = Int((EZGGroesse_m2 - Groesse_m2) * a_EZG * (21.86 * Muldentiefe_cm ^ (-0.348)) / 100)
                ' Adding the new size keeps EZGGroesse_m2 - Groesse_m2 equal to the upstream area,
                ' 1050 - 50 = 1000 in the example.
                EZGGroesse_m2 = EZGGroesse_m2 + _Groesse_m2
            End If

            ' Element area as a percent of the effective upstream area: 50/(0.75·1000)·100 ≈ 6.67
            ' in the example.
            relGroese = Groesse_m2 / (a_EZG * (EZGGroesse_m2 - Groesse_m2)) * 100
            'Prüfen, ob die Größe vom Muldenrigolenelement im zulässigem Bereich ist, 
            If Me.Check_kfGroesse() = False Then
                ' Größe liegt nicht im Bereich
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN
                Return "Die Größe des Muldenrigolenelementes liegt nicht im zulässigen Bereich!"
            End If

            ' Regenabfluss in m³ und m³/m²
            Zufluss_m3 = Zufluss_m3 + Groesse_m2 * Niederschlag_mm / 1000
            ' The element's own rainfall is added before the depth is taken over its area: 450 +
            ' 50·0.6 = 480 m³, then 480/50·1000 = 9600 mm.
            Zufluss_mm = Zufluss_m3 / Groesse_m2 * 1000

            ' The fixed factors return early, after the m³ and mm results are computed from them.
            If Muldentiefe_cm < _Parameter(0).Min Then
                aAbfluss = 0.8
                aGWN = 0
                aVerdunstung = 0.2
                GWN_m3 = Me.Zufluss_m3 * aGWN
                Abfluss_m3 = Me.Zufluss_m3 * aAbfluss
                Verdunstung_m3 = Me.Zufluss_m3 * aVerdunstung
                GWN_mm = Me.Zufluss_mm * aGWN
                Abfluss_mm = Me.Zufluss_mm * aAbfluss
                Verdunstung_mm = Me.Zufluss_mm * aVerdunstung
                Fehlermeldung = "kf-Wert zu klein Muldenrigolenelement!"
                ' Returns a non-empty text even though the m³ and mm results are filled in.
                Return Fehlermeldung

            Else
                ' Regression zu DWA M 178 auf hundert prozentigen Flächen
                'kf-Wert 36 mm/h
                aAbfluss = -0.03867 + 0.007684 * Math.Log(Niederschlag_mm) + 0.0002564 * Muldentiefe_cm + 0.000003201 * relGroese - 0.0001187 * relGroese * Muldentiefe_cm + 0.004161 * Math.Log(Muldentiefe_cm / relGroese)
                aGWN = 0.8803 + 0.01866 * Math.Log(Niederschlag_mm) - 0.00004867 * Verdunstung_mm_pot - 0.001997 * relGroese + 0.0002365 * Muldentiefe_cm
                aVerdunstung = 2.528 / (-81.65 + Niederschlag_mm) * relGroese ^ 0.9496 + 0.000008879 * Verdunstung_mm_pot - 0.00007768 * Muldentiefe_cm

            End If

            ' The three factors are passed with 0 as the fourth argument.
            Call clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0)

            ' Abfluß,GWN und Verdunstung in m³ und mm
            GWN_m3 = Me.Zufluss_m3 * aGWN
            Abfluss_m3 = Me.Zufluss_m3 * aAbfluss
            Verdunstung_m3 = Me.Zufluss_m3 * aVerdunstung

            GWN_mm = Me.Zufluss_mm * aGWN
            Abfluss_mm = Me.Zufluss_mm * aAbfluss
            Verdunstung_mm = Me.Zufluss_mm * aVerdunstung

            ' An empty string tells the caller that the calculation succeeded.
            Return ""

        Catch ex As Exception
            ' Any exception becomes the returned text, so callers see failures as a message, not
            ' as a thrown error.
            Return ex.ToString
        End Try
    End Function

    Public Function Check_kfGroesse() As Boolean
        ' An infinite parameter value stops the check before the power laws below are evaluated.
        If Double.IsInfinity(_Parameter(0).Wert) Then
            Fehlermeldung = "kf-Wert zu klein Muldenrigolenelement!"
            Return False
        End If
        'Größe Rigole in cm
        Groesse_rel_Min = 14.608 * _Parameter(0).Wert ^ -0.406
        Groesse_rel_Max = 47.634 * _Parameter(0).Wert ^ -0.438

        If Double.IsNaN(relGroese) Then
            'Nur wenn ein kf-Wert eingegeben wird....
            Return False
        End If

        If relGroese < Groesse_rel_Min Then
            ' Turns the percent limit back into m² for the message: 3.67/100·0.75·1000 ≈ 28 m² in
            ' the example.
            Fehlermeldung = "Die Größe des Mulden-Rigolen-Elementes ist zu klein für den kf-Wert! > " & FormatNumber(Groesse_rel_Min / 100 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m²"
            Return False
        End If

        If relGroese > Groesse_rel_Max Then
            Fehlermeldung = "Die Größe des Mulden-Rigolen-Elementes ist zu groß für den kf-Wert! < " & FormatNumber(Groesse_rel_Max / 100 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m²"
            Return False
        End If

        ' Only reached when relGroese is a number inside both limits.
        Return True

    End Function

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

    ''' <summary>
    ''' Holds the last message written by Check_kfGroesse or by the fixed-factor branch; the
    ''' successful path does not clear it.
    ''' </summary>
    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung

    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region
End Class
End Namespace
