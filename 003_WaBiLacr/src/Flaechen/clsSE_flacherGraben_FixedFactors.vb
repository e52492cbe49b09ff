' Splits the water reaching a system element into runoff, groundwater recharge and evaporation, as
' volumes and as depths. Callers set the areas, precipitation, upstream inflow and the Parameter
' list, then call CalculateAufteilungsfaktoren. It picks the split factors from the parameters or
' sends everything to runoff, and overwrites the result properties. It also adds the element's own
' rainfall to Zufluss_m3, so a second call on the same instance counts that rainfall twice.
Option Strict Off
Imports System.ComponentModel

Namespace Flaechen
    Public Class clsSE_flacherGraben_FixedFactors
        Implements ISystemelement
        Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Public Property kfWert_mmh As Double = 36 Implements ISystemelement.kfWert_mmh
        ''' <summary>
        ''' Returns False whatever Groesse_m2 holds, including zero.
        ''' </summary>
        Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
                Return False
            End Get
        End Property


        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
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

        Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

        Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

        Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

        ''' <summary>
        ''' Returns an empty string on success, or the exception text if anything fails, so callers
        ''' must check the result instead of catching.
        ''' </summary>
        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
            Try
                ' Inflow depth over the upstream area (EZG minus own area) divided by
                ' precipitation. Example: 50 m3 over 1100 - 100 = 1000 m2 is 50 mm, and at 100 mm
                ' rain gives 0.5. Equal areas or zero rain divide by zero as Double, producing
                ' Infinity or NaN rather than an exception.
                Dim p_aEZG As Double = Me.Zufluss_m3 / (Me.EZGGroesse_m2 - Me.Groesse_m2) * 1000 / Me.Niederschlag_mm 'Regenwasserabfluss bezogen auf darüberliegende Fläche
                ' Own area as a percentage of the effective draining area; continuing the example,
                ' 100 / (0.5 * 1000) * 100 = 20.
                Dim p_A1 As Double = Me.Groesse_m2 / (p_aEZG * (Me.EZGGroesse_m2 - Me.Groesse_m2)) * 100 'Anteil der Fläche an der entwässerten Fläche
                ' Single throws if the parameter is missing or appears more than once; the Catch
                ' turns that into the returned message.
                Dim p_Grenzwert_A1 As Double = Me.Parameter.Where(Function(par) par.Name.ToLower = "grenzwert anteil fläche").Select(Function(par) par.Wert).Single
                ' A NaN ratio compares False here, so it takes the all-runoff branch.
                If p_A1 >= p_Grenzwert_A1 Then
                    Me.aAbfluss = Me.Parameter.Where(Function(par) par.Name.ToLower = "a").Select(Function(par) par.Wert).Single
                    Me.aGWN = Me.Parameter.Where(Function(par) par.Name.ToLower = "g").Select(Function(par) par.Wert).Single
                    ' Evaporation takes the remainder, so the three factors sum to 1 before
                    ' normalization.
                    Me.aVerdunstung = 1 - Me.aAbfluss - Me.aGWN
                Else
                    Me.aAbfluss = 1
                    Me.aGWN = 0
                    Me.aVerdunstung = 0
                End If
                clsSystemelement.NormlizeAufteilungsfaktoren(Me.aAbfluss, Me.aGWN, Me.aVerdunstung, 0)

                ' Own rainfall is added only after the factors are set, because p_aEZG must see
                ' upstream inflow alone. In the example, 100 m2 * 100 mm / 1000 = 10 m3, giving 60
                ' m3.
                Me.Zufluss_m3 += Me.Groesse_m2 * Me.Niederschlag_mm / 1000
                Me.Abfluss_m3 = Me.Zufluss_m3 * Me.aAbfluss
                Me.GWN_m3 = Me.Zufluss_m3 * Me.aGWN
                Me.Verdunstung_m3 = Me.Zufluss_m3 * Me.aVerdunstung
                ' Depths refer to the element's own area, with the catchment area as the fallback
                ' when that area is zero.
                If Me.Groesse_m2 > 0 Then
                    ' In the example, 60 / 100 * 1000 = 600 mm.
                    Me.Zufluss_mm = Me.Zufluss_m3 / Me.Groesse_m2 * 1000
                Else
                    Me.Zufluss_mm = Me.Zufluss_m3 / Me.EZGGroesse_m2 * 1000
                End If

                Me.Verdunstung_mm = Me.Zufluss_mm * Me.aVerdunstung
                Me.GWN_mm = Me.Zufluss_mm * Me.aGWN
                Me.Abfluss_mm = Me.Zufluss_mm * Me.aAbfluss
                Return ""
            Catch ex As Exception
                Return ex.ToString
            End Try
        End Function
    End Class
End Namespace
