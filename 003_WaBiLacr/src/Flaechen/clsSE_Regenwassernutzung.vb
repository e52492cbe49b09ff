' Models a rainwater-harvesting element of a water balance: it splits the element's inflow into
' runoff, evaporation and withdrawal, and fixes groundwater recharge at zero.
' CalculateAufteilungsfaktoren reads five values from Parameter by position and scales them by the
' inflow per millimetre of precipitation. It checks the scaled values with CheckParRanges,
' computes the factors from fitted formulas and turns them into volumes in m3 and mm. Callers must
' set Parameter, Zufluss_m3, EZGGroesse_m2, Niederschlag_mm and Verdunstung_mm_pot first, because
' the results and any error text are left on the properties. Groesse_m2 stays at zero, so the
' element adds no area of its own.
Imports System.ComponentModel

Namespace Flaechen
    Public Class clsSE_Regenwassernutzung
        Implements ISystemelement

        ''' <summary>
        ''' Read only by position (0 to 4) in CalculateAufteilungsfaktoren, so the list must hold at
        ''' least five entries in that order.
        ''' </summary>
        Private _Parameter As BindingList(Of clsParameter)
        ''' <summary>
        ''' Assigned only 0, here and in the Groesse_m2 setter, so every area term in the
        ''' calculation reduces to the catchment size alone.
        ''' </summary>
        Private _Groesse_m2 As Double
        Private _kfWert_mmh As Double

        Public Sub New()
            _Groesse_m2 = 0
            ' Default kf value; the calculation in this class never reads it.
            _kfWert_mmh = 36.0
            Fehlermeldung = ""
        End Sub

        ''' <summary>
        ''' Checks bounds in order and stops at the first failure: it sets the three ByRef factors
        ''' to NaN and returns a German message. An empty result means every check passed. VBr and
        ''' VBw are skipped when left at NaN, and VBr is tested against 0 to 5 as coded.
        ''' </summary>
        Public Shared Function CheckParRanges(ByRef a As Double, ByRef g As Double, ByRef v As Double, ByVal VSp As Double, Optional VBr As Double = Double.NaN, Optional VBw As Double = Double.NaN) As String
            Try
                Dim Fehlermeldung As String = ""
                'Specific Storage Volume >>> Spezifisches Speichervolumen
                If VSp < 10 Or VSp > 200 Then
                    a = Double.NaN
                    g = Double.NaN
                    v = Double.NaN
                    Fehlermeldung = "Spezifisches Speichervolumen liegt nicht innerhalb des Gültigkeitesbereiches von 10 bis 200 mm! (VSp=" & FormatNumber(VSp, 1) & " mm)"
                    Return Fehlermeldung
                End If
                'Specific Water Demand >>> Spezifischer Wasserverbrauch
                If Not Double.IsNaN(VBr) Then
                    If VBr < 0 Or VBr > 5 Then
                        a = Double.NaN
                        g = Double.NaN
                        v = Double.NaN
                        Fehlermeldung = "Spezifischer Wasserverbrauch liegt nicht innerhalb des Gültigkeitesbereiches von 0,75 bis 5 mm/d! (VBr=" & FormatNumber(VBr, 2) & " mm/d)"
                        Return Fehlermeldung
                    End If
                End If

                'Specific Irrigation >>> Spezifische Bewässerung
                If Not Double.IsNaN(VBw) Then
                    If VBw < 0 Or VBw > 1000 Then
                        a = Double.NaN
                        g = Double.NaN
                        v = Double.NaN
                        Fehlermeldung = "Spezifische Bewässerung liegt nicht innerhalb des Gültigkeitesbereiches von 0 bis 1000! (VBw=" & FormatNumber(VBw, 2) & ")"
                        Return Fehlermeldung
                    End If
                End If

                Return Fehlermeldung
            Catch ex As Exception
                Return "Fehler beim Prüfen der Parametergrenzen"
            End Try
        End Function

        ''' <summary>
        ''' Returns the range-check message, or empty text on success; a runtime error returns the
        ''' exception text instead.
        ''' </summary>
        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
            Try
                Dim VSp As Double = Parameter(0).Wert 'Spezifisches Speichervolumen
                Dim VBr As Double = Parameter(1).Wert 'spezifischer Wasserverbrauch
                Dim VBw As Double = Parameter(2).Wert 'spezifische Bewaesserung
                Dim VIo As Double = Parameter(3).Wert 'mittlere Intensitaet bei Oberflaechenabfluss
                Dim rOb As Double = Parameter(4).Wert 'Oberflaechenbefestigungsgrad
                'einheitlicher mittlerer Spitzenabfluss Qa,Einheit 
                Dim QaEinheit As Double = Zufluss_m3 / (EZGGroesse_m2 - Groesse_m2) * 1000 / Niederschlag_mm 'spez Jahres-Niederschlagswassermenge in m3/(ha*mm)
                ' Because Groesse_m2 is 0, this reduces to Zufluss_m3 * 1000 / Niederschlag_mm;
                ' for example 600 m3 at 600 mm gives Qa = 1000. With zero inflow Qa is 0, and the
                ' divisions below produce infinities instead of throwing.
                Dim Qa As Double = QaEinheit * (EZGGroesse_m2 - Groesse_m2)
                'annahmen aus der Matrix
                Dim xV As Double = VSp / Qa * 1000 'spez. Gesamtspeichervolumen, an WaBiLa-Ausgabe angepasst
                Dim fBr As Double = (VBr + VBw) / Qa    'spez. Gesamtbedarf
                Dim fIo As Double = VIo / Qa * rOb    'spez. Abfluss-Intensität
                ' Caps the evaporation driver at the annual precipitation; for example 365 * 0.002
                ' + 0.5 = 1.23 stays below 600 mm.
                Dim GfVerdunstung As Double = Math.Min(Niederschlag_mm, 365 * fBr + fIo)
                'WaBiLa modell: gleichungen aktualisiert Version 2022-02-08

                Dim Fehlermeldung As String
                ' aAbfluss, aGWN and aVerdunstung are properties passed ByRef, so VB copies them
                ' back afterwards: a failed check leaves them at NaN unless the branches below
                ' overwrite them.
                Fehlermeldung = CheckParRanges(aAbfluss, aGWN, aVerdunstung, xV, fBr, fIo)
                ' Checked after the range test because zero inflow makes xV infinite, which also
                ' fails it; this branch then replaces the NaN factors with zeros.
                If Zufluss_m3 = 0 Then
                    Me.Fehlermeldung = "Die Regenwassernutzungsanlage hat keinen Zufluss!"
                    aAbfluss = 0
                    aGWN = 0
                    aVerdunstung = 0
                    aEntnahme = 0
                ElseIf Fehlermeldung = "" Then
                    'Neue Berechnungsvariante in WaBiLa (ab 2022-05-20)
                    aGWN = 0
                    If fIo > 0 Then
                        ' Fitted formula, used only when there is surface-runoff intensity;
                        ' otherwise evaporation is taken as zero.
                        aVerdunstung = 0.0006083 * fIo - 0.0000003127 * fIo ^ 2 - 0.0001927 * Niederschlag_mm + 0.0001831 * Verdunstung_mm_pot - 0.3092 * Math.Exp(3.269 / xV) + 1.424 / (2.782 + fBr) + 0.0001885 * GfVerdunstung
                    Else
                        aVerdunstung = 0
                    End If

                    If fBr > 0 Then
                        ' Math.Log needs fBr > 0, which the guard ensures, and xV is at least 10
                        ' after the range check.
                        aEntnahme = 0.4451 + -0.0003529 * Niederschlag_mm + -0.00007728 * Verdunstung_mm_pot + 0.06821 * Math.Log(xV) + -0.0002507 * fIo + 0.2349 * Math.Log(fBr) + 0.0001738 * GfVerdunstung
                    Else
                        aEntnahme = 0
                    End If

                    ' Runoff takes the remainder, so the three factors sum to 1 before
                    ' normalisation; a literal 0 fills the groundwater slot.
                    aAbfluss = 1 - aEntnahme - aVerdunstung
                    clsSystemelement.NormlizeAufteilungsfaktoren(aAbfluss, 0, aVerdunstung, aEntnahme)
                Else
                    Me.Fehlermeldung = Fehlermeldung
                End If

                ' With Groesse_m2 held at 0, this adds nothing to the inflow.
                Zufluss_m3 += Groesse_m2 * Niederschlag_mm / 1000 '[m3] ' Volumen, dass auf die Versickerungsfläche fällt
                GWN_m3 = 0
                ' Turns the factors into volumes from the element's inflow.
                Abfluss_m3 = Zufluss_m3 * aAbfluss
                Verdunstung_m3 = Zufluss_m3 * aVerdunstung
                ' Taken as the remainder so that runoff, evaporation and withdrawal always sum
                ' exactly to Zufluss_m3.
                Entnahme_m3 = Zufluss_m3 - Abfluss_m3 - Verdunstung_m3

                'Addieren zu des mittleren Niederschlagshöhe
                'auf die Höhen bezogen
                Zufluss_mm = Zufluss_m3 / (EZGGroesse_m2) * 1000
                GWN_mm = 0
                Abfluss_mm = Zufluss_mm * aAbfluss
                Verdunstung_mm = Zufluss_mm * aVerdunstung
                ' Also a remainder, mirroring the m3 split.
                Entnahme_mm = Zufluss_mm - Abfluss_mm - Verdunstung_mm

                Return Fehlermeldung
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
        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
            Get
                Return _Groesse_m2
            End Get
            Set(value As Double)
                ' Ignores the assigned value and resets to 0, so the element never takes an area
                ' of its own.
                _Groesse_m2 = 0
            End Set
        End Property
        Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
            Get
                Return _kfWert_mmh
            End Get
            Set(value As Double)
                _kfWert_mmh = value
            End Set
        End Property
        Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
        Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
                ' Always reports a zero size, matching the Groesse_m2 setter.
                Return True
            End Get
        End Property
        Public Property ID As Integer Implements ISystemelement.ID
        ''' <summary>
        ''' The only public property here that does not implement ISystemelement.
        ''' </summary>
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
        Public Property Fehlermeldung As String Implements ISystemelement.Fehlermeldung
        Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante
        Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
        Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
    End Class
End Namespace
