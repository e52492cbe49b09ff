' Defines the contract for one element of a water-balance system. It carries identity and drainage
' target IDs, a type with its caption and parameter list, and size and infiltration values. It
' also holds precipitation, potential evaporation and inflow inputs, with runoff, evaporation,
' groundwater recharge and extraction results in both mm and m³ plus a share factor per path.
Imports System.ComponentModel

Public Interface ISystemelement
    Property ID As Integer
    Property ID_unbebauterZustand As Integer
    Property EntwaessertIn As Integer
    Property ElementTyp As String
    Property ElementTypCaption As String
    ''' <summary>
    ''' BindingList raises list-change notifications, letting bound controls follow added or removed
    ''' parameters.
    ''' </summary>
    Property Parameter As BindingList(Of clsParameter)
    Property Groesse_m2 As Double
    Property kfWert_mmh As Double
    Property EZGGroesse_m2 As Double
    ReadOnly Property IsGroesse_null As Boolean
    Property Gleichung As String
    Property Fehlermeldung As String
    Property BerechnungsSchleife As Integer
    Property SystemVariante As clsSystemVariante
    Property Niederschlag_mm As Double
    Property Verdunstung_mm_pot As Double
    Property Zufluss_mm As Double
    Property Zufluss_m3 As Double
    Property Abfluss_mm As Double
    Property Abfluss_m3 As Double
    Property Verdunstung_mm As Double
    Property Verdunstung_m3 As Double
    Property GWN_mm As Double
    Property GWN_m3 As Double
    Property Entnahme_mm As Double
    Property Entnahme_m3 As Double
    ''' <summary>
    ''' Share factors for the four outflow paths, paired with the mm and m³ results above.
    ''' </summary>
    Property aAbfluss As Double
    Property aVerdunstung As Double
    Property aGWN As Double
    Property aEntnahme As Double
    ''' <summary>
    ''' Gibt die Gleichung neu errechneter Aufteilungsfaktoren als String aus
    ''' </summary>
    Function CalculateAufteilungsfaktoren() As String
End Interface
