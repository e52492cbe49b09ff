' Models a partly permeable surface with many joints, following the same calculation order as
' clsSE_teildurchlaessig_fugenarm but with its own regression terms. CalculateAufteilungsfaktoren
' turns four parameter values, precipitation and potential evaporation into normalized shares for
' runoff, groundwater recharge and evaporation. From these it writes depths in mm and volumes in
' m3 for the area in Groesse_m2. All of these inputs must be assigned before the call.
Imports System.ComponentModel
Namespace Flaechen
Public Class clsSE_teildurchlaessig_fugenreich
    Implements ISystemelement
    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
    'befestigte Flächen

    Public Property kfWert_mmh As Double = 36# Implements ISystemelement.kfWert_mmh
    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
    ''' <summary>
    ''' Returns False for every instance, independent of the area.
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
    ''' <summary>
    ''' CalculateAufteilungsfaktoren does not assign the withdrawal properties.
    ''' </summary>
    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
    Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
    Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm
    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung
    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            ' At least four parameters are read by index; fewer entries or a Nothing list throw,
            ' and the Catch reports the exception as text.
            Dim bp As Double = Parameter(0).Wert
            Dim dp As Double = Parameter(1).Wert
            Dim hp As Double = Parameter(2).Wert
            Dim jp As Double = Parameter(3).Wert
            ' The fraction term becomes infinite when jp equals -4.7975, and Math.Log of zero or
            ' negative precipitation gives negative infinity or NaN without an exception.
            aAbfluss = 0.05912 * Math.Log(Niederschlag_mm) - 0.03671 * bp + 4.97687 / (4.7975 + jp) - 0.02749 * dp - 0.30514 * hp
            ' Unlike the few-joint surface, recharge rises linearly with precipitation and uses
            ' Exp(-6.465/jp). For jp = 0 the double division yields negative infinity, so this
            ' term becomes 0 instead of failing. A negative jp makes it grow very large.
            aGWN = 0.00004941 * Niederschlag_mm + -0.0002817 * Verdunstung_mm_pot + 0.691 * Math.Exp(-6.465 / jp) + 0.02566 * dp + -0.03823 * bp
            aVerdunstung = 0.9012 + 0.002302 * dp + -0.1325 * Math.Log(Niederschlag_mm) + 0.00006661 * Verdunstung_mm_pot + 0.1489 * Math.Log(1 + bp)
            ' Every result below is computed from the shares as they stand after this call.
            clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0.0)

            Zufluss_mm = Niederschlag_mm
            Abfluss_mm = Niederschlag_mm * aAbfluss
            GWN_mm = Niederschlag_mm * aGWN
            Verdunstung_mm = Niederschlag_mm * aVerdunstung

            ' Precipitation depth divided by 1000 gives metres: 800 mm over 50 m2 is 40 m3, and an
            ' aGWN of 0.25 gives GWN_mm 200 and GWN_m3 10.
            Zufluss_m3 = Niederschlag_mm / 1000 * Groesse_m2
            Abfluss_m3 = Groesse_m2 * Abfluss_mm / 1000
            GWN_m3 = Groesse_m2 * GWN_mm / 1000
            Verdunstung_m3 = Groesse_m2 * Verdunstung_mm / 1000

            ' An empty string signals success; otherwise the full exception text is returned and
            ' outputs written before the failure remain.
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
End Class
End Namespace
