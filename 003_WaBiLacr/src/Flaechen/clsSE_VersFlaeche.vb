' Models an infiltration area that splits its total inflow into runoff, groundwater recharge and
' evaporation. CalculateAufteilungsfaktoren derives the runoff ratio of the draining area from
' inflow and precipitation. If no size is given, it sizes the area from the first parameter's kf
' value, then checks the relative size against kf-dependent bounds in Check_kfGroesse. It then
' adds rain falling on the area itself, evaluates three regression formulas and converts the
' factors into volumes and depths. Zufluss_m3, EZGGroesse_m2, Niederschlag_mm, Verdunstung_mm_pot
' and Parameter must be set before the call.
Imports System.ComponentModel
Namespace Flaechen
Public Class clsSE_VersFlaeche : Implements ISystemelement

    ''' <summary>
    ''' Inflow depth over the draining area divided by precipitation, set on each calculation and
    ''' reused by Check_kfGroesse for its size messages.
    ''' </summary>
    Private a_EZG As Double
    Private _Parameter As BindingList(Of clsParameter)
    Private Groesse_rel_Min As Double
    Private Groesse_rel_Max As Double

    ''' <summary>
    ''' Area in percent of the effective draining area; it stays NaN until the first calculation, so
    ''' Check_kfGroesse returns False before then without a message.
    ''' </summary>
    Private relGroese As Double = Double.NaN
    Private _Groesse_m2 As Double
    ''' <summary>
    ''' Only reaches the calculation once the kfWert_mmh setter copies it into Parameter(0).Wert;
    ''' the calculation itself reads the parameter.
    ''' </summary>
    Private _kfWert_mmh As Double = 36

    ''' <summary>
    ''' Returns an empty string on success, otherwise a message or the exception text; on the early
    ''' exits the three factors are set to NaN.
    ''' </summary>
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren

        Try
            'Flächenverhältnis zw. gesamtem Zufluss und Oberfläche der Versickerungsfläche
            Dim kf As Double = Me.Parameter(0).Wert

            If Me.Zufluss_m3 = 0 Then

                Me.aAbfluss = Double.NaN
                Me.aGWN = Double.NaN
                Me.aVerdunstung = Double.NaN

                Return "Die Versickerungsfläche hat keinen Zufluss"
            End If

            ' Example: 300 m³ inflow onto 1000 m² of draining area with a size of 0 and 600 mm of
            ' rain gives 300/1000*1000/600 = 0.5.
            a_EZG = (Me.Zufluss_m3 / (Me.EZGGroesse_m2 - Me._Groesse_m2)) * 1000 / Me.Niederschlag_mm

            If Me._Groesse_m2 = 0 Then
                'Größe der Versickerungsfläche ist nicht angegeben => relative Größe laut kf-Wert einsetzen
                'Gleichung NRW (Zahlenwerte angepasst)
                Me._Groesse_m2 = Int(Me.EZGGroesse_m2 * a_EZG * (94741 * kf ^ -1.195) / 100)
                ' Adding the derived size keeps EZGGroesse_m2 - _Groesse_m2 equal to the original
                ' draining area, so relGroese below returns roughly the kf-based percentage used
                ' here, give or take the Int truncation.
                Me.EZGGroesse_m2 += Me._Groesse_m2
            End If

            ' Example: 50 m² with a_EZG 0.5 over 1000 m² of draining area gives 50/500*100 = 10
            ' percent.
            relGroese = Me._Groesse_m2 / (a_EZG * (Me.EZGGroesse_m2 - Me._Groesse_m2)) * 100

            If Not Check_kfGroesse() Then
                'die Versickerungsfläche entspricht nicht der Vorgabe bzw. ist zu klein bzw. nicht sinnvoll!!!
                'Keine Berechnung
                Me.aAbfluss = Double.NaN
                Me.aGWN = Double.NaN
                Me.aVerdunstung = Double.NaN
                Return "Die Größe der Flächenversickerung liegt nicht im zulässigen Bereich!"
            End If

            'Der Zufluss ergänzt um den Niederschlag (dieser ist nicht aufzuteilen) wird wieder als neuer gesamter Zufluss betrachtet
            'z.b.: der gesamte Zufluss in die Versickerungsfläche war 1000 m³, der Niederschlag betrug 300 m³, daraus folgt 0.75 * 1000 m³ (Anteil aus Zuflüssen) + 0.25 * 300 m³
            Me.Zufluss_m3 += (Me.Groesse_m2 * Me.Niederschlag_mm / 1000)
            ' Example: 300 m³ plus 50 m² * 600 mm / 1000 = 330 m³, and 330 / 50 * 1000 = 6600 mm
            ' over the area.
            Me.Zufluss_mm = Me.Zufluss_m3 / Me.Groesse_m2 * 1000

            ' Compared with the lower limit stored on the same parameter.
            If kf < _Parameter(0).Min Then
                Me.aAbfluss = Double.NaN
                Me.aGWN = Double.NaN
                Me.aVerdunstung = Double.NaN
                Fehlermeldung = "kf-Wert zu klein für Vesickerungsfläche!"
                Return Fehlermeldung
            End If

            'Berechnung der neuen Aufteilungsfaktoren


            'die Berechnung erfolgt nur, wenn Wert innerhalb der angegebenen Werte liegt:
            aAbfluss = 4.264 * 10 ^ -3 + 1.121 * 10 ^ -3 * Math.Log(Me.Niederschlag_mm) - 2.757 * 10 ^ -3 * Math.Log(relGroese)

            ' Each factor is a regression in log precipitation, potential evaporation (recharge
            ' and evaporation only) and log relative size, so relGroese and Niederschlag_mm must
            ' be positive for finite results.
            aGWN = 0.6207904 + 8.99322 * 10 ^ -2 * Math.Log(Me.Niederschlag_mm) - 1.152 * 10 ^ -4 * Me.Verdunstung_mm_pot - 7.19723 * 10 ^ -2 * Math.Log(relGroese)

            aVerdunstung = 0.3999 - (9.317 * 10 ^ -2 * Math.Log(Me.Niederschlag_mm)) + (9.746 * 10 ^ -5 * Me.Verdunstung_mm_pot) + (7.474 * 10 ^ -2 * Math.Log(relGroese))


            clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0)

            ' Volumes and depths use the factors as they stand after the normalization call, all
            ' taken from the inflow that already includes the rain on the area.
            Me.GWN_m3 = Me.Zufluss_m3 * Me.aGWN
            Me.Abfluss_m3 = Me.Zufluss_m3 * Me.aAbfluss
            Me.Verdunstung_m3 = Me.Zufluss_m3 * Me.aVerdunstung
            'Aufteilungsfaktoren und Volumina sind berechnet, mm bestimmen
            Me.GWN_mm = Me.Zufluss_mm * Me.aGWN
            Me.Abfluss_mm = Me.Zufluss_mm * Me.aAbfluss
            Me.Verdunstung_mm = Me.Zufluss_mm * Me.aVerdunstung
            Return ""
        Catch ex As Exception

            Return ex.ToString
        End Try

    End Function

    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            Return _Parameter
        End Get
        Set(value As BindingList(Of clsParameter))
            _Parameter = value
        End Set
    End Property

    ''' <summary>
    ''' Checks relGroese against the kf-dependent bounds and returns True only when it lies between
    ''' them. When the size is out of range, it writes Fehlermeldung with the limiting area in m²,
    ''' found by converting the percentage bound back through a_EZG and the draining area.
    ''' </summary>
    Public Function Check_kfGroesse() As Boolean

        ' An infinite kf value is rejected before the power formulas are evaluated.
        If Double.IsInfinity(_Parameter(0).Wert) Then
            Fehlermeldung = "kf-Wert zu klein für Vesickerungsfläche!"
            Return False
        End If

        'in % bezogen auf gesamten Zufluss (auf 2 Stellen)
        'Beckenoberfläche laut kf-Wert Grenzen
        'Gleichung Minimum laut NRW
        Groesse_rel_Min = 66394 * _Parameter(0).Wert ^ -1.197
        'Gleichung Maximum laut NRW
        Groesse_rel_Max = 70910 * _Parameter(0).Wert ^ -1.117

        If Double.IsNaN(relGroese) Then
            Return False
        ElseIf relGroese < Groesse_rel_Min Then
            Fehlermeldung = "Die Flächenversickerung ist zu klein für den kf-Wert! > " & FormatNumber(Groesse_rel_Min / 100 * a_EZG * (Me.EZGGroesse_m2 - Me.Groesse_m2), 0) & " m²"
            Return False
        ElseIf relGroese > Groesse_rel_Max Then
            Fehlermeldung = "Die Flächenversickerung ist zu groß für den kf-Wert! < " & FormatNumber(Groesse_rel_Max / 100 * a_EZG * (Me.EZGGroesse_m2 - Me.Groesse_m2), 0) & " m²"
            Return False
        Else
            Return True
        End If

    End Function

    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Get
            Return Me._Groesse_m2
        End Get
        Set(value As Double)
            Me._Groesse_m2 = value
            ' The return value is ignored here, so assigning a size only updates Fehlermeldung;
            ' Check_kfGroesse reads _Parameter(0), so Parameter must hold an entry first.
            Check_kfGroesse()
        End Set
    End Property

    Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
        Get
            Return Me._kfWert_mmh
        End Get
        Set(value As Double)
            Me._kfWert_mmh = value

            'dem Parameter zuweisen
            If Me._Parameter.Count > 0 Then
                Me._Parameter(0).Wert = Me._kfWert_mmh
            End If

        End Set
    End Property

    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            ' Always False for this element.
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
