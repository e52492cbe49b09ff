' Models the undeveloped reference state of an area as a water-balance element. The yearly
' Zufluss_mm (shown as P) is split into Abfluss_mm, GWN_mm, Verdunstung_mm and Entnahme_mm, and
' aAbfluss, aGWN and aVerdunstung hold the first three as shares of Zufluss_mm.
' CalculateAufteilungsfaktoren fills the mm values according to BerechnungsMethodeBilanz: from
' stored fixed values, from cls_BaseGWNeu, or by adding up the elements of a shared list. It then
' derives the shares, and a PropertyChanged handler attached in the constructor keeps each mm
' value equal to its share × Zufluss_mm. All instances use the same shared list; lookups by ID or
' name read from it, as do the methods that push climate data and shares into other ISystemelement
' objects.
Imports System.ComponentModel
Imports WaBiLa_cr.Definitionen

Namespace Flaechen
Public Class clsUnbebauterZustand
    Implements ISystemelement
    Implements INotifyPropertyChanged

#Region "Properties"

    ''' <summary>
    ''' Created in Ini. The Zufluss_mm and Verdunstung_mm_pot setters write into it, so it must
    ''' exist before they run. The EineFläche_GWNeu mode takes its mm values from it.
    ''' </summary>
    Public Property GWNeuData As cls_BaseGWNeu

    ''' <summary>
    ''' FixedAbfluss, FixedGWN and FixedVerdunstung hold mm values for the fixed-factor modes. In
    ''' EineFläche_fixedFactors the mm setters copy every write into them.
    ''' BebauterZustand_fixedFactors fills them only after its sum check passes.
    ''' </summary>
    <Browsable(False)>
    Public Property FixedAbfluss As Double

    <Browsable(False)>
    Public Property FixedGWN As Double

    <Browsable(False)>
    Public Property FixedVerdunstung As Double

    <Browsable(False)>
    Public Property GISObjectID As Integer = -1

    ''' <summary>
    ''' Both constructors overwrite this default through Ini, and the parameterless one chooses
    ''' EineFläche_GWNeu.
    ''' </summary>
    <DisplayName("Berechnungsansatz")>
    Public Property BerechnungsMethodeBilanz As BerechnungUnbebauterZustand = BerechnungUnbebauterZustand.EineFläche_fixedFactors

    ''' <summary>
    ''' Shared, so there is one list for all instances. NameForID, IDForName, the Get methods and
    ''' the ListeFlächen mode all read this same list.
    ''' </summary>
    Private Shared _ListeUnbebauterZustand As New BindingList(Of clsUnbebauterZustand)

    ''' <summary>
    ''' Instance access to the shared field. The setter replaces the list for every instance and for
    ''' the shared lookups, not only for this object.
    ''' </summary>
    Public Property ListeUnbebauterZustand As BindingList(Of clsUnbebauterZustand)
        Get
            Return _ListeUnbebauterZustand
        End Get
        Set(value As BindingList(Of clsUnbebauterZustand))
            _ListeUnbebauterZustand = value
        End Set
    End Property
#Region "Properties UnbebauterZustand"

    ''' <summary>
    ''' Builds "|A|B" for names A and B, then drops the leading separator to give "A|B". An empty
    ''' list yields "".
    ''' </summary>
    Public Shared ReadOnly Property UnbebauterZustandAuswahlNamen As String
        Get
            Dim st As String = ""
            If _ListeUnbebauterZustand.Count > 0 Then
                For Each el As clsUnbebauterZustand In _ListeUnbebauterZustand
                    st = st & "|" & el.Name
                Next
            End If
            If st.Length > 1 Then
                Return st.Substring(1)
            Else
                Return st
            End If
        End Get
    End Property

    ''' <summary>
    ''' IntID is a String, and it is compared with the Integer ID through implicit conversion. The
    ''' first match in list order is returned, or "" if nothing matches.
    ''' </summary>
    Public Shared Function NameForID(ByVal IntID As String) As String

        Dim ls As List(Of String) = (From unb As clsUnbebauterZustand In _ListeUnbebauterZustand
                                     Where unb.ID = IntID
                                     Select unb.Name).ToList

        If ls.Count = 0 Then
            Return ""
        Else
            Return ls(0)
        End If
    End Function

    ''' <summary>
    ''' Returning Nothing from an Integer function gives 0, so an unknown name yields 0. With
    ''' duplicate names, the ID of the first one in list order is returned.
    ''' </summary>
    Public Shared Function IDForName(ByVal StName As String) As Integer

        Dim ls As List(Of Integer) = (From unb As clsUnbebauterZustand In _ListeUnbebauterZustand
                                      Where unb.Name = StName
                                      Select unb.ID).ToList
        If ls.Count = 0 Then
            Return Nothing
        Else
            Return ls(0)
        End If
    End Function

#End Region
    ''' <summary>
    ''' Copies P and ETp from the referenced list element into se. It returns "" on success, or the
    ''' exception text, so callers must check for a non-empty result.
    ''' </summary>
    Public Function GetClimateData(ByRef se As ISystemelement) As String

        Try
            Dim fuerUnbebautID As Integer = se.ID_unbebauterZustand
            Dim elUnbebaut As clsUnbebauterZustand
            If fuerUnbebautID > 0 Then
                ' Single throws when no element, or more than one, has this ID. The Catch turns
                ' that into the returned message, and se is left unchanged.
                elUnbebaut = (From ele In _ListeUnbebauterZustand
                              Where ele.ID = fuerUnbebautID
                              Select ele).Single
            Else
                ' An ID of zero or below means se has no reference, so this instance's own values
                ' are used.
                elUnbebaut = Me
            End If
            se.Niederschlag_mm = elUnbebaut.Niederschlag_mm
            se.Verdunstung_mm_pot = elUnbebaut.Verdunstung_mm_pot
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns the three shares of the chosen element through the ByRef arguments. The lookup and
    ''' error rules are the same as in GetClimateData.
    ''' </summary>
    Public Function Get_agv(ByVal fuerUnbebautID As Integer, ByRef a As Double, ByRef g As Double, ByRef v As Double) As String
        Try
            Dim elUnbebaut As clsUnbebauterZustand
            If fuerUnbebautID > 0 Then
                elUnbebaut = (From ele In _ListeUnbebauterZustand
                              Where ele.ID = fuerUnbebautID
                              Select ele).Single
            Else
                elUnbebaut = Me
            End If
            a = elUnbebaut.aAbfluss
            g = elUnbebaut.aGWN
            v = elUnbebaut.aVerdunstung
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Like GetClimateData, but it also copies kfWert_mmh and fills se's parameter slots depending
    ''' on se.ElementTyp. Other element types only receive P, ETp and kf.
    ''' </summary>
    Public Function GetETpPkfagv(ByRef se As ISystemelement) As String
        Try
            Dim fuerUnbebautID As Integer = se.ID_unbebauterZustand
            Dim elUnbebaut As clsUnbebauterZustand
            If fuerUnbebautID > 0 Then
                elUnbebaut = (From ele In _ListeUnbebauterZustand
                              Where ele.ID = fuerUnbebautID
                              Select ele).Single
            Else
                elUnbebaut = Me
            End If
            se.Niederschlag_mm = elUnbebaut.Niederschlag_mm
            se.Verdunstung_mm_pot = elUnbebaut.Verdunstung_mm_pot
            se.kfWert_mmh = elUnbebaut.kfWert_mmh
            ' Slots 0 to 2 receive the shares rounded to three decimals, as both value and
            ' recommended value. For example, an aAbfluss of 0.12345 becomes 0.123.
            If se.ElementTyp = "Garten, Grünflächen" Then
                se.Parameter(0).Wert = Math.Round(elUnbebaut.aAbfluss, 3)
                se.Parameter(0).Empfohlenerwert = Math.Round(elUnbebaut.aAbfluss, 3)
                se.Parameter(1).Wert = Math.Round(elUnbebaut.aGWN, 3)
                se.Parameter(1).Empfohlenerwert = Math.Round(elUnbebaut.aGWN, 3)
                se.Parameter(2).Wert = Math.Round(elUnbebaut.aVerdunstung, 3)
                se.Parameter(2).Empfohlenerwert = Math.Round(elUnbebaut.aVerdunstung, 3)
                ' The shares were just written into its parameters, so se recomputes its own split
                ' from them.
                se.CalculateAufteilungsfaktoren()
            ElseIf GruenflaechenTypen.Contains(se.ElementTyp) Then
                ' The codes come from the GWNeuData of the element looked up above, after
                ' Berechnen. Parameter needs at least 10 entries.
                elUnbebaut.GWNeuData.GWNeuData.Berechnen()
                se.Parameter(7).Wert = elUnbebaut.GWNeuData.GWNeuData.codeBoden
                se.Parameter(8).Wert = elUnbebaut.GWNeuData.GWNeuData.codeRelief
                se.Parameter(9).Wert = elUnbebaut.GWNeuData.GWNeuData.codeGWF
            End If
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function


    ''' <summary>
    ''' Always False. Unlike other elements, this one never reports a zero size.
    ''' </summary>
    Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Fills the mm values according to BerechnungsMethodeBilanz and then derives the shares from
    ''' them. A mode that fails its check returns its message at once, leaving the shares unchanged.
    ''' The message is also kept in Fehlermeldung, and an exception is returned as text.
    ''' </summary>
    Public Function CalculateAufteilungsfaktoren() As String _
    Implements ISystemelement.CalculateAufteilungsfaktoren

        Try
            Select Case BerechnungsMethodeBilanz
                Case BerechnungUnbebauterZustand.BebauterZustand_fixedFactors
                    ' Checks the user-entered mm values, with Entnahme_mm included, against
                    ' Zufluss_mm within 1 %. With P = 800, a sum of 795 passes (5/800 = 0.6 %),
                    ' but 790 fails (1.25 %). A Zufluss_mm of 0 gives Infinity or NaN here, so the
                    ' check always fails.
                    Dim summe As Double = Abfluss_mm + GWN_mm + Verdunstung_mm + _Entnahme_mm
                    If Not (Math.Abs(summe - Zufluss_mm) / Zufluss_mm < 0.01) Then
                        _Fehlermeldung = "Summe von RD+GWN+ETa entspricht nicht dem Niederschlag P=" &
                                            Format(Zufluss_mm, "n") & "! Fläche= " & Name & vbCrLf & "RD+GWN+ETa=" & FormatNumber(summe, 1) & " mm"
                        Return _Fehlermeldung
                    Else
                        ' Only a passing check stores the entered values as the fixed ones.
                        FixedAbfluss = Abfluss_mm
                        FixedGWN = GWN_mm
                        FixedVerdunstung = Verdunstung_mm
                        _Fehlermeldung = ""
                    End If
                Case BerechnungUnbebauterZustand.EineFläche_fixedFactors
                    ' The same 1 % check, but run on the stored fixed values instead of the
                    ' current mm values.
                    Dim summe As Double = FixedAbfluss + FixedGWN + FixedVerdunstung + _Entnahme_mm
                    If Not (Math.Abs(summe - Zufluss_mm) / Zufluss_mm < 0.01) Then
                        _Fehlermeldung = "Summe von RD+GWN+ETa entspricht nicht dem Niederschlag P=" &
                            Format(Zufluss_mm, "n") & "! Fläche= " & Name & vbCrLf & "RD+GWN+ETa=" & FormatNumber(summe, 1) & " mm"
                        ' Even on failure the fixed values are written back before returning. The
                        ' mm values therefore match them, while the shares stay as they were.
                        Abfluss_mm = FixedAbfluss
                        GWN_mm = FixedGWN
                        Verdunstung_mm = FixedVerdunstung
                        Return _Fehlermeldung
                    Else
                        Abfluss_mm = FixedAbfluss
                        GWN_mm = FixedGWN
                        Verdunstung_mm = FixedVerdunstung
                        _Fehlermeldung = ""
                    End If
                Case BerechnungUnbebauterZustand.EineFläche_GWNeu
                    ' Delegates the whole split to cls_BaseGWNeu, and copies its mm values only
                    ' when it reports no error.
                    _Fehlermeldung = GWNeuData.CalculateAufteilungsfaktoren()
                    If _Fehlermeldung = "" Then
                        Abfluss_mm = GWNeuData.Abfluss_mm
                        GWN_mm = GWNeuData.GWN_mm
                        Verdunstung_mm = GWNeuData.Verdunstung_mm
                    Else
                        Return _Fehlermeldung
                    End If
                Case BerechnungUnbebauterZustand.ListeFlächen
                    If ListeUnbebauterZustand.Count > 0 Then
                        _Fehlermeldung = ""
                        For Each el In ListeUnbebauterZustand
                            ' Each element computes its own split first. Once a message is
                            ' present, a line break is added after every later element, including
                            ' ones that returned "".
                            _Fehlermeldung = _Fehlermeldung + el.CalculateAufteilungsfaktoren()
                            If _Fehlermeldung <> "" Then _Fehlermeldung = _Fehlermeldung & vbCrLf
                        Next
                        Me.Groesse_m2 = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                         Select ise.Groesse_m2).Sum
                        Me.EZGGroesse_m2 = Me.Groesse_m2
                        ' Setting the m³ value divides by the summed area, which gives an
                        ' area-weighted P. For example, 1000 m² at 600 mm plus 3000 m² at 800 mm
                        ' is 3000 m³; over 4000 m² that is 750 mm.
                        Me.Zufluss_m3 = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                         Select ise.Zufluss_m3).Sum
                        ' The area-weighted mean ETp. Groesse_m2 is read through its getter, which
                        ' in this mode returns the sum of the list's areas.
                        Me.Verdunstung_mm_pot = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                         Select ise.Verdunstung_mm_pot * ise.Groesse_m2).Sum / Groesse_m2

                        ' As with Zufluss_m3, the setter turns the summed m³ back into mm over the
                        ' total area. So Abfluss_mm, GWN_mm and Verdunstung_mm end up as
                        ' area-weighted means.
                        Me.Abfluss_m3 = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                         Select ise.Abfluss_m3).Sum
                        Me.GWN_m3 = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                     Select ise.GWN_m3).Sum
                        Me.Verdunstung_m3 = (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                                             Select ise.Verdunstung_m3).Sum
                    Else
                        ' Nothing is returned here, so the shares below are still computed from
                        ' the current mm values.
                        _Fehlermeldung = "Es gibt keine Flächen für den unbebauten Zustand"
                    End If
            End Select

            ' Each share setter raises PropertyChanged. Once the handler is attached, it
            ' recomputes the mm value as share × Zufluss_mm, which gives back the same number. For
            ' example, 240 / 800 = 0.3 and 0.3 × 800 = 240.
            aAbfluss = Me.Abfluss_mm / Me.Zufluss_mm
            aGWN = Me.GWN_mm / Me.Zufluss_mm
            aVerdunstung = Me.Verdunstung_mm / Me.Zufluss_mm
            Return _Fehlermeldung
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function


    Private _Parameter As BindingList(Of clsParameter)

    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            Return _Parameter
        End Get
        Set(value As BindingList(Of clsParameter))
            _Parameter = value
        End Set
    End Property

    ''' <summary>
    ''' Ini replaces this default from the program settings.
    ''' </summary>
    Private _kfWert_mmh As Double = 36 '[mm/h]

    <DisplayName("kf-Wert (mm/h)")>
    Public Property kfWert_mmh() As Double Implements ISystemelement.kfWert_mmh
        Get
            Return _kfWert_mmh
        End Get
        Set(value As Double)
            If _kfWert_mmh <> value Then
                _kfWert_mmh = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("kfWert_mmh"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derived as the rest of 1, and writes are ignored. For example, 1 − 0.1 − 0.3 − 0.55 = 0.05.
    ''' </summary>
    <Browsable(False)>
    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
        Get
            Return 1 - _aAbfluss - _aGWN - _aVerdunstung
        End Get
        Set(value As Double)

        End Set
    End Property

    ''' <summary>
    ''' mm is litres per m², so mm / 1000 × m² gives m³. For example, 100 mm over 1000 m² is 100 m³.
    ''' The setter reverses this using the current Groesse_m2.
    ''' </summary>
    <Browsable(False)>
    Public Property Abfluss_m3() As Double Implements ISystemelement.Abfluss_m3
        Get
            Return Me.Abfluss_mm / 1000 * Groesse_m2
        End Get
        Set(value As Double)
            Abfluss_mm = value * 1000 / Groesse_m2
        End Set
    End Property

    Private _Abfluss_mm As Double

    <DisplayName("RD (mm/a)")>
    Public Property Abfluss_mm() As Double Implements ISystemelement.Abfluss_mm
        Get
            Return _Abfluss_mm
        End Get
        Set(value As Double)
            ' No PropertyChanged is raised here. In EineFläche_fixedFactors mode the write also
            ' becomes the fixed value used by the next calculation.
            _Abfluss_mm = value
            If BerechnungsMethodeBilanz = BerechnungUnbebauterZustand.EineFläche_fixedFactors Then FixedAbfluss = value
        End Set
    End Property

    Private _aAbfluss As Double

    <DisplayName("a (-)")>
    Public Property aAbfluss() As Double Implements ISystemelement.aAbfluss
        Get
            Return _aAbfluss
        End Get
        Set(value As Double)
            ' Raises only on a real change. The handler then rewrites Abfluss_mm as aAbfluss ×
            ' Zufluss_mm.
            If _aAbfluss <> value Then
                _aAbfluss = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("aAbfluss"))
            End If
        End Set
    End Property

    Private _aGWN As Double

    <DisplayName("g (-)")>
    Public Property aGWN() As Double Implements ISystemelement.aGWN
        Get
            Return _aGWN
        End Get
        Set(value As Double)
            If _aGWN <> value Then
                _aGWN = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("aGWN"))
            End If
        End Set
    End Property

    Private _GWN_mm As Double

    <DisplayName("GWN (mm/a)")>
    Public Property GWN_mm() As Double Implements ISystemelement.GWN_mm
        Get
            Return _GWN_mm
        End Get
        Set(value As Double)
            ' Mirrors into FixedGWN under the same mode rule as Abfluss_mm, and likewise raises no
            ' event.
            _GWN_mm = value
            If BerechnungsMethodeBilanz = BerechnungUnbebauterZustand.EineFläche_fixedFactors Then FixedGWN = value
        End Set
    End Property

    <Browsable(False)>
    Public Property GWN_m3() As Double Implements ISystemelement.GWN_m3
        Get
            Return GWN_mm / 1000 * Groesse_m2
        End Get
        Set(value As Double)
            GWN_mm = value * 1000 / Groesse_m2
        End Set
    End Property

    Private _aVerdunstung As Double

    <DisplayName("v (-)")>
    Public Property aVerdunstung() As Double Implements ISystemelement.aVerdunstung
        Get
            Return _aVerdunstung
        End Get
        Set(value As Double)
            If _aVerdunstung <> value Then
                _aVerdunstung = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("aVerdunstung"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The initialiser uses the DefaultETp_value that was current before Ini refreshes it from the
    ''' settings. Ini then sets the field again.
    ''' </summary>
    Private _Verdunstung_mm_pot As Double = DefaultETp_value

    <DisplayName("ETp (mm/a)")>
    Public Property Verdunstung_mm_pot() As Double Implements ISystemelement.Verdunstung_mm_pot
        Get
            Return _Verdunstung_mm_pot
        End Get
        Set(value As Double)
            ' Runs when either this field or the GWNeuData copy differs, so both are brought back
            ' to the same value.
            If GWNeuData?.Verdunstung_mm_pot <> value OrElse _Verdunstung_mm_pot <> value Then
                _Verdunstung_mm_pot = value
                GWNeuData.Verdunstung_mm_pot = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Verdunstung_mm_pot"))
            End If
        End Set
    End Property

    Private _Verdunstung_mm As Double

    <DisplayName("ETa (mm/a)")>
    Public Property Verdunstung_mm() As Double Implements ISystemelement.Verdunstung_mm
        Get
            Return _Verdunstung_mm
        End Get
        Set(value As Double)
            ' Also runs when only FixedVerdunstung differs. In EineFläche_fixedFactors mode this
            ' resynchronises the fixed copy even if the mm value itself is unchanged.
            If _Verdunstung_mm <> value Or FixedVerdunstung <> value Then
                _Verdunstung_mm = value
                If BerechnungsMethodeBilanz = BerechnungUnbebauterZustand.EineFläche_fixedFactors Then FixedVerdunstung = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Verdunstung_mm"))
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Verdunstung_m3() As Double Implements ISystemelement.Verdunstung_m3
        Get
            Return Verdunstung_mm / 1000 * Groesse_m2
        End Get
        Set(value As Double)
            Verdunstung_mm = value * 1000 / Groesse_m2
        End Set
    End Property

    ''' <summary>
    ''' m³ is derived from Zufluss_mm and the area. The setter therefore changes Zufluss_mm, with
    ''' all the side effects of that setter.
    ''' </summary>
    <Browsable(False)>
    Public Property Zufluss_m3() As Double Implements ISystemelement.Zufluss_m3
        Get
            Return Zufluss_mm / 1000 * Groesse_m2
        End Get
        Set(value As Double)
            Zufluss_mm = value * 1000 / Groesse_m2
        End Set
    End Property

    Private _Zufluss_mm As Double = DefaultP

    <Browsable(False)>
    Public Property Zufluss_mm() As Double Implements ISystemelement.Zufluss_mm
        Get
            Return _Zufluss_mm
        End Get
        Set(value As Double)
            ' Always raises, even for an unchanged value, and also passes P on to GWNeuData. The
            ' handler then recomputes all three mm values from the shares.
            _Zufluss_mm = value
            GWNeuData.Niederschlag_mm = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Zufluss_mm"))
        End Set

    End Property

    ''' <summary>
    ''' Another name for Zufluss_mm. Setting it raises both Zufluss_mm and Niederschlag_mm, so the
    ''' handler recomputes twice with the same result.
    ''' </summary>
    <DisplayName("P (mm/a)")>
    Public Property Niederschlag_mm() As Double Implements ISystemelement.Niederschlag_mm
        Get
            Return Zufluss_mm
        End Get
        Set(value As Double)
            If Zufluss_mm <> value Then
                Zufluss_mm = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Niederschlag_mm"))
            End If
        End Set
    End Property

    Private _Entnahme_mm As Double

    ''' <summary>
    ''' Writes the field directly, so no event is raised. The value only enters the sum checks of
    ''' the two fixed-factor modes.
    ''' </summary>
    <Browsable(False)>
    Public Property Entnahme_m3() As Double Implements ISystemelement.Entnahme_m3
        Get
            Return _Entnahme_mm / 1000 * Groesse_m2
        End Get
        Set(value As Double)
            _Entnahme_mm = value * 1000 / Groesse_m2
        End Set
    End Property

    <Browsable(False)>
    Public Property Entnahme_mm() As Double Implements ISystemelement.Entnahme_mm
        Get
            Return _Entnahme_mm
        End Get
        Set(value As Double)
            _Entnahme_mm = value
        End Set
    End Property

    ''' <summary>
    ''' The compiler-generated backing field of this auto-property is _Fehlermeldung.
    ''' CalculateAufteilungsfaktoren writes that field, which updates this property.
    ''' </summary>
    <Browsable(False)>
    Public Property Fehlermeldung As String = "" _
        Implements ISystemelement.Fehlermeldung

    <Browsable(False)>
    Public Property BerechnungsSchleife As Integer _
        Implements ISystemelement.BerechnungsSchleife
    <Browsable(False)>
    Public Property SystemVariante As clsSystemVariante _
        Implements ISystemelement.SystemVariante
    <Browsable(False)>
    Public Property EZGGroesse_m2 As Double _
        Implements ISystemelement.EZGGroesse_m2

    ''' <summary>
    ''' Used only outside the ListeFlächen mode. In that mode the getter overwrites it with the
    ''' summed list area on every read.
    ''' </summary>
    Private _Groesse_m2 As Double = 1000

    <DisplayName("Größe (m²)")>
    Public Property Groesse_m2() As Double Implements ISystemelement.Groesse_m2
        Get
            If BerechnungsMethodeBilanz = BerechnungUnbebauterZustand.ListeFlächen Then
                _Groesse_m2 = Groesse_Berechnen()
            End If
            Return _Groesse_m2
        End Get
        Set(value As Double)
            ' In ListeFlächen mode writes are ignored, because the area is always the sum of the
            ' list.
            If BerechnungsMethodeBilanz <> BerechnungUnbebauterZustand.ListeFlächen Then
                If _Groesse_m2 <> value Then
                    _Groesse_m2 = value
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Groesse_m2"))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds up Groesse_m2 over the shared list. An empty list gives 0.
    ''' </summary>
    Private Function Groesse_Berechnen() As Double
        Return (From ise As clsUnbebauterZustand In _ListeUnbebauterZustand
                Select ise.Groesse_m2).Sum
    End Function

    Public Property ID As Integer _
        Implements ISystemelement.ID

    Private _Name As String = "unbebaute Fläche"

    <DisplayName("Name")>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ElementTyp As String _
        Implements ISystemelement.ElementTyp
    <Browsable(False)>
    Public Property ElementTypCaption As String _
        Implements ISystemelement.ElementTypCaption
    <Browsable(False)>
    Public Property EntwaessertIn As Integer _
        Implements ISystemelement.EntwaessertIn
    <Browsable(False)>
    Public Property Gleichung As String _
        Implements ISystemelement.Gleichung

    ''' <summary>
    ''' Another name for ID. When GetClimateData receives a clsUnbebauterZustand, it therefore looks
    ''' up that object's own ID.
    ''' </summary>
    <Browsable(False)>
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
        Set(value As Integer)
            ID = value
        End Set
        Get
            Return ID
        End Get
    End Property

#End Region 'Properties

    ''' <summary>
    ''' The parameterless constructor uses the EineFläche_GWNeu mode.
    ''' </summary>
    Public Sub New()
#Region ""
        Call Ini(Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu)
        ' The handler is attached only after Ini. Events raised during Ini, such as for Zufluss_mm
        ' and the shares, do not trigger any recomputation of the mm values.
        AddHandler PropertyChanged, AddressOf OnPropertyChanged
#End Region
    End Sub

    Public Sub New(ByVal Berechnungsansatz As BerechnungUnbebauterZustand)
#Region ""
        Call Ini(Berechnungsansatz)
        AddHandler PropertyChanged, AddressOf OnPropertyChanged
#End Region
    End Sub


    ''' <summary>
    ''' Keeps the mm values consistent with the shares and with Zufluss_mm. It writes the backing
    ''' fields directly, so the mm setters' mirroring into the fixed values is bypassed. It then
    ''' re-raises the events so bound views refresh.
    ''' </summary>
    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim propertyname As String
        ' Static in an instance method gives one flag per object. It stops the events raised below
        ' from re-entering this handler, while other subscribers still receive them.
        Static running As Boolean = False
        If Not running Then
            Try
                running = True
                propertyname = e.PropertyName

                Select Case propertyname
                    Case "aAbfluss"
                        ' For example, aAbfluss 0.1 with Zufluss_mm 800 gives Abfluss_mm 80.
                        _Abfluss_mm = _aAbfluss * Zufluss_mm
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Abfluss_mm"))
                    Case "aGWN"
                        _GWN_mm = _aGWN * Zufluss_mm
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("GWN_mm"))
                    Case "aVerdunstung"
                        _Verdunstung_mm = _aVerdunstung * Zufluss_mm
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Verdunstung_mm"))
                    Case "Zufluss_mm", "Niederschlag_mm"  '' da in dieser Klasse RD etc. Von ZuflussMM über die Prozente abgeleitet werden
                        ' A change of P scales all three mm values by the unchanged shares. For
                        ' example, P going from 800 to 1000 turns GWN 240 into 300 at g = 0.3.
                        _Abfluss_mm = _aAbfluss * Zufluss_mm
                        _GWN_mm = _aGWN * Zufluss_mm
                        _Verdunstung_mm = _aVerdunstung * Zufluss_mm
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Abfluss_mm"))
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("GWN_mm"))
                        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Verdunstung_mm"))
                End Select
            Finally
                running = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. The order matters: GWNeuData must exist before
    ''' Zufluss_mm is set, and the final split needs both mode and inflow.
    ''' </summary>
    Private Sub Ini(ByVal Berechnungsansatz As BerechnungUnbebauterZustand)
#Region ""

        BerechnungsMethodeBilanz = Berechnungsansatz

        ' Goes through the setter, so PropertyChanged is raised. No handler of this class is
        ' attached yet.
        Me.kfWert_mmh = clsWABILAOptions.settings.kf_value
        ' These are shared defaults. Overwriting them changes the field initialisers of every
        ' instance created afterwards.
        Definitionen.DefaultP = clsWABILAOptions.settings.precipitation
        Definitionen.DefaultETp_value = clsWABILAOptions.settings.pot_evaporation
        ' The field initialiser ran before the line above.
        _Verdunstung_mm_pot = Definitionen.DefaultETp_value

        ' Splits DefaultP as 10/30/60 %, which sums to exactly P. With P = 800 this gives 80, 240
        ' and 480, so the EineFläche_fixedFactors check passes at once.
        FixedAbfluss = 0.1 * Definitionen.DefaultP
        FixedGWN = 0.3 * Definitionen.DefaultP
        FixedVerdunstung = 0.6 * Definitionen.DefaultP

        ' Must come before the Zufluss_mm assignment, whose setter writes into GWNeuData.
        GWNeuData = New cls_BaseGWNeu()
        GWNeuData.Verdunstung_mm_pot = Definitionen.DefaultETp_value

        Me.Zufluss_mm = DefaultP

        ' A new ID is taken on every construction. The object is not added to the shared list
        ' here.
        ID = clsSystemelement.GetID

        ' The names already in the shared list are passed with this object's name and ID to
        ' clsSystemelement.CheckNamen, and its result becomes the name.
        If _ListeUnbebauterZustand.Count > 0 Then
            Dim ls As List(Of String) = (From el As clsUnbebauterZustand In _ListeUnbebauterZustand
                                         Select el.Name).ToList
            Me.Name = clsSystemelement.CheckNamen(ls, Me.Name, ID)
        End If

        ' Computes the first split, so the shares are set as soon as the object exists. Any error
        ' message is kept in Fehlermeldung.
        Call CalculateAufteilungsfaktoren()
#End Region
    End Sub


    ''' <summary>
    ''' Raised by the setters above. Both the constructor's own handler and outside bindings, such
    ''' as the property grid, listen to it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
End Namespace
