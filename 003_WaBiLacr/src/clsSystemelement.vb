' Models one water-balance element, either a surface or a measure as chosen by FlRWB, around an
' inner ISystemelement that IniSE picks from the type string; many properties pass straight
' through to that inner object. Every constructor calls IniSE, which replaces the inner object,
' gives it default parameters, restores the size, makes the name unique and lets the variant's
' UnbebauterZustand seed it. CalculateAufteilungsfaktoren then runs the inner calculation. It
' either copies the inner results or, when only part of the area is developed, blends the factors
' with the undeveloped state and recomputes the flows. Inflow gathered by AddZufluss is the input
' to that calculation. The shared CurID hands out sequential IDs.
Imports WaBiLa_cr.Flaechen
Imports System.ComponentModel
''' <summary>
''' Flow results and the four split factors are stored in this class, not in the inner element, so
''' they can hold the blended values for a partly developed area.
''' </summary>
Public Class clsSystemelement

    Implements ISystemelement

    ''' <summary>
    ''' Replaced by each IniSE call. Parameters and other state held only by the old object are lost
    ''' then. Most members read it without a null check, so it must exist before they run.
    ''' </summary>
    Private _ISystemel As ISystemelement
    ''' <summary>
    ''' Decides whether FlaechenTyp or RWBTyp is the active type and whether _NameFläche or
    ''' _NameMaßnahme is the active name.
    ''' </summary>
    Private _ObjektTyp As FlRWB = FlRWB.Fläche

    ''' <summary>
    ''' stellt sicher, dass für die 3 Aufteilungsfaktoren aGWN, aAbfluss, aVerdunstung die
    ''' Summe gerade 1 ist und dass keiner der drei negativ ist
    ''' </summary>
    ''' <param name="a">Anteil Abfluss (-)| kann geändert werden</param>
    ''' <param name="g">Anteil GWN (-)| kann geändert werden</param>
    ''' <param name="v">Anteil Verdunstung(-)| kann geändert werden</param>
    ''' <param name="e">Anteil Entnahme(-)| kann geändert werden</param>
    ''' <returns>true, wenn keine Änderung erforderlich war</returns>
    Public Shared Function NormlizeAufteilungsfaktoren(ByRef a As Double, ByRef g As Double, ByRef v As Double, Optional ByRef e As Double = 0) As Boolean
        ' Each factor is first clamped into 0..1, then all four are divided by their sum. Example:
        ' a = 0.5, g = 0.3, v = 0.4, e = 0 gives a sum of 1.2 and then a ≈ 0.417, g = 0.25, v ≈
        ' 0.333.
        If a < 0 Then a = 0
        If a > 1 Then a = 1
        If g < 0 Then g = 0
        If g > 1 Then g = 1
        If v < 0 Then v = 0
        If v > 1 Then v = 1
        If e < 0 Then e = 0
        If e > 1 Then e = 1
        ' The test is exact equality on doubles, so a sum that differs from 1 only by rounding
        ' still goes through the division and returns False. If all four are 0, the sum is 0 and
        ' each division yields NaN.
        Dim Summe As Double = a + g + v + e
        If Summe = 1 Then
            Return True
        Else
            a = a / Summe
            g = g / Summe
            v = v / Summe
            e = e / Summe
            Return False
        End If
    End Function

    Sub New(xel As XElement, SysVari As clsSystemVariante)

        Try

            ' The stored ID is reused instead of drawing one from GetID, so loading does not
            ' advance the counter.
            ID = xel.@ID
            ' Stored before IniSE, which ties the inner element to this variant.
            Me._SystemVariante = SysVari

            Dim _ObjTyp As FlRWB = FlRWB.Fläche
            Dim typ As String = Flaechentypen()(0)

            Dim s As String = xel.@Typ
            ' ElementName is read as the type only when Typ parses as a FlRWB name. Otherwise typ
            ' stays the first entry of Flaechentypen.
            If [Enum].TryParse(Of FlRWB)(s, _ObjTyp) Then
                typ = xel.@ElementName
            End If

            ' IniSE must come before the assignments below, because Groesse_m2 and
            ' ID_unbebauterZustand write through to the inner element it creates.
            Call IniSE(_ObjTyp, typ)
            ' The loaded name goes straight into the field of the active kind. CheckElementname is
            ' not rerun, so a loaded name is kept as stored, while IniSE has already checked only
            ' the default names.
            If (Me.ObjektTyp = FlRWB.Maßnahme) Then
                _NameMaßnahme = (CStr(xel.@Name))
            Else
                _NameFläche = (CStr(xel.@Name))
            End If
            Me.EntwaessertIn = (CInt(xel.@EntwaessertIn))
            ' Val reads the leading number with a period as the decimal separator, whatever the
            ' current culture.
            Me.Groesse_m2 = Val(CStr(xel.@Groesse_m2))
            Me.ID_unbebauterZustand = (CInt(xel.@ID_unbebauterZustand))
            Me.Gebiet = (CInt(xel.@Gebiet))
            ' The share defaults to 1 and is replaced only when an attribute named anteilflaeche,
            ' in any case, is present. Setting it after Groesse_m2 runs the size setter again, so
            ' the inner element receives total × share.
            Me.AnteilFlaeche = (1)
            For Each s1 As XAttribute In xel.Attributes()
                If s1.Name.ToString.ToLower = "anteilflaeche" Then
                    Me.AnteilFlaeche = Val(CStr(xel.@AnteilFlaeche))
                End If
            Next

            ' Collects the Par elements under every WaBiLa Parameter descendant and sorts them by
            ' their ID attribute read as an integer, so the list order follows the ID and not the
            ' order in the document.
            Dim xEE As IEnumerable(Of XElement) = (From xPar In xel.Descendants(XName.Get("Parameter", "WaBiLa")).Elements(XName.Get("Par", "WaBiLa")) Select xPar Order By CInt(xPar.@ID))

            Dim xParameter As List(Of XElement) = xEE.ToList()
            Dim ParList As New BindingList(Of clsParameter)
            ' The defaults for this type supply only the recommended value. Wert, Min and Max
            ' always come from the file.
            Dim defPar As BindingList(Of clsParameter) = ParameterGetDefault(typ)

            For Each xPar In xParameter
                ' The stored Wert serves as the recommended value when no default parameter of the
                ' same name exists.
                Dim EmpfWert As Double = Val(CStr(xPar.@Wert))
                If Not defPar Is Nothing Then
                    ' Parameters are matched by exact name, and the first default with that name
                    ' wins.
                    Dim Parameter As clsParameter = defPar.Where(Function(dp) dp.Name = CStr(xPar.@Name)).FirstOrDefault
                    If Parameter IsNot Nothing Then
                        EmpfWert = Parameter.Empfohlenerwert
                    End If
                End If
                ParList.Add(New clsParameter(CStr(xPar.@Name),
                                             Val(CStr(xPar.@Wert)),
                                             Val(CStr(xPar.@Min)),
                                             Val(CStr(xPar.@Max)), EmpfWert))
            Next
            ' Replaces the default list that IniSE put on the inner element.
            Me.Parameter = ParList


        Catch ex As Exception
            ' Any exception is only printed to the debug output, so the element keeps whatever
            ' state it reached before the failure.
            Debug.Print(ex.ToString)
        End Try

    End Sub

    Sub New(_se As clsSystemelement, SysVari As clsSystemVariante)
        With _se

            ' The copy gets a fresh ID from GetID, not the ID of the source.
            Me.ID = Me.GetID
            ' _SystemVariante is still Nothing here, so IniSE binds and seeds the inner element
            ' from clsSystem.CurrentVariante. SysVari is applied only further down, through the
            ' property, which leaves the field unset.
            Me.IniSE(.ObjektTyp, .ElementTyp)

            ' The NameElement setter runs CheckElementname. If the source is in the same variant's
            ' list, the names clash and the copy gets " (new ID)" appended.
            Me.NameElement = .NameElement
            Me.EntwaessertIn = .EntwaessertIn

            Me.Groesse_m2 = .Groesse_m2
            Me.ID_unbebauterZustand = .ID_unbebauterZustand
            Me.Gebiet = .Gebiet
            ' Set after Groesse_m2, as on loading, so that the share area is pushed inside.
            Me.AnteilFlaeche = .AnteilFlaeche
            SystemVariante = SysVari

            ' Values are paired by position with the default list that IniSE created for the same
            ' type, not by name. Names and captions are overwritten as well, but the recommended
            ' values stay those of the defaults.
            For i As Integer = 0 To .Parameter.Count - 1
                Me.Parameter(i).Wert = .Parameter(i).Wert
                Me.Parameter(i).Min = .Parameter(i).Min
                Me.Parameter(i).Max = .Parameter(i).Max
                Me.Parameter(i).Name = .Parameter(i).Name
                Me.Parameter(i).Caption = .Parameter(i).Caption

            Next

        End With

    End Sub

    Sub New(FlaechOderMaßnahme As FlRWB, TypFlaecheMaßnahme As String)
        ' No variant is given, so IniSE binds the inner element to clsSystem.CurrentVariante.
        Me.ID = Me.GetID
        Me.IniSE(FlaechOderMaßnahme, TypFlaecheMaßnahme)

    End Sub

    Sub New(FlaechOderMaßnahme As FlRWB, TypFlaecheMaßnahme As String, SysVari As clsSystemVariante)
        Me.ID = Me.GetID
        ' The field is set before IniSE, so the inner element is bound to SysVari and seeded from
        ' its undeveloped state rather than from the current variant's.
        Me._SystemVariante = SysVari

        Me.IniSE(FlaechOderMaßnahme, TypFlaecheMaßnahme)

    End Sub
    ''' <summary>
    ''' für Serialisierung
    ''' </summary>
    Sub New()
        ' ObjektTyp and ElementTyp still hold their field initialisers here, Fläche and the first
        ' surface type, so an element made this way starts as that type.
        Me.ID = Me.GetID
        Me.IniSE(Me.ObjektTyp, Me.ElementTyp)
    End Sub

    ''' <summary>
    ''' vergibt laufende ID
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetID() As Integer
        ' Increments before returning, so after SetID(n) the next ID is n + 1.
        CurID += 1
        Return CurID
    End Function

    Public Shared Sub SetID(StartID As Integer)
        ' A StartID below IDs already in use makes GetID hand out those IDs again.
        CurID = StartID
    End Sub

    Public Function CheckElementname() As String
        ' Surface names are taken from Fläche elements and measure names from Maßnahme elements,
        ' all lower-cased and excluding this element by ID, into one combined list.
        Dim SEListe As IEnumerable(Of clsSystemelement) = Me.SystemVariante.SystemelementeListe.Where(Function(var) var.ID <> Me.ID And var.ObjektTyp = FlRWB.Fläche)

        Dim ListNamen As List(Of String) = SEListe.Select(Of String)(Function(var) var.Name.ToLower).ToList

        ListNamen.AddRange(Me.SystemVariante.SystemelementeListe.Where(Function(var) var.ID <> Me.ID And var.ObjektTyp = FlRWB.Maßnahme).Select(Of String)(Function(var) var.NameMaßnahme.ToLower).ToList)

        ' Both name fields are checked against the same list, so whichever one NameElement
        ' currently shows ends up distinct.
        Me._NameFläche = CheckNamen(ListNamen, Me._NameFläche, Me.ID)
        Me._NameMaßnahme = CheckNamen(ListNamen, Me._NameMaßnahme, Me.ID)
        Return Me.NameElement
    End Function

    ''' <summary>
    ''' stellt sicher dass der neue Name eindeutig ist (Vorkommen in <paramref name="Elements"/> enthalten,
    ''' dann " (<paramref name="NeueID"/>)" anfügen
    ''' </summary>
    ''' <param name="Elements">Liste der Namen der Systemelemente</param>
    ''' <param name="NeuerName">geplanter Name</param>
    ''' <param name="NeueID"></param>
    ''' <returns>entweder übergebener Name oder evt. " <paramref name="NeueID"/>" angefügt</returns>
    Public Shared Function CheckNamen(ByVal Elements As List(Of String), ByVal NeuerName As String, ByVal NeueID As Integer) As String

        ' The match ignores case. A name ending in ")" loses everything from its last "(" before
        ' the new suffix is added: "Dach (3)" with ID 7 becomes "Dach " & " (7)". A name that ends
        ' in ")" but has no "(" makes Substring throw. The result is not checked against the list
        ' again.
        If Elements.Contains(NeuerName, StringComparer.InvariantCultureIgnoreCase) Then

            If NeuerName.EndsWith(")") Then
                NeuerName = NeuerName.Substring(0, NeuerName.LastIndexOf("(")) & " (" & NeueID & ")"

            Else
                NeuerName = NeuerName & " (" & NeueID & ")"
            End If

        End If
        Return NeuerName
    End Function

    Sub IniSE(FlaechOderMaßnahme As FlRWB, TypFlaecheMaßnahme As String)
        Try
            ' The current total size is carried over to the new inner element. On the first call
            ' there is no inner element yet, so the size passed on is 0.
            Dim Groesse As Double = 0R
            If Not IsNothing(Me._ISystemel) Then
                Groesse = Me.Groesse_m2
            End If
            'bei einem Wechsel des Flächentyps kann ich die bisherige Fläche nicht einsetzen
            Select Case TypFlaecheMaßnahme
                ' The type name must match exactly, and several types share one class; asphalt and
                ' tight-jointed paving, for example, both use clsSE_Flachdach.
                Case "Steildach, alle Deckungsmaterialien", "Flachdach (Metall, Glas)"
                    Me._ISystemel = New clsSE_Steildach
                Case "Flachdach (Dachpappe, Faserzement)", "Flachdach (Kies)"
                    Me._ISystemel = New clsSE_Flachdach
                Case "Gründach mit Extensivbegrünung", "Gründach mit Intensivbegrünung"
                    Me._ISystemel = New clsSE_Gruendach
                Case "Einstaudach"
                    Me._ISystemel = New clsSE_Einstaudach
                Case "Asphalt, fugenloser Beton"
                    Me._ISystemel = New clsSE_Flachdach
                Case "Pflaster mit dichten Fugen"
                    Me._ISystemel = New clsSE_Flachdach
                Case "teildurchlässige Flächenbeläge (Fugenanteil 2% bis 5%)"
                    Me._ISystemel = New clsSE_teildurchlaessig_fugenarm
                Case "teildurchlässige Flächenbeläge (Fugenanteil 6% bis 10%)"
                    Me._ISystemel = New clsSE_teildurchlaessig_fugenreich
                Case "teildurchlässige Beläge (Porensteine, Sickersteine)"
                    Me._ISystemel = New clsSE_teildurchlaessig_full
                Case "Kiesbelag, Schotterrasen"
                    Me._ISystemel = New clsSE_teildurchlaessig_full
                Case "Rasengittersteine (Fugenanteil 20% – 30%)"
                    Me._ISystemel = New clsSE_teildurchlaessig_Rasengitter
                Case "wassergebundene Decke"
                    Me._ISystemel = New clsSE_wasserbedundeneDecke
                'Anlagen:
                Case "offenes Becken oder Sickeranlage"
                    ' Of the clsSE_FixedFactors cases, only the pipe/channel type and the
                    ' shaft/pipe/trench type pass True.
                    Me._ISystemel = New clsSE_FixedFactors(False)
                Case "geschlossenes Becken, befestigt"
                    Me._ISystemel = New clsSE_FixedFactors(False)
                Case "geschlossenes Becken, begrünt"
                    Me._ISystemel = New clsSE_FixedFactors(False)
                Case "offene Wasserfläche (> 1% v. Ages)"
                    Me._ISystemel = New clsSE_Teich
                Case "Garten, Grünflächen"
                    Me._ISystemel = New clsSE_FixedFactors(False)
                Case "Teich"
                    Me._ISystemel = New clsSE_Teich

                Case "Rohr, Rinne, steiler Graben"
                    Me._ISystemel = New clsSE_FixedFactors(True)

                ' This name contains a non-breaking space (U+00A0) before the percent sign, so the
                ' same text with a normal space does not match here and falls to Case Else.
                Case "flache Gräben mit Bewuchs (Fläche des Grabens A_Graben > 2" & ChrW(&HA0) & "% von angeschlossenem Au)"
                    Me._ISystemel = New clsSE_flacherGraben_FixedFactors()

                Case "Versickerungsfläche"
                    Me._ISystemel = New clsSE_VersFlaeche()

                Case "Versickerungsmulde"
                    Me._ISystemel = New clsSE_Mulde()

                Case "Versickerungsschacht, -rohr, -rigole"
                    Me._ISystemel = New clsSE_FixedFactors(True)

                Case "Mulden-Rigolen-Element"
                    Me._ISystemel = New clsSE_MuldenRigole()

                Case "Mulden-Rigolen-System"
                    Me._ISystemel = New clsSE_MuldenRigolenSystem()

                Case "Regenwassernutzung"
                    Me._ISystemel = New clsSE_Regenwassernutzung()

                Case "Regenbecken ohne Dauerstau"
                    Me._ISystemel = New clsSE_FixedFactors(False)

                Case "offenes Regenbecken mit Dauerstau"
                    Me._ISystemel = New clsSE_Teich()

                Case "Retentionsbodenfilter"
                    Me._ISystemel = New clsSE_FixedFactors(False)

                Case Else
                    ' Unlisted types become clsSE_Vegetationsflaeche when GruenflaechenTypen
                    ' contains them and clsSE_FixedFactors(False) otherwise, so every branch
                    ' assigns a new inner element.
                    If GruenflaechenTypen.Contains(TypFlaecheMaßnahme) Then
                        Me._ISystemel = New clsSE_Vegetationsflaeche(TypFlaecheMaßnahme)
                    Else
                        Me._ISystemel = New clsSE_FixedFactors(False)
                    End If
            End Select


            ' _SystemVariante is set only by the constructors that load or create an element for
            ' SysVari. Otherwise the current variant of clsSystem is used.
            If IsNothing(Me._SystemVariante) Then
                Me.SystemVariante = clsSystem.CurrentVariante
            Else
                Me.SystemVariante = Me._SystemVariante
            End If

            ' Type and default parameters go onto the new inner element and replace any parameter
            ' edits that the old one held.
            Me._ISystemel.ElementTyp = TypFlaecheMaßnahme
            Me._ISystemel.Parameter = ParameterGetDefault(TypFlaecheMaßnahme)
            ' Writing through the Groesse_m2 setter gives the new inner element total ×
            ' AnteilFlaeche, or 0 for a type without size.
            Me.Groesse_m2 = Groesse
            ' Assigned to the field, not to the property, because the ObjektTyp setter would call
            ' IniSE again.
            Me._ObjektTyp = FlaechOderMaßnahme

            If Me._ObjektTyp = FlRWB.Fläche Then

                ' Only the type field of the active kind is updated. The other keeps its last
                ' value, so switching ObjektTyp back restores it.
                Me.FlaechenTyp = TypFlaecheMaßnahme
            Else
                Me.RWBTyp = TypFlaecheMaßnahme
            End If

            ' Needs SystemVariante, which is set above, and may add " (ID)" to both names.
            Me.CheckElementname()

            If Not IsNothing(Me.SystemVariante) Then

                ' Runs after type, parameters and size are set, and only when a variant exists,
                ' handing the new inner element to the variant's UnbebauterZustand.
                SystemVariante.UnbebauterZustand.GetETpPkfagv(Me._ISystemel)
            End If

            ' These overrides come last so that defaults and seeding cannot undo them: a pond ends
            ' with an empty parameter list, and the listed types, including an empty type, end
            ' with an inner size of 0.
            Select Case TypFlaecheMaßnahme
                Case "Teich" 'keine Geometrie
                    Me._ISystemel.Parameter.Clear()

                Case "Versickerungsschacht, -rohr, -rigole", "Rohr, Rinne, steiler Graben", ""
                    Me._ISystemel.Groesse_m2 = 0

            End Select

        Catch ex As Exception
            ' Errors go to clsSystem.AddError instead of being thrown, so the element keeps
            ' whatever IniSE reached before the failure.
            Call clsSystem.AddError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' liefert die Default-Parameter für den <paramref name="TypFlaecheMaßnahme"/> zurück
    ''' </summary>
    ''' <param name="TypFlaecheMaßnahme"></param>
    ''' <returns></returns>
    Public Shared Function ParameterGetDefault(TypFlaecheMaßnahme As String) As BindingList(Of clsParameter)
        Try
            ' The ?. operator yields Nothing when no default-parameter document is loaded, and an
            ' empty list is returned in that case.
            Dim xDoc As Xml.Linq.XElement = clsSystem.DefaultParameter?.Root

            If xDoc Is Nothing Then
                Debug.Print("DefaultParameter.Root ist Nothing!")
                Return New BindingList(Of clsParameter)
            End If


            ' Takes the Parameters children of DefPar Element entries whose Name equals the type
            ' exactly. For any type starting with "flache Gräben", every entry starting that way
            ' matches regardless of case, so the space variant in that name does not matter here.
            Dim Parameters = (From par In xDoc.Elements(XName.Get("Element", "DefPar")).Elements(XName.Get("Parameters", "DefPar"))
                              Where par.Parent.@Name = TypFlaecheMaßnahme OrElse
                                    (TypFlaecheMaßnahme.StartsWith("flache Gräben", StringComparison.OrdinalIgnoreCase) _
                                    AndAlso par.Parent.@Name.StartsWith("flache Gräben", StringComparison.OrdinalIgnoreCase))
                              Select par).ToArray

            Debug.Print($"ParameterGetDefault '{TypFlaecheMaßnahme}': {Parameters.Length} Treffer")

            Dim ParameterResult As New BindingList(Of clsParameter)

            ' Each match becomes one parameter whose recommended value equals its Wert. With no
            ' matches GetUpperBound(0) is -1, the loop is skipped and an empty list is returned.
            For i As Integer = 0 To Parameters.GetUpperBound(0)
                ParameterResult.Add(New clsParameter(CStr(Parameters(i).@Name),
                                                     Val(CStr(Parameters(i).@Wert)),
                                                     Val(CStr(Parameters(i).@Min)),
                                                     Val(CStr(Parameters(i).@Max)),
                                                     Val(CStr(Parameters(i).@Wert))
                                                     ))
            Next
            Return ParameterResult

        Catch ex As Exception
            Debug.Print("ParameterGetDefault Fehler: " & ex.Message)
            ' Errors also yield an empty list rather than Nothing, so callers can iterate the
            ' result without a null check.
            Return New BindingList(Of clsParameter)
        End Try
    End Function

    Function ParameterFromXML(xParameter As Xml.Linq.XElement) As clsParameter

        ' Uses the four-argument clsParameter constructor, so no recommended value is passed.
        Return New clsParameter(CStr(xParameter.@Name),
                                Val(CStr(xParameter.@Wert)),
                                Val(CStr(xParameter.@Min)),
                                Val(CStr(xParameter.@Max)))

    End Function

    ''' <summary>
    ''' addiert <paramref name="dbZufluss_m3"/> auf Zufluss_m3
    ''' </summary>
    ''' <param name="dbZufluss_m3"></param>
    ''' <returns></returns>
    Public Function AddZufluss(dbZufluss_m3 As Double) As String
        Try
            ' Adds to the stored inflow. Only the Zufluss_m3 setter and
            ' CalculateAufteilungsfaktoren overwrite it, so consecutive calls accumulate until one
            ' of those writes it.
            Me._Zufluss_m3 += dbZufluss_m3
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function


    Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Dim se As ISystemelement = Me._ISystemel
        'berechnen der Werte
        ' ggf. Überschreiben der initialen Aufteilungs-Faktoren
        Me._ISystemel.Fehlermeldung = ""
        Dim MessageE As String = ""
        ' Results are reset to NaN and the factors to 0 first, so a failed run shows unset values
        ' instead of the previous results. _Zufluss_m3 is not reset because it carries the inflow
        ' collected by AddZufluss.
        Me._Zufluss_mm = Double.NaN
        Me._Abfluss_mm = Double.NaN
        Me._Abfluss_m3 = Double.NaN
        Me._GWN_mm = Double.NaN
        Me._GWN_m3 = Double.NaN
        Me._Verdunstung_mm = Double.NaN
        Me._Verdunstung_m3 = Double.NaN
        Me._Entnahme_mm = Double.NaN
        Me._Entnahme_m3 = Double.NaN
        Me._aAbfluss = 0
        Me._aGWN = 0
        Me._aVerdunstung = 0
        Me._aEntnahme = 0
        ' A NaN inflow reaches the inner element as 0.
        If Not Double.IsNaN(Me._Zufluss_m3) Then
            'sollte von AddZufluss gesetzt sein
            se.Zufluss_m3 = Me._Zufluss_m3
        Else
            se.Zufluss_m3 = 0
        End If

        If Me.AnteilFlaeche < 1 Then
            'enthält unmittelbare und verzögerte Flächen, Zufluss ist also bereits
            ' in Abhängigkeit der Aufteilung vom unbebauten Zustand (v. oberen Funktion)
            ' aufgeteilt
            MessageE = se.CalculateAufteilungsfaktoren
            ' The message is stored on the inner element only if it has no message yet, and it is
            ' also returned, so the results stay NaN.
            If MessageE <> "" Then
                If se.Fehlermeldung = "" Then se.Fehlermeldung = MessageE

                Return MessageE
            End If
            Dim aUnbebaut As Double
            Dim gUnbebaut As Double
            Dim vUnbebaut As Double

            ' Get_agv fills the three undeveloped-state factors by reference for this element's
            ' ID_unbebauterZustand. A non-empty message aborts with all results still NaN.
            MessageE = SystemVariante.UnbebauterZustand.Get_agv(Me.ID_unbebauterZustand, aUnbebaut, gUnbebaut, vUnbebaut)
            If MessageE <> "" Then
                Return MessageE
            End If
            ' Factors are blended by area share. With AnteilFlaeche 0.6, inner a = 0.9 and
            ' undeveloped aUnbebaut = 0.1 this gives 0.6 × 0.9 + 0.4 × 0.1 = 0.58. The inner element must
            ' be calculated first because its factors feed this blend.
            Me.aAbfluss = se.aAbfluss * Me._AnteilFlaeche +
                                                 (1 - Me._AnteilFlaeche) * aUnbebaut
            ' With AnteilFlaeche 0 these become the undeveloped factors alone; with 1 this branch
            ' is not taken at all.
            Me.aGWN = se.aGWN * Me._AnteilFlaeche +
                                                 (1 - Me._AnteilFlaeche) * gUnbebaut
            Me.aVerdunstung = se.aVerdunstung * Me._AnteilFlaeche +
                                                 (1 - Me._AnteilFlaeche) * vUnbebaut
            ' The undeveloped part withdraws nothing.
            Me.aEntnahme = se.aEntnahme * Me._AnteilFlaeche
            ' Properties passed ByRef are copied in and written back through their setters after
            ' the call. The four blended factors therefore leave here clamped to 0..1 and summing
            ' to 1.
            NormlizeAufteilungsfaktoren(Me.aAbfluss, Me.aGWN, Me.aVerdunstung, Me.aEntnahme)

            'Anteil an Verzögerung enthalten
            Me._Zufluss_m3 = se.Zufluss_m3 + _
                            Me.Niederschlag_mm / 1000 * (Me._GesamtFlaechenGroesse_m2 - Me._AnteilFlaecheGroesse_m2)
            ' The total just computed adds rain on the undeveloped remainder to the inner inflow:
            ' 600 mm rain, 100 m² total and 60 m² share give se.Zufluss_m3 + 0.6 × 40 =
            ' se.Zufluss_m3 + 24 m³. Dividing by the 100 m² total and multiplying by 1000 converts
            ' this to mm.
            Me._Zufluss_mm = Me._Zufluss_m3 / Me._GesamtFlaechenGroesse_m2 * 1000
            ' Each volume and depth is the total inflow times its normalised factor, so the four
            ' volumes add back up to _Zufluss_m3 within rounding.
            Me._Abfluss_m3 = Me._Zufluss_m3 * Me.aAbfluss
            Me._Abfluss_mm = Me._Zufluss_mm * Me.aAbfluss
            Me._GWN_m3 = Me._Zufluss_m3 * Me.aGWN
            Me._GWN_mm = Me._Zufluss_mm * Me.aGWN
            Me._Verdunstung_m3 = Me._Zufluss_m3 * Me.aVerdunstung
            Me._Verdunstung_mm = Me._Zufluss_mm * Me.aVerdunstung
            Me._Entnahme_m3 = Me._Zufluss_m3 * Me.aEntnahme
            Me._Entnahme_mm = Me._Zufluss_mm * Me.aEntnahme

        Else

            ' With the whole area developed, the inner element's results are taken over unchanged.
            ' On error they stay NaN with factors 0, and the message is still returned.
            MessageE = se.CalculateAufteilungsfaktoren

            If MessageE <> "" Then
                If se.Fehlermeldung = "" Then se.Fehlermeldung = MessageE
            Else

                Me._Zufluss_mm = se.Zufluss_mm
                Me._Zufluss_m3 = se.Zufluss_m3
                Me._aAbfluss = se.aAbfluss
                Me._Abfluss_mm = se.Abfluss_mm
                Me._Abfluss_m3 = se.Abfluss_m3
                Me._aGWN = se.aGWN
                Me._GWN_mm = se.GWN_mm
                Me._GWN_m3 = se.GWN_m3
                Me._aVerdunstung = se.aVerdunstung
                Me._Verdunstung_mm = se.Verdunstung_mm
                Me._Verdunstung_m3 = se.Verdunstung_m3
                Me._aEntnahme = se.aEntnahme
                Me._Entnahme_mm = se.Entnahme_mm
                Me._Entnahme_m3 = se.Entnahme_m3
            End If
        End If

        ' An empty string means success; otherwise the text is the first message met.
        Return MessageE 'ggf. Warnung
    End Function


    <DisplayName("Elementtyp")>
    Public Property ObjektTyp As FlRWB
        Get
            Return Me._ObjektTyp
        End Get
        Set(value As FlRWB)
            If value <> Me._ObjektTyp Then
                Me._ObjektTyp = value
                ' _ObjektTyp is changed first, so ElementTyp now returns the type stored for the
                ' new kind, and IniSE rebuilds the element with that type.
                Me.IniSE(value, Me.ElementTyp)
            Else

                Me._ObjektTyp = value
            End If

        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property ObjectTypExtended() As FlRWB_ext
        Get
            ' Computed from the type string on each read, so it follows ElementTyp rather than
            ' ObjektTyp.
            Return Estimate_FlRWB_ext(Me.ElementTyp)
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the surface name whatever ObjektTyp is. Unlike NameElement, its setter does
    ''' not run CheckElementname.
    ''' </summary>
    Public Property Name As String

        Get
            Return Me._NameFläche

        End Get
        Set(value As String)
            Me._NameFläche = value
        End Set
    End Property
    ''' <summary>
    ''' Same for the measure name: stored as is, with no uniqueness check.
    ''' </summary>
    Public Property NameMaßnahme As String
        Get
            Return Me._NameMaßnahme
        End Get
        Set(value As String)

            Me._NameMaßnahme = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults used until a name is assigned. The CheckElementname call in IniSE can add " (ID)"
    ''' to them when an element is created.
    ''' </summary>
    Private _NameFläche As String = "Fläche"
    Private _NameMaßnahme As String = "RWB"

    ''' <summary>
    ''' liefert den Typ, <see cref="Name"/> oder <see cref="NameMaßnahme"/>, oder setzt ihn, zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("Name")>
    Public Property NameElement As String
        Get

            If Me.ObjektTyp = FlRWB.Maßnahme Then
                Return Me.NameMaßnahme
            Else
                Return Me.Name
            End If
        End Get
        Set(value As String)
            If Me.ObjektTyp = FlRWB.Maßnahme Then
                Me.NameMaßnahme = value
            Else
                Me.Name = value
            End If
            ' Every assignment runs the uniqueness check, which can rewrite both name fields, so
            ' the value read back may differ from the one set.
            Me.CheckElementname()
        End Set
    End Property

    <DisplayName("Fläche / Anlage")>
    Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
        Get
            ' Browsable alias of ElementTyp; setting it goes through the same validation.
            Return Me.ElementTyp
        End Get
        Set(value As String)
            Me.ElementTyp = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ElementTyp As String Implements ISystemelement.ElementTyp
        Get
            Return If(Me._ObjektTyp = FlRWB.Fläche, Me.FlaechenTyp, Me.RWBTyp)
        End Get
        Set(value As String)
            If Me._ObjektTyp = FlRWB.Fläche Then
                ' An unknown type is replaced by the first entry of Flaechentypen, or of Anlagen
                ' for measures. IniSE runs only when the validated type really changes, so
                ' assigning the current type keeps parameters and inner state.
                If Not Flaechentypen.Contains(value) Then
                    value = Flaechentypen()(0)
                End If
                If value <> Me.FlaechenTyp Then
                    Me.IniSE(Me._ObjektTyp, value)
                End If
            Else
                If Not Anlagen.Contains(value) Then
                    value = Anlagen()(0)
                End If
                If value <> Me.RWBTyp Then
                    Me.IniSE(Me._ObjektTyp, value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' One stored type per kind. Only IniSE writes them, each time for the active kind.
    ''' </summary>
    Private RWBTyp As String = Anlagen()(0)
    Private FlaechenTyp As String = Flaechentypen()(0)


    ''' <summary>
    ''' setzt und gibt die Größe des mit grün bezeichneten Teils
    ''' der Kombinationsfläche zurück
    ''' (nicht beim RHB der Retentionsbodenfilterbeckenoberfläche)
    ''' </summary>
    ''' <returns></returns>
    <Browsable(False)>
    Public Property EZGGroesse_m2() As Double Implements ISystemelement.EZGGroesse_m2
        Get
            ' Kept only on the inner element, so it is not carried over when IniSE replaces that
            ' element.
            Return Me._ISystemel.EZGGroesse_m2
        End Get
        Set(value As Double)
            Me._ISystemel.EZGGroesse_m2 = value
        End Set
    End Property

    ''' <summary>
    ''' Total area and share area, where the share area is total × AnteilFlaeche and is what the
    ''' inner element receives. Both start at 100 m² until a size is assigned.
    ''' </summary>
    Private _GesamtFlaechenGroesse_m2 As Double = 100
    Private _AnteilFlaecheGroesse_m2 As Double = 100

    ''' <summary>
    ''' setzt und gibt die Größe des mit gelb bezeichneten Teils
    ''' der Kombinationsfläche zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("Fläche (m²)")>
    Public Property Groesse_m2() As Double Implements ISystemelement.Groesse_m2
        Get
            ' Returns 0 when the inner element has no size. A total of 0 counts as not set: the
            ' share is reset to 1 and the total is taken from the inner element, as after the
            ' first IniSE call wrote 0.
            If Me.IsGroesse_null Then Return 0
            If Me._GesamtFlaechenGroesse_m2 = 0 Then

                Me._AnteilFlaeche = 1
                Me._GesamtFlaechenGroesse_m2 = Me._ISystemel.Groesse_m2
            End If
            Return Me._GesamtFlaechenGroesse_m2
        End Get
        Set(value As Double)
            ' Example: total 200 m² with AnteilFlaeche 0.25 stores 200 and gives the inner element
            ' 50 m². For types without size, only the inner size is forced to 0 and the stored
            ' total is left unchanged.
            If Me.IsGroesse_null Then
                Me._ISystemel.Groesse_m2 = 0
            Else
                Me._GesamtFlaechenGroesse_m2 = value
                Me._AnteilFlaecheGroesse_m2 = Me._GesamtFlaechenGroesse_m2 * Me._AnteilFlaeche
                Me._ISystemel.Groesse_m2 = Me._AnteilFlaecheGroesse_m2
            End If
        End Set
    End Property

    ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
        Get
            Return Me._ISystemel.IsGroesse_null
        End Get
    End Property

    ''' <summary>
    ''' Only stored, loaded and copied; nothing in this class reads its value otherwise.
    ''' </summary>
    Public Property Gebiet As Integer
    ''' <summary>
    ''' Anteil der Fläche (Gelbe Fläche) in einem bestehenden Gebiet
    ''' </summary>
    ''' <remarks></remarks>
    Private _AnteilFlaeche As Double = 1
    ''' <summary>
    ''' relative Flächengröße beträgt zwischen 0 und 1
    ''' _GesamtAnteilFlaechenGroesse_m2 muss > 0 gesetzt sein
    ''' </summary>
    ''' <returns></returns>

    Public Property AnteilFlaeche() As Double
        Get
            Return Me._AnteilFlaeche
        End Get
        Set(value As Double)
            ' Reassigning the total pushes the new share area into the inner element. Out-of-range
            ' values become 1.
            If value <= 1 And value >= 0 Then
                ' The bounds 0 and 1 are both accepted. At 0 the inner element gets size 0 and
                ' CalculateAufteilungsfaktoren uses only the undeveloped factors, with Entnahme 0.
                Me._AnteilFlaeche = value
            Else
                Me._AnteilFlaeche = 1 'Relativ in Bezug zur Gesamtfläche
            End If
            Me.Groesse_m2 = Me._GesamtFlaechenGroesse_m2

        End Set
    End Property
    ''' <summary>
    ''' The factor and flow fields below are written directly by CalculateAufteilungsfaktoren.
    ''' Unlike the delegated properties, they are kept when IniSE replaces the inner element.
    ''' </summary>
    Private _aAbfluss As Double = 0
    ''' <summary>
    ''' setzt und gibt den anteilmäßigen Aufteilungsfaktor für den Abfluss zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("a (-)")>
    Public Property aAbfluss() As Double Implements ISystemelement.aAbfluss
        Get
            Return Me._aAbfluss
        End Get
        Set(value As Double)
            Me._aAbfluss = value
        End Set
    End Property

    'Anteil des Niederschlags, der in den Grundwasserkörper entfällt
    Private _aGWN As Double = 0
    ''' <summary>
    ''' setzt und gibt den anteilmäßigen Aufteilungsfaktor für die Grundwasserneubildung zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("g (-)")>
    Public Property aGWN() As Double Implements ISystemelement.aGWN
        Get
            Return Me._aGWN
        End Get
        Set(value As Double)
            Me._aGWN = value
        End Set
    End Property
    Private _aVerdunstung As Double = 0
    ''' <summary>
    ''' setzt und gibt den anteilmäßigen Aufteilungsfaktor für die Verdunstung zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("v (-)")>
    Public Property aVerdunstung() As Double Implements ISystemelement.aVerdunstung
        Get
            Return Me._aVerdunstung
        End Get
        Set(value As Double)
            Me._aVerdunstung = value
        End Set
    End Property
    Private _aEntnahme As Double = 0
    ''' <summary>
    ''' setzt und gibt den anteilmäßigen Aufteilungsfaktor für die Entnahme zurück
    ''' </summary>
    ''' <returns></returns>
    <DisplayName("Entnahme (-)")>
    Public Property aEntnahme() As Double Implements ISystemelement.aEntnahme
        Get
            Return Me._aEntnahme
        End Get
        Set(value As Double)
            Me._aEntnahme = value
        End Set
    End Property

    Private _Zufluss_mm As Double = 0

    <DisplayName("Zufluss (mm/a)")>
    Public Property Zufluss_mm() As Double Implements ISystemelement.Zufluss_mm
        Get
            Return Me._Zufluss_mm
        End Get
        Set(value As Double)
            Me._Zufluss_mm = value
        End Set
    End Property
    Private _Abfluss_mm As Double = 0

    <DisplayName("RD (mm/a)")>
    <Browsable(True)>
    Public Property Abfluss_mm() As Double Implements ISystemelement.Abfluss_mm
        Get
            Return Me._Abfluss_mm
        End Get
        Set(value As Double)
            ' The setter caps the depth at Zufluss_mm. CalculateAufteilungsfaktoren writes the
            ' field directly and bypasses this cap.
            If value > Me.Zufluss_mm Then
                Me._Abfluss_mm = Me.Zufluss_mm
            Else
                Me._Abfluss_mm = value
            End If
        End Set
    End Property
    Private _GWN_mm As Double = 0
    <Browsable(True)>
    <DisplayName("GWN (mm/a)")>
    Public Property GWN_mm() As Double Implements ISystemelement.GWN_mm
        Get
            Return Me._GWN_mm
        End Get
        Set(value As Double)
            ' Same cap at Zufluss_mm as for Abfluss_mm.
            If value > Me.Zufluss_mm Then
                Me._GWN_mm = Me.Zufluss_mm
            Else
                Me._GWN_mm = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' falls kleiner 0: Zufluss von außen
    ''' </summary>
    Private _Entnahme_mm As Double = 0
    <Browsable(True)>
    Public Property Entnahme_mm() As Double Implements ISystemelement.Entnahme_mm
        Get
            Return Me._Entnahme_mm
        End Get
        Set(value As Double)
            ' Unlike the other three depths, there is no cap here.
            Me._Entnahme_mm = value


        End Set
    End Property

    Private _Verdunstung_mm As Double = 0
    <Browsable(True)>
    <DisplayName("ETa (mm/a)")>
    Public Property Verdunstung_mm() As Double Implements ISystemelement.Verdunstung_mm
        Get
            Return Me._Verdunstung_mm
        End Get
        Set(value As Double)

            ' Same cap at Zufluss_mm as for Abfluss_mm.
            If value > Me.Zufluss_mm Then
                Me._Verdunstung_mm = Me.Zufluss_mm
            Else
                Me._Verdunstung_mm = value

            End If
        End Set
    End Property
    ''' <summary>
    ''' Serves as both input and output: AddZufluss accumulates into it before a calculation, and
    ''' the calculation then overwrites it with the element's resulting inflow.
    ''' </summary>
    Private _Zufluss_m3 As Double = 0
    <Browsable(True)>
    <DisplayName("Zufluss (m³/a)")>
    Public Property Zufluss_m3() As Double Implements ISystemelement.Zufluss_m3
        Get
            Return Me._Zufluss_m3
        End Get
        Set(value As Double)
            Me._Zufluss_m3 = value

        End Set
    End Property
    Private _Abfluss_m3 As Double = 0
    <Browsable(True)>
    <DisplayName("RD (m³/a)")>
    Public Property Abfluss_m3() As Double Implements ISystemelement.Abfluss_m3

        Get
            Return Me._Abfluss_m3
        End Get
        Set(value As Double)
            Me._Abfluss_m3 = value
        End Set
    End Property
    Private _GWN_m3 As Double = 0
    <Browsable(True)>
    <DisplayName("GWN (m³/a)")>
    Public Property GWN_m3() As Double Implements ISystemelement.GWN_m3

        Get
            Return Me._GWN_m3
        End Get
        Set(value As Double)
            Me._GWN_m3 = value
        End Set
    End Property
    Private _Verdunstung_m3 As Double = 0
    <Browsable(True)>
    <DisplayName("ETa (m³/a)")>
    Public Property Verdunstung_m3() As Double Implements ISystemelement.Verdunstung_m3
        Get
            Return Me._Verdunstung_m3
        End Get
        Set(value As Double)
            Me._Verdunstung_m3 = value
        End Set
    End Property
    Private _Entnahme_m3 As Double = 0
    <DisplayName("Entnahme (m³/a)")>
    Public Property Entnahme_m3() As Double Implements ISystemelement.Entnahme_m3
        Get
            Return Me._Entnahme_m3
        End Get
        Set(value As Double)
            Me._Entnahme_m3 = value
        End Set
    End Property
    <DisplayName("Ziel")>
    Public Property EntwaessertInName As String
        Get
            ' Any negative target ID is shown as drainage away ("Ableitung").
            If Me.EntwaessertIn < 0 Then
                Return "Ableitung"
            End If

            If Me.SystemVariante.SystemelementeListe.Count = 0 Then
                Return "Ableitung"
            Else
                Dim bLi As BindingList(Of clsSystemelement) = Me.SystemVariante.SystemelementeListe
                ' Reading has a side effect: a target ID missing from the list is reset to -1. In
                ' drag mode the raw ID is returned instead, converted to text, and left unchanged.
                If Not bLi.Select(Of Integer)(Function(se) se.ID).Contains(Me.EntwaessertIn) Then

                    If clsSystemVariante.IsDragMode Then
                        Return Me._EntwaessertIn
                    End If

                    Me._EntwaessertIn = -1
                    Return "Ableitung"
                Else
                    ' Single throws if two elements share the target ID.
                    Return Me.SystemVariante.SystemelementeListe.Where(Function(se) se.ID = Me.EntwaessertIn).Select(Function(se) se.NameElement).Single
                End If

            End If
        End Get
        Set(value As String)
            If value = "Ableitung" Then
                Me.EntwaessertIn = -1
            Else
                ' Looks up the target by displayed name; Single throws when no element or more
                ' than one carries that name.
                Me.EntwaessertIn = Me.SystemVariante.SystemelementeListe.Where(Function(se) se.NameElement = value).Select(Function(se) se.ID).Single
            End If
        End Set
    End Property
    ''' <summary>
    ''' Any negative value means no target in the list. The EntwaessertInName setter writes -1.
    ''' </summary>
    Private _EntwaessertIn As Integer = -2          'ID des Elements oder ungültig

    <Browsable(False)>
    Public Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn
        Get
            Return Me._EntwaessertIn
        End Get
        Set(value As Integer)
            If Me._EntwaessertIn = value Then

            Else
                Me._EntwaessertIn = value
            End If
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property EntwaesserungsoptionenArray As String()
        Get
            ' "Ableitung" always comes first, followed by the option names in array order; options
            ' named A and B give {"Ableitung", "A", "B"}.
            Dim s As String = Me.Entwaesserungsoptionen

            If s = "" Then
                s = "Ableitung"
            Else
                s = "Ableitung|" & s
            End If

            Return s.Split("|"c)
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Entwaesserungsoptionen As String
        Get
            ' Nothing or an empty array gives an empty string. Otherwise each ID must occur
            ' exactly once in the variant's list, or Single throws.
            If IsNothing(Me.Entwaesserungsoptionen_ID) Then Return ""
            If Me.Entwaesserungsoptionen_ID.GetLength(0) = 0 Then Return ""
            Dim s As String = Me.SystemVariante.SystemelementeListe.Where(Function(el) el.ID = Me.Entwaesserungsoptionen_ID(0)).Select(Function(el) el.NameElement).Single
            For i As Integer = 1 To Me.Entwaesserungsoptionen_ID.GetUpperBound(0)
                s &= "|" & Me.SystemVariante.SystemelementeListe.Where(Function(el) el.ID = Me.Entwaesserungsoptionen_ID(i)).Select(Function(el) el.NameElement).Single

            Next
            Return s
        End Get
    End Property
    ''' <summary>
    ''' mögliche Zielelemente, in die SE entwässern könnte
    ''' </summary>
    Private _Entwaesserungsoptionen_ID() As Integer

    <Browsable(False)>
    Public Property Entwaesserungsoptionen_ID As Integer()
        Get
            Return Me._Entwaesserungsoptionen_ID
        End Get
        Set(value As Integer())
            Me._Entwaesserungsoptionen_ID = value
        End Set
    End Property

    <Browsable(False)>
    Public Property Gleichung As String Implements ISystemelement.Gleichung
        Get
            ' Kept only on the inner element, so it is not carried over when IniSE replaces that
            ' element.
            Return Me._ISystemel.Gleichung
        End Get
        Set(value As String)
            Me._ISystemel.Gleichung = value
        End Set
    End Property
    <Browsable(False)>
    Public Property GISObjectID As Integer = -1

    ''' <summary>
    ''' Shared by all instances; GetID and SetID are its only writers.
    ''' </summary>
    Private Shared CurID As Integer = 0
    <Browsable(False)>
    Public Property ID As Integer = 0 Implements ISystemelement.ID
    <Browsable(True)>
    Public Property kfWert_mmh As Double Implements ISystemelement.kfWert_mmh
        Get
            Return Me._ISystemel.kfWert_mmh
        End Get
        Set(value As Double)
            Me._ISystemel.kfWert_mmh = value
        End Set
    End Property

    Public Property Parameter As BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Get
            ' Fills in the defaults for the current type only when the inner list is Nothing. A
            ' pond's list is cleared by IniSE rather than set to Nothing, so it stays empty.
            If IsNothing(Me._ISystemel.Parameter) Then
                Me._ISystemel.Parameter = ParameterGetDefault(Me.ElementTypCaption)
            End If
            Return Me._ISystemel.Parameter
        End Get
        Set(value As BindingList(Of clsParameter))
            ' The given list becomes the inner element's list itself.
            Me._ISystemel.Parameter = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot
        Get
            Return Me._ISystemel.Verdunstung_mm_pot
        End Get
        Set(value As Double)

            Me._ISystemel.Verdunstung_mm_pot = value
        End Set
    End Property

    Public Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm
        Get
            ' Also used by CalculateAufteilungsfaktoren as the rain on the undeveloped remainder.
            Return Me._ISystemel.Niederschlag_mm
        End Get
        Set(value As Double)
            Me._ISystemel.Niederschlag_mm = value
        End Set
    End Property
    <Browsable(True)>
    Public Property Fehlermeldung As String Implements ISystemelement.Fehlermeldung
        Get
            ' Cleared on the inner element at the start of each CalculateAufteilungsfaktoren run.
            Return Me._ISystemel.Fehlermeldung
        End Get
        Set(value As String)
            Me._ISystemel.Fehlermeldung = value
        End Set
    End Property

    <Browsable(False)>
    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

    ''' <summary>
    ''' Read only by IniSE. The property below reads the inner element's variant, and its setter
    ''' leaves this field unchanged, so the two can differ.
    ''' </summary>
    Private _SystemVariante As clsSystemVariante

    <Browsable(False)>
    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante
        Get
            ' clsSystem.CurrentVariante is used only while no inner element exists, and the setter
            ' below does nothing in that state.
            If Not IsNothing(Me._ISystemel) Then
                Return Me._ISystemel.SystemVariante
            Else
                Return clsSystem.CurrentVariante

            End If
        End Get
        Set(value As clsSystemVariante)
            If Not IsNothing(Me._ISystemel) Then
                Me._ISystemel.SystemVariante = value
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
        Get
            Return Me._ISystemel.ID_unbebauterZustand
        End Get
        Set(value As Integer)
            ' Only a real change seeds the inner element again from the undeveloped state.
            If Not Me._ISystemel.ID_unbebauterZustand = value Then
                Me._ISystemel.ID_unbebauterZustand = value
                SystemVariante.UnbebauterZustand.GetETpPkfagv(Me._ISystemel)
            End If
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("unbebauter Zustand")>
    Public Property unbebauterZustand_Name() As String
        Get
            ' ID 0 shows the name of the variant's own UnbebauterZustand.
            If Me._ISystemel.ID_unbebauterZustand = 0 Then
                Return Me.SystemVariante.UnbebauterZustand.Name
            End If

            Dim res As String = clsUnbebauterZustand.NameForID(Me.ID_unbebauterZustand)
            ' When the name lookup returns empty, reading resets the ID to 0, and through the ID
            ' setter the inner element is seeded again.
            If res = "" Then
                Me.ID_unbebauterZustand = 0
                Return Me.SystemVariante.UnbebauterZustand.Name
            End If

            Return res
        End Get
        Set(value As String)
            Dim ID = clsUnbebauterZustand.IDForName(value)
            ' A name that IDForName maps to 0 selects the variant's own undeveloped state.
            If ID = 0 Then
                Me.ID_unbebauterZustand = 0
            Else
                Me.ID_unbebauterZustand = ID
            End If
        End Set
    End Property


End Class
