' Models a water-bound surface whose split of precipitation into runoff, groundwater recharge and
' evaporation comes from fitted formulas. CalculateAufteilungsfaktoren reads three values from
' Parameter and computes the three shares from them and from Niederschlag_mm and
' Verdunstung_mm_pot. It passes the shares to clsSystemelement.NormlizeAufteilungsfaktoren and
' then turns the resulting shares into depths and volumes. Results stay in the properties, and the
' return value is empty on success or holds the exception text.
Namespace Flaechen
Public Class clsSE_wasserbedundeneDecke
    Implements ISystemelement

    Public Sub New()
        fehlermeldung = ""
    End Sub

    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            ' Parameter must hold at least three entries; fewer entries, or no list at all, throw,
            ' and the error text is returned.
            Dim p1 As Double = _Parameter(0).Wert
            Dim p2 As Double = _Parameter(1).Wert
            Dim p3 As Double = _Parameter(2).Wert

            ' Math.Log takes p1 here and p2 in the evaporation formula, and p3 is a divisor in the
            ' recharge formula, so a non-positive p1 or p2, or a p3 of zero, gives infinite or NaN
            ' shares rather than an exception.
            aAbfluss = (0.1958 / (0.2873 + p3) + 0.00004517 * Niederschlag_mm) + -0.03454 * Math.Log(p1)
            aGWN = (-0.327742 * Math.Exp(0.346808 / p3)) + (0.19761 * Math.Log(Niederschlag_mm)) + (-0.000506 * Verdunstung_mm_pot) + (0.016372 * p1) + (-0.001618 * p2)
            aVerdunstung = (0.2111 + -0.2544 * Math.Log(Niederschlag_mm) + 0.2073 * Math.Log(Verdunstung_mm_pot)) + (0.0006249 * p1) + (0.123 * Math.Log(p2)) + (-0.000002806 * p3)

            ' The properties are passed as arguments; if the method takes them ByRef, VB writes
            ' the returned values back into aAbfluss, aGWN and aVerdunstung, and those values
            ' drive every result below.
            clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0)

            ' Unlike the pond element, inflow is overwritten with this element's own rain only, so
            ' nothing stored earlier in Zufluss_m3 or Zufluss_mm is kept.
            Zufluss_mm = Niederschlag_mm
            Abfluss_mm = Niederschlag_mm * aAbfluss
            GWN_mm = Niederschlag_mm * aGWN
            Verdunstung_mm = Niederschlag_mm * aVerdunstung

            ' Volumes are the depth in mm times the area, divided by 1000; for example, 200 m2, 10
            ' mm and aAbfluss 0.6 give Abfluss_mm 6 and Abfluss_m3 1.2.
            Zufluss_m3 = Niederschlag_mm / 1000 * Groesse_m2
            Abfluss_m3 = Groesse_m2 * Abfluss_mm / 1000
            GWN_m3 = Groesse_m2 * GWN_mm / 1000
            Verdunstung_m3 = Groesse_m2 * Verdunstung_mm / 1000

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function


#Region "Properties"
    Public Property Parameter() As System.ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
    Public Property kfWert_mmh As Double = 36 Implements ISystemelement.kfWert_mmh

    Public Property Groesse_m2() As Double Implements ISystemelement.Groesse_m2
    Public Property EZGGroesse_m2() As Double Implements ISystemelement.EZGGroesse_m2
    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            Return False
        End Get
    End Property

    Public Property ID As Integer Implements ISystemelement.ID
    Public Property Name As String
    Public Property ElementTyp() As String Implements ISystemelement.ElementTyp
    Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
    Public Property EntwaessertIn() As Integer Implements ISystemelement.EntwaessertIn
    Public Property Gleichung As String Implements ISystemelement.Gleichung

    'Ganglinienmodell Prozesse (Volumenanteile)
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


    Public Property Fehlermeldung As String Implements ISystemelement.Fehlermeldung

    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
#End Region

End Class
End Namespace
