' Models a pond surface in the water balance. CalculateAufteilungsfaktoren adds the rain falling
' on the pond to whatever inflow volume the caller has already stored. It removes potential
' evaporation, up to that total, and sends the rest to runoff, with no groundwater recharge. It
' then derives the volume shares and the matching mm depths from those volumes. Results stay in
' the properties, and the return value is empty on success or holds the exception text.
Namespace Flaechen
Public Class clsSE_Teich
    Implements ISystemelement

    Public Sub New()
        fehlermeldung = ""
    End Sub

    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            ' Adds to the volume already in Zufluss_m3 instead of replacing it, so inflow set
            ' before the call is kept, and a repeat call without a reset counts the rain twice;
            ' 100 m2 and 10 mm add 1 m3.
            Zufluss_m3 += (Groesse_m2) * (Niederschlag_mm) / 1000
            ' Total inflow expressed as a depth over the pond area, so inflow from outside raises
            ' it above Niederschlag_mm.
            Zufluss_mm = (Zufluss_m3 / Groesse_m2) * 1000

            Dim VerdunstungsReduktion As Double = 1.0

            Verdunstung_m3 = VerdunstungsReduktion * Verdunstung_mm_pot * Groesse_m2 / 1000

            ' Caps evaporation at the inflow so runoff below cannot go negative: 20 mm potential
            ' on 100 m2 (2 m3) against 1 m3 of inflow gives 1 m3 of evaporation and 0 runoff.
            If Verdunstung_m3 > Zufluss_m3 Then
                Verdunstung_m3 = Zufluss_m3
            End If

            Abfluss_m3 = Zufluss_m3 - Verdunstung_m3
            ' A pond gives no groundwater recharge here, so inflow leaves only as evaporation or
            ' runoff.
            GWN_m3 = 0

            ' With no inflow both shares are set to zero.
            If Zufluss_m3 <> 0 Then
                aVerdunstung = (Verdunstung_m3 / Zufluss_m3)
                aAbfluss = (Abfluss_m3 / Zufluss_m3)
            Else
                aVerdunstung = 0
                aAbfluss = 0
            End If
            aGWN = 0

            ' For example, 10 mm of inflow with shares of 0.5 and 0.5 gives 5 mm each of
            ' evaporation and runoff.
            Verdunstung_mm = Zufluss_mm * aVerdunstung
            GWN_mm = Zufluss_mm * aGWN
            Abfluss_mm = Zufluss_mm * aAbfluss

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
