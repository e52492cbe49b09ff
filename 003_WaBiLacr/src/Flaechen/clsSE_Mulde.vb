' Models an infiltration swale that splits its inflow into groundwater recharge, evaporation and
' runoff. CalculateAufteilungsfaktoren reads the kf value from Parameter(0). If no swale area is
' set, it sizes the swale from the catchment's runoff. It then checks the swale's size relative to
' the catchment against kf-dependent limits in Check_kfGroesse, fits the three factors with
' regression formulas and turns them into volumes and depths. The a_EZG and relGroese fields carry
' values from the calculation into Check_kfGroesse, which also runs from the Groesse_m2 setter.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports WaBiLa_cr.clsSystemelement


Namespace Flaechen
    Public Class clsSE_Mulde
        Implements ISystemelement


        ''' <summary>
        ''' Runoff coefficient of the connected catchment (without the swale). It is set in
        ''' CalculateAufteilungsfaktoren and reused by Check_kfGroesse to turn relative limits back
        ''' into m².
        ''' </summary>
        Private a_EZG As Double
        Private _Parameter As BindingList(Of clsParameter)
        Private Groesse_rel_Min As Double
        Private Groesse_rel_Max As Double

        ''' <summary>
        ''' Swale area as a percentage of the runoff-weighted connected area. It stays NaN until a
        ''' calculation runs, so Check_kfGroesse returns False before then without setting a
        ''' message.
        ''' </summary>
        Private relGroese As Double = Double.NaN

        Private _Groesse_m2 As Double
        Private _kfWert_mmh As Double = 36.0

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

        ''' <summary>
        ''' Returns an empty string on success, otherwise a message or the exception text.
        ''' </summary>
        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
            Try

                Dim kfWert_mmh = Me.Parameter(0).Wert

                If Me.Zufluss_m3 = 0.0 Then
                    Me.aAbfluss = Double.NaN
                    Me.aGWN = Double.NaN
                    Me.aVerdunstung = Double.NaN
                    Return "Die Mulde hat keinen Zufluss"
                End If

                If Double.IsNaN(_Groesse_m2) Then _Groesse_m2 = 0.0

                ' EZGGroesse_m2 is treated as including the swale, so subtracting it gives the
                ' connected area. Example: Zufluss 400 m³, connected 1000 m², 800 mm of rain gives
                ' 400/1000*1000/800 = 0.5.
                a_EZG = Me.Zufluss_m3 / (EZGGroesse_m2 - Groesse_m2) * 1000.0 / Me.Niederschlag_mm

                ' Auto-sizing: kf=36 gives 42.323*36^-0.314 ≈ 13.74 %, so Int(1000*0.5*13.74/100)
                ' = 68 m². The swale area is then added to EZGGroesse_m2, which keeps
                ' EZGGroesse_m2 - Groesse_m2 at the connected 1000 m².
                If (_Groesse_m2 = 0.0) Or Double.IsNaN(_Groesse_m2) Then
                    _Groesse_m2 = Int((EZGGroesse_m2 - Groesse_m2) * a_EZG * (42.323 * kfWert_mmh ^ -0.314) / 100.0)
                    EZGGroesse_m2 += _Groesse_m2
                End If

                ' With the example, 68/(0.5*1000)*100 = 13.6 %, inside the kf=36 range of about
                ' 9.16 to 19.27 %.
                relGroese = Me.Groesse_m2 / (a_EZG * (EZGGroesse_m2 - Groesse_m2)) * 100.0

                If Me.Check_kfGroesse = False Then
                    Me.aAbfluss = Double.NaN
                    Me.aGWN = Double.NaN
                    Me.aVerdunstung = Double.NaN
                    Return "Die Größe der Muldenversickerung liegt nicht im zulässigen Bereich!"
                End If

                ' Zufluss_m3 is changed in place by adding the rain falling on the swale itself:
                ' 400 + 68*0.8 = 454.4 m³. Zufluss_mm is that volume spread over the swale:
                ' 454.4/68*1000 ≈ 6682 mm.
                Me.Zufluss_m3 += Me.Groesse_m2 * Me.Niederschlag_mm / 1000.0
                Me.Zufluss_mm = Me.Zufluss_m3 / Me.Groesse_m2 * 1000.0

                If kfWert_mmh < _Parameter(0).Min Then
                    Me.aAbfluss = Double.NaN
                    Me.aGWN = Double.NaN
                    Me.aVerdunstung = Double.NaN
                    Fehlermeldung = "kf-Wert zu klein für Vesickerungsmulde!"
                    Return Fehlermeldung
                End If

                ' Regression for the recharge share from rain, potential evaporation, relative
                ' size and kf. The logarithms need a positive Niederschlag_mm and kf/relGroese.
                Me.aGWN = 0.8608 + _
                    0.02385 * Math.Log(Me.Niederschlag_mm) + _
                    -0.00005331 * Me.Verdunstung_mm_pot + _
                    -0.002827 * Me.relGroese + _
                    -0.000002493 * kfWert_mmh + _
                    0.0009514 * Math.Log(kfWert_mmh / Me.relGroese)

                Me.aVerdunstung = 2.611 / (-64.35 + Me.Niederschlag_mm) * Me.relGroese ^ 0.9425 + _
                    0.000008562 * Me.Verdunstung_mm_pot + _
                    -0.000001211 * kfWert_mmh

                ' Runoff takes whatever share recharge and evaporation leave.
                Me.aAbfluss = 1.0 - Me.aVerdunstung - Me.aGWN

                'Normalisieren
                NormlizeAufteilungsfaktoren(Me.aAbfluss, Me.aGWN, Me.aVerdunstung, 0.0)

                ' The _mm results refer to the swale area, because Zufluss_mm was computed per
                ' swale area.
                Me.GWN_m3 = Me.Zufluss_m3 * Me.aGWN
                Me.Abfluss_m3 = Me.Zufluss_m3 * Me.aAbfluss
                Me.Verdunstung_m3 = Me.Zufluss_m3 * Me.aVerdunstung
                Me.GWN_mm = Me.Zufluss_mm * Me.aGWN
                Me.Abfluss_mm = Me.Zufluss_mm * Me.aAbfluss
                Me.Verdunstung_mm = Me.Zufluss_mm * Me.aVerdunstung

                Return ""
            Catch ex As Exception
                Return ex.ToString
            End Try
        End Function

        Public Property Parameter() As BindingList(Of clsParameter) Implements ISystemelement.Parameter
            Get
                Return _Parameter
            End Get
            Set(value As BindingList(Of clsParameter))
                _Parameter = value
            End Set
        End Property

        ''' <summary>
        ''' Besides returning the result, this sets Fehlermeldung. When a limit fails, the message
        ''' reports the limit as an area in m² by reversing the relGroese formula.
        ''' </summary>
        Public Function Check_kfGroesse() As Boolean
            If Double.IsInfinity(_Parameter(0).Wert) Then
                Fehlermeldung = "kf-Wert zu klein für Vesickerungsmulde!"
                Return False
            End If
            ' Both limits fall as kf rises. For kf=36 the minimum is about 9.16 % and the maximum
            ' about 19.27 %.
            Groesse_rel_Min = 27.14 * _Parameter(0).Wert ^ -0.303
            Groesse_rel_Max = 62.414 * _Parameter(0).Wert ^ -0.328
            If Double.IsNaN(relGroese) Then Return False
            If relGroese < Groesse_rel_Min Then
                Fehlermeldung = "Die Größe der Muldenversickerung ist zu klein für den kf-Wert! > " & FormatNumber(Groesse_rel_Min / 100.0 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m²"
                Return False
            End If
            If relGroese > Groesse_rel_Max Then
                Fehlermeldung = "Die Größe der Muldenversickerung ist zu groß für den kf-Wert! < " & FormatNumber(Groesse_rel_Max / 100.0 * a_EZG * (EZGGroesse_m2 - Groesse_m2), 0) & " m²"
                Return False
            End If
            Return True
        End Function

        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
            Get
                Return _Groesse_m2
            End Get
            Set(value As Double)
                _Groesse_m2 = value
                ' Re-checks the limits on every assignment. The return value is ignored, so only
                ' Fehlermeldung reflects the result.
                Me.Check_kfGroesse()
            End Set
        End Property


        Public ReadOnly Property IsGroesse_null() As Boolean Implements ISystemelement.IsGroesse_null
            Get
                ' A swale always reports a non-null size.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The calculation reads Parameter(0).Wert, not this field. The setter copies the value
        ''' there when the list has entries, while the getter returns only the field.
        ''' </summary>
        Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
            Get
                Return _kfWert_mmh
            End Get
            Set(value As Double)
                _kfWert_mmh = value
                If Me._Parameter.Count > 0 Then Me._Parameter(0).Wert = value
            End Set
        End Property

    End Class
End Namespace
