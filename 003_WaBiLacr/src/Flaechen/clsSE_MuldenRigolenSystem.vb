' Computes how the inflow to a percolation swale system splits into runoff, groundwater recharge
' and evaporation. CalculateAufteilungsfaktoren reads the kf value and a second parameter from
' Parameter, derives the runoff ratio of the connected area, and sizes the element when no size is
' set. It then checks the relative size through Check_kfGroesse, applies regression formulas, and
' scales the inflow by the resulting factors. The fields a_EZG, relGroese and the relative size
' bounds are shared by both methods, so Check_kfGroesse reflects the most recent calculation.
Option Strict Off
Option Explicit On

Namespace Flaechen
Public Class clsSE_MuldenRigolenSystem
	Implements WaBiLa_cr.ISystemelement
	
	'Diese Klasse enthält die Informationen und Methoden eines Mulden-Rigolen-Elementes
    'This class contains the information and procedures of a percolation swale system.
	Private a_EZG As Double
    Private _Parameter As ComponentModel.BindingList(Of clsParameter)
	''' <summary>
	''' Relative size bounds in percent, which always differ by 11.79; the automatic sizing in
	''' CalculateAufteilungsfaktoren uses their midpoint.
	''' </summary>
	Private Groesse_rel_Min As Double
	Private Groesse_rel_Max As Double
    ''' <summary>
    ''' Size in percent of the effective connected area; NaN until the first calculation, which
    ''' makes Check_kfGroesse return False.
    ''' </summary>
    Private relGroese As Double = Double.NaN
	Private _Groesse_m2 As Double
    ''' <summary>
    ''' Default kf value, copied into Parameter(0) only when kfWert_mmh is set.
    ''' </summary>
    Private _kfWert_mmh As Double = 36

    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            Dim kf_Wert As Double = Parameter(0).Wert '1/kf
            Dim Durchlasswert As Double = Parameter(1).Wert '1/m
            ' Without inflow no factors can be formed, so all three become NaN.
            If Zufluss_m3 = 0 Then
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN


                Return "Das Muldenrigolensystem hat keinen Zufluss"
            End If
            If Double.IsNaN(_Groesse_m2) Then _Groesse_m2 = 0
            ' EZGGroesse_m2 includes the element's own area, so subtracting it leaves the
            ' connected area.
            Me.a_EZG = (Me.Zufluss_m3 / (EZGGroesse_m2 - Groesse_m2)) * 1000 / Me.Niederschlag_mm

            If _Groesse_m2 = 0 Or Double.IsInfinity(_Groesse_m2) Or Double.IsNaN(_Groesse_m2) Then
                ' Uses the midpoint of the allowed range, e.g. Durchlasswert 1 and kf 10 give
                ' 11.79 - 0 - 1.8594 = 9.9306; with 1000 m² and a_EZG 0.8 this is Int(79.44) = 79
                ' m².
                _Groesse_m2 = Int((EZGGroesse_m2 - Groesse_m2) * Me.a_EZG * (11.79 - 3.14 * Math.Log(Durchlasswert) - 0.18594 * kf_Wert) / 100)
                ' Adding the new area keeps EZGGroesse_m2 - Groesse_m2 equal to the connected area
                ' in the following lines.
                EZGGroesse_m2 += _Groesse_m2
            End If

            ' Continuing the example, 79 / (0.8 * 1000) * 100 = 9.875, inside the range 4.0356 to
            ' 15.8256.
            relGroese = (Groesse_m2 / (Me.a_EZG * (EZGGroesse_m2 - Groesse_m2))) * 100

            If Not Me.Check_kfGroesse() Then
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN

                Fehlermeldung = "Die Größe des Muldenrigolensystem liegt nicht im zulässigen Bereich!"
                Return Fehlermeldung
            End If

            ' The element's own rainfall joins the inflow, and Zufluss_mm expresses the total as
            ' depth over the element area.
            Zufluss_m3 += Groesse_m2 * Me.Niederschlag_mm / 1000
            Zufluss_mm = Zufluss_m3 / Groesse_m2 * 1000

            If kf_Wert < _Parameter(0).Min Then
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN

                Fehlermeldung = "kf-Wert zu klein für Muldenrigolensystem!"
                Return Fehlermeldung
            End If
            ' Log(kf_Wert + 1) stays defined at kf 0, while the logarithms of Niederschlag_mm and
            ' relGroese need positive values.
            Me.aAbfluss = 0.8112 + 0.0003473 * Me.Niederschlag_mm - 0.00001845 * Me.Verdunstung_mm_pot - 0.04793 * Me.relGroese + 0.0007481 * Durchlasswert - 0.4389 * Math.Log(kf_Wert + 1)
            Me.aGWN = 1.669 - 0.3005 * Math.Log(Me.Niederschlag_mm) - 0.00006933 * Me.Verdunstung_mm_pot + 0.3044 * Math.Log(Me.relGroese) + 0.4581 * Math.Log(kf_Wert + 1)
            Me.aVerdunstung = 0.1428 - 0.02661 * Math.Log(Me.Niederschlag_mm) + 0.00005668 * Me.Verdunstung_mm_pot - 0.0001825 * Durchlasswert - 0.01823 * Math.Log(kf_Wert + 1) + 0.0288 * Math.Log(relGroese) ' lt. Excel
            ' The factors pass through clsSystemelement.NormlizeAufteilungsfaktoren before they
            ' scale the volumes and depths below.
            clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0)


            Me.GWN_m3 = Me.Zufluss_m3 * Me.aGWN
            Me.Abfluss_m3 = Me.Zufluss_m3 * Me.aAbfluss
            Me.Verdunstung_m3 = Me.Zufluss_m3 * Me.aVerdunstung
            Me.GWN_mm = Me.Zufluss_mm * Me.aGWN
            Me.Abfluss_mm = Me.Zufluss_mm * Me.aAbfluss
            Me.Verdunstung_mm = Me.Zufluss_mm * Me.aVerdunstung


            Return ""
        Catch ex As Exception
            ' Exception text is returned like the validation messages, so only an empty string
            ' means success.
            Return ex.ToString
        End Try

    End Function
	Public Property Parameter() As ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
		Get
			Parameter = _Parameter
		End Get
		Set(ByVal Value As ComponentModel.BindingList(Of clsParameter))
			_Parameter = Value
		End Set
	End Property

    Public Function Check_kfGroesse() As Boolean
        ' An infinite kf gives no usable bounds, so the check fails at once.
        If Double.IsInfinity(_Parameter(0).Wert) Then
            Fehlermeldung = "kf-Wert zu klein für Muldenrigolensystem!"
            Return False
        End If
        Groesse_rel_Min = 5.895 - 3.14 * Math.Log(_Parameter(1).Wert) - 0.18594 * _Parameter(0).Wert
        Groesse_rel_Max = 17.685 - 3.14 * Math.Log(_Parameter(1).Wert) - 0.18594 * _Parameter(0).Wert
        ' A NaN size fails without setting a message.
        If Double.IsNaN(relGroese) Then Return False
        If relGroese < Groesse_rel_Min Then
            ' The bound is turned back into m² by reversing the relGroese formula.
            Fehlermeldung = "Die Größe des Mulden-Rigolen-Elementes ist zu klein für den kf-Wert! > " & FormatNumber(Groesse_rel_Min / 100 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m" & ChrW(178)
            Return False
        ElseIf relGroese > Groesse_rel_Max Then
            Fehlermeldung = "Die Größe des Mulden-Rigolen-Elementes ist zu groß für den kf-Wert! < " & FormatNumber(Groesse_rel_Max / 100 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m" & ChrW(178)
            Return False
        Else
            Return True
        End If

    End Function


    Public Property Groesse_m2() As Double Implements ISystemelement.Groesse_m2
        Get
            Return _Groesse_m2
        End Get
        Set(ByVal Value As Double)
            _Groesse_m2 = Value
            ' The check runs against the relGroese of the last calculation; its result is
            ' discarded and only Fehlermeldung may change.
            Check_kfGroesse()
        End Set
    End Property

    Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
        Get
            Return _kfWert_mmh
        End Get
        Set(ByVal value As Double)
            _kfWert_mmh = value
            ' Keeps Parameter(0), which CalculateAufteilungsfaktoren reads as the kf value, in
            ' step with this property.
            If _Parameter.Count > 0 Then _Parameter(0).Wert = _kfWert_mmh
        End Set
    End Property

    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            ' This element never reports a null size.
            Return False
        End Get
    End Property

    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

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
End Class
End Namespace
