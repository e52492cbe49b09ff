' Surface element whose water balance split uses fixed coefficients taken from its parameter list.
' The constructor can lock the area at zero, after which the Groesse_m2 setter drops every
' assignment. CalculateAufteilungsfaktoren reads the "a" and "g" coefficients and takes
' evaporation as the remainder. It then adds this element's rainfall volume to Zufluss_m3 and
' splits that volume into runoff, groundwater recharge and evaporation, in m³ and in mm.
' Niederschlag_mm, Groesse_m2 and any inflow already in Zufluss_m3 must be set before the call,
' and errors come back as exception text rather than being thrown.
Namespace Flaechen
Public Class clsSE_FixedFactors
    Implements ISystemelement

    ''' <summary>
    ''' Passing True fixes the area at its initial 0 for the object's lifetime, because only this
    ''' constructor writes _IsGroesseNull.
    ''' </summary>
    Public Sub New(Optional IsFlaecheNull As Boolean = False)
        _IsGroesseNull = IsFlaecheNull
    End Sub

#Region "Eigenschaften"

    ''' <summary>
    ''' Beiwerte für Abflussanteil, GWN-Anteil und Verdunstungsanteil
    ''' </summary>
    ''' <remarks>z. B. für Baströpfe {0.1, 0.0, 0.9}</remarks>
    Public Property Parameter As System.ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter

    Public Property kfWert_mmh As Double = 36 Implements ISystemelement.kfWert_mmh

    Private _Groesse_m2 As Double = 0
    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Get
            Return _Groesse_m2
        End Get
        Set(value As Double)
            ' When locked, the assignment is silently dropped, so Groesse_m2 stays 0 and the mm
            ' conversion falls back to EZGGroesse_m2.
            If _IsGroesseNull = True Then
                Return
            Else
                _Groesse_m2 = value
            End If
        End Set
    End Property

    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

    Private _IsGroesseNull As Boolean = False
    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            Return _IsGroesseNull
        End Get
    End Property

#End Region

#Region "Implemented Interface ISystemelement"

    Public Property ID As Integer Implements ISystemelement.ID


    Public Property Name As String

    Public Property ElementTyp As String Implements ISystemelement.ElementTyp

    Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
    Public Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn

    Public Property Gleichung As String Implements ISystemelement.Gleichung

    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            ' Every parameter counts toward the sum, including ones not named a or g, and the sum
            ' must lie strictly between 0.99 and 1.01. For example, {0.1, 0.0, 0.9} sums to 1.0
            ' and passes, while a sum of 0.95 sets all three factors to NaN and leaves the balance
            ' values untouched.
            Dim summe As Double = Parameter.Sum(Function(tmp) tmp.Wert)
            If Not (summe > 0.99) Or Not (summe < 1.01) Then
                aAbfluss = Double.NaN
                aGWN = Double.NaN
                aVerdunstung = Double.NaN
            Else
                ' Single throws if no parameter, or more than one, is named "a" in any letter
                ' case, and the Catch then returns the exception text.
                aAbfluss = Parameter.Where(Function(par) par.Name.ToLower = "a").Select(Function(par) par.Wert).Single
                aGWN = Parameter.Where(Function(par) par.Name.ToLower = "g").Select(Function(par) par.Wert).Single
                ' Evaporation is taken as the remainder, so a third parameter's value is never
                ' read. For example, a=0.1 and g=0.0 give 0.9.
                aVerdunstung = 1 - aAbfluss - aGWN


                'korrekte relative Anteile bei Rundungsproblemen im Bereich 0,00x-Dez
                Call clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, aGWN, aVerdunstung, 0)

                'Bilanz-Variablen setzen
                Zufluss_m3 += Me.Groesse_m2 * Niederschlag_mm / 1000D
                ' Zufluss_m3 was added to rather than assigned, so stored upstream inflow is kept,
                ' and calling twice without resetting it counts the rain twice. For example, 200
                ' m² and 600 mm add 120 m³, and a=0.1 turns that into 12 m³ of runoff.
                Abfluss_m3 = Zufluss_m3 * aAbfluss
                GWN_m3 = Zufluss_m3 * aGWN
                Verdunstung_m3 = Zufluss_m3 * aVerdunstung

                'Flächen-bezogene Werten wieder zurückrechnen um die Vergleichbarkeit der unterschiedlichen Grundstücksflächen zu erreichen
                If Groesse_m2 > 0 Then
                    ' 120 m³ over 200 m² × 1000 gives back 600 mm.
                    Zufluss_mm = Zufluss_m3 / Me.Groesse_m2 * 1000D
                Else
                    ' If EZGGroesse_m2 is also 0, the Double division yields NaN or infinity
                    ' instead of throwing.
                    Zufluss_mm = Zufluss_m3 / Me.EZGGroesse_m2 * 1000D
                End If

                Verdunstung_mm = Zufluss_mm * aVerdunstung
                GWN_mm = Zufluss_mm * aGWN
                Abfluss_mm = Zufluss_mm * aAbfluss
            End If

            ' The empty string signals success, and it is returned in the NaN branch too.
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function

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

    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung
    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region

    ''' <summary>
    ''' CalculateAufteilungsfaktoren does not set the withdrawal values.
    ''' </summary>
    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
    Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
    Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm

End Class
End Namespace
