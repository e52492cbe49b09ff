' Models one variant of a drainage system: a bound list of system elements (areas and measures),
' the links that say which measure each element drains into, and a water balance of the developed
' state compared with the undeveloped state held by the main system. A ListChanged handler reacts
' to list edits: it attaches new elements to this variant and clears links to deleted ones.
' Calculation first calls BestimmeEntwaesserungsoptionen to rebuild the allowed drainage targets.
' It then ranks elements into levels by their distance from an outlet and computes them from the
' farthest level inward, so each target has its full inflow. Finally it sums the elements into
' BebauterZustand and derives the deviation figures.
Imports System.ComponentModel

Public Class clsSystemVariante
    ''' <summary>
    ''' Both flags are shared by every instance: while either is True, the ListChanged handler of
    ''' every variant returns at once, so added elements are not attached and links to deleted
    ''' targets are not cleared.
    ''' </summary>
    Public Shared Property IsDragMode As Boolean = False
    Public Shared Property IgnoreListChanges As Boolean = False  'True, wenn ein Parameter aller Systemelemente geändert werden soll

    ''' <summary>
    ''' Declared WithEvents so the ListChanged handler below follows whichever list is assigned,
    ''' including one assigned through the SystemelementeListe setter.
    ''' </summary>
    Private WithEvents _SystemelementeListe As BindingList(Of clsSystemelement)

    ''' <summary>
    ''' Leaves the element list, MainSystem and BebauterZustand unset; they must be assigned before
    ''' the list handler or Calculation runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Starts with an empty element list and a developed state whose balance terms are all zero
    ''' until Calculation fills them.
    ''' </summary>
    Public Sub New(ByVal _system As clsSystem, ByVal _Name As String, ByVal _ID As Integer)
        MainSystem = _system
        NameVariante = _Name
        IDVariante = _ID
        _SystemelementeListe = New BindingList(Of clsSystemelement)
        _BebauterZustand = New Flaechen.clsUnbebauterZustand(Definitionen.BerechnungUnbebauterZustand.BebauterZustand_fixedFactors)
        With _BebauterZustand
            .Zufluss_mm = 0
            .Abfluss_mm = 0
            .Verdunstung_mm = 0
            .GWN_mm = 0
        End With
    End Sub

    Public Sub New(ByVal vari As clsSystemVariante)
        With vari
            MainSystem = .MainSystem
            NameVariante = .NameVariante
            IDVariante = .IDVariante
            ' Assigns the same BindingList object, so both variants hold and edit the same
            ' elements.
            _SystemelementeListe = .SystemelementeListe
            ' The copy gets its own developed state, so zeroing it below keeps the results of vari.
            _BebauterZustand = New Flaechen.clsUnbebauterZustand(Definitionen.BerechnungUnbebauterZustand.BebauterZustand_fixedFactors)
            With _BebauterZustand
                .Zufluss_mm = 0
                .Abfluss_mm = 0
                .Verdunstung_mm = 0
                .GWN_mm = 0
            End With
        End With
    End Sub

    Public Property MainSystem As clsSystem = Nothing
    Public Property NameVariante As String = ""
    Public Property IDVariante As Integer = 0

    Public ReadOnly Property Label As String
        Get
            ' Example: a name of 13 characters is cut to its first 10, and shorter names pass
            ' unchanged; NameVariante must not be Nothing here.
            If NameVariante.Length > 10 Then
                Return NameVariante.Remove(10)
            Else
                Return NameVariante
            End If
        End Get
    End Property

    Private Sub _SystemelementeListe_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles _SystemelementeListe.ListChanged
        If IgnoreListChanges Or IsDragMode Then Return  'Aufruf des nachfolgenden Codes verhindern
        ' An empty list also skips the unsaved flag below, so removing the last element does not
        ' mark the project as changed.
        If SystemelementeListe.Count = 0 Then Return  'Aufruf des nachfolgenden Codes verhindern
        If e.ListChangedType = ComponentModel.ListChangedType.ItemAdded Then
            ' NewIndex is the position of the added item, so the new element gets this variant as
            ' its owner before its name is checked.
            Dim MyEle As clsSystemelement = SystemelementeListe(e.NewIndex)
            MyEle.SystemVariante = Me
            MyEle.CheckElementname()
        End If
        If e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Then
            ' After a deletion, any element that still drains into an ID no longer in the list is
            ' set to -1, which the rest of the class treats as draining out of the system.
            Dim SEIDs() As Integer = (From ele As clsSystemelement In _SystemelementeListe Select ele.ID).ToArray
            For Each SE As clsSystemelement In _SystemelementeListe
                If SE.EntwaessertIn >= 0 Then
                    If Not SEIDs.Contains(SE.EntwaessertIn) Then SE.EntwaessertIn = -1
                End If
            Next
        End If
        ' Any other change the list reports also marks the project as unsaved; MainSystem must be
        ' set at this point.
        MainSystem.IsProjectSaved = False
    End Sub

    ''' <summary>
    ''' Rebuilds Entwaesserungsoptionen_ID for every element and keeps EntwaessertIn consistent with
    ''' it, and also resets each element's Zufluss_mm to zero. Only measures can receive water. An
    ''' area may drain into any measure. A measure may drain into any other measure that does not
    ''' already drain into it, either directly or through a chain, so a new link cannot close a
    ''' loop.
    ''' </summary>
    Public Sub BestimmeEntwaesserungsoptionen()
        'Liste mit allen Entwässerungsmöglichkeiten erstellen
        Dim Entwaesserungsmöglichkeiten As List(Of clsSystemelement) = (From se As clsSystemelement In Me.SystemelementeListe Where se.ObjektTyp = Definitionen.FlRWB.Maßnahme Select se).ToList
        ' Without any measure there is nowhere to drain, so every link is cut and every option
        ' list is emptied.
        If Entwaesserungsmöglichkeiten.Count = 0 Then
            For Each se As clsSystemelement In Me.SystemelementeListe
                se.EntwaessertIn = -1
                se.Entwaesserungsoptionen_ID = {}
            Next
        Else
            'Die Entwässerung der Systemelemente sicherheitshalber - halbwegs - speichern
            Dim EntwaesserIDs As New Dictionary(Of Integer, Integer)
            For Each se As clsSystemelement In Me.SystemelementeListe
                ' Keyed by ID; if elements share an ID, only the last value is kept.
                EntwaesserIDs(se.ID) = se.EntwaessertIn
            Next
            'nach den Entwässerungsoptionen suchen
            For i = 0 To SystemelementeListe.Count - 1
                Dim QSE As clsSystemelement = SystemelementeListe(i)
                QSE.Zufluss_mm = 0
                If QSE.ObjektTyp = Definitionen.FlRWB.Fläche Then 'Fläche
                    'Alle Maßnahmen außer dem Element selbst
                    QSE.Entwaesserungsoptionen_ID = (From rwb As clsSystemelement In Entwaesserungsmöglichkeiten Where Not rwb.ID = QSE.ID Select rwb.ID).ToArray
                Else  'Maßnahme
                    'Aufsummierung aller Systemelemente, welche potentiell in diese Maßnahme entwässern können
                    Dim PotEntiesser As List(Of clsSystemelement) = (From rwb As clsSystemelement In Entwaesserungsmöglichkeiten Where rwb.EntwaessertIn = QSE.ID Select rwb).ToList
                    Dim AlleZuflüsse As New List(Of clsSystemelement)
                    ' Walks the chain upstream one generation per pass. Example: M2 drains into M1
                    ' and M3 drains into M2; for M1 the passes collect M2, then M3, then find
                    ' nothing, so M1 may drain into neither of them.
                    While PotEntiesser.Count <> 0
                        AlleZuflüsse.AddRange(PotEntiesser)    'Jede mögliche Art des Hineinentwässerns berücksichtigen
                        Dim PotEntiesserIDs As List(Of Integer) = (From rwb As clsSystemelement In PotEntiesser Select rwb.ID).ToList
                        ' The next generation is every measure whose target belongs to the current
                        ' generation; only measures are followed, since areas cannot receive
                        ' water.
                        PotEntiesser = (From rwb As clsSystemelement In Entwaesserungsmöglichkeiten Where PotEntiesserIDs.Contains(rwb.EntwaessertIn) Select rwb).ToList
                    End While
                    'Suchen aller Systemelemente, in welche die Maßnahme entwässern kann
                    QSE.Entwaesserungsoptionen_ID = (From rwb As clsSystemelement In Entwaesserungsmöglichkeiten Where Not AlleZuflüsse.Contains(rwb) AndAlso Not rwb.ID = QSE.ID Select rwb.ID).ToArray
                End If
            Next
            Dim SEIDs As Integer() = (From se As clsSystemelement In Me.SystemelementeListe Select se.ID).ToArray
            For Each SE As clsSystemelement In Me.SystemelementeListe 'wieder zurück schreiben, ob das Element entwässert und die Entwässerung möglich ist
                ' A saved target is written back only when it still exists and is among the new
                ' options. A saved target whose ID is gone becomes -1. A saved target that exists
                ' but is no longer an option is not written back.
                Dim ID As Integer = EntwaesserIDs(SE.ID)
                If ID >= 0 AndAlso SEIDs.Contains(ID) AndAlso SE.Entwaesserungsoptionen_ID.Contains(ID) Then
                    SE.EntwaessertIn = ID
                ElseIf ID >= 0 AndAlso Not SEIDs.Contains(ID) Then
                    SE.EntwaessertIn = -1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Part of the undeveloped area, in m², that is not covered by system elements; Calculation
    ''' sets it to the whole area when there are no elements.
    ''' </summary>
    Public Property MissingArea As Double = 0
    ''' <summary>
    ''' Relative balance error of the developed state, (outflows - inflow) / inflow. Example: an
    ''' inflow of 700 mm against runoff 200, GWN 150 and ETa 340 gives (690 - 700) / 700 ≈ -0.014.
    ''' </summary>
    Public Property VolFehler As Double = 0
    ''' <summary>
    ''' Deviation from the undeveloped state (deviation chart), set by Calculation:
    ''' WBsumme_mm = |ΔRD| + |ΔGWN| + |ΔETa| in mm/a, windex = |Δa| + |Δg| + |Δv|, aAbflusssumme = Δa
    ''' (each developed minus undeveloped).
    ''' </summary>
    Public Property WBsumme_mm As Double = 0
    Public Property windex As Double = 0
    Public Property aAbflusssumme As Double = 0
    ''' <summary>
    ''' Holds the error text from the last step that set it; it is not cleared when Calculation
    ''' starts.
    ''' </summary>
    Private _FehlerInBerechnung As String = ""
    Public ReadOnly Property FehlerInBerechnung As String
        Get
            Return _FehlerInBerechnung
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string on success, otherwise a message or the exception text. Elements are
    ''' modified in place: the level, climate data, catchment area and inflow of every element are
    ''' overwritten.
    ''' </summary>
    Public Overridable Function Calculation() As String
        Try
            Dim NeuRechnen As Boolean = False
            ' With no elements, the developed state copies the undeveloped one and the whole area
            ' counts as missing; the level search below then finds nothing, and the method returns
            ' its nothing-to-calculate message.
            If SystemelementeListe.Count - 1 = -1 Then  'es gibt keine Elemente
                With BebauterZustand
                    .Zufluss_mm = Me.UnbebauterZustand.Zufluss_mm
                    .Abfluss_mm = Me.UnbebauterZustand.Abfluss_mm
                    .GWN_mm = Me.UnbebauterZustand.GWN_mm
                    .Verdunstung_mm = Me.UnbebauterZustand.Verdunstung_mm
                    .CalculateAufteilungsfaktoren()
                    MissingArea = Me.UnbebauterZustand.Groesse_m2
                End With
            End If
            BestimmeEntwaesserungsoptionen()
            'Bestimme die einzelnen Schleifen
            Dim Schleifen As Integer = 0 'um zu sehen, ob eine Berechnung überhaupt möglich ist
            ' Level 1 holds every outlet (EntwaessertIn below 0), and each further level holds the
            ' elements that drain into the level before it. Example: area F drains into measure
            ' M1, which drains out of the system; M1 gets level 1 and F gets level 2.
            Dim SEListe As List(Of clsSystemelement) = (From se As clsSystemelement In Me._SystemelementeListe
                                                        Where se.EntwaessertIn < 0 Select se Order By se.ID Ascending).ToList

            While SEListe.Count <> 0
                Schleifen += 1
                For Each se In SEListe
                    se.BerechnungsSchleife = Schleifen
                Next
                Dim SEIDs As Integer() = (From se As clsSystemelement In SEListe Select se.ID).ToArray
                SEListe = Nothing
                SEListe = (From se As clsSystemelement In Me._SystemelementeListe
                           Where SEIDs.Contains(se.EntwaessertIn) Select se).ToList
            End While
            If Schleifen = 0 Then 'Schleifen werden gezählt; wenn es keine Schleifen gibt, kann nichts berechnet werden
                Return "Nichts zu berechnen!"
            End If
            'Klimadaten in die Systemelemente eintragen
            Parallel.ForEach(Of clsSystemelement)(Me._SystemelementeListe,
                                                  Sub(se As clsSystemelement)
                                                      ' Inflow in m³ is cleared so the AddZufluss calls
                                                      ' below start from zero. The catchment area starts
                                                      ' as the element's own area, and an unset (NaN) area
                                                      ' counts as 0.
                                                      se.Zufluss_m3 = 0
                                                      Me.MainSystem.UnbebauterZustand.GetClimateData(se)
                                                      If Double.IsNaN(se.Groesse_m2) Then
                                                          se.EZGGroesse_m2 = 0
                                                      Else
                                                          se.EZGGroesse_m2 = se.Groesse_m2
                                                      End If
                                                  End Sub)
            Dim MaxSchleifen As Integer = (Me._SystemelementeListe.Select(Function(se) se.BerechnungsSchleife)).Max
            Dim MinSchleifen As Integer = (From se As clsSystemelement In Me._SystemelementeListe Select se.BerechnungsSchleife).Min
            ' Runs from the highest level down, so an element is computed only after everything
            ' upstream of it has added its share. Example: F (level 2, 1000 m², runoff 0.5 m³) is
            ' computed first and adds 0.5 m³ to M1's inflow and 1000 m² to M1's catchment area; M1
            ' is computed in the level 1 pass.
            For Schleife = MaxSchleifen To MinSchleifen Step -1
                SEListe = (From se As clsSystemelement In Me._SystemelementeListe Where se.BerechnungsSchleife = Schleife Select se).ToList
                Parallel.ForEach(Of clsSystemelement)(SEListe,
                                                       Sub(se As clsSystemelement)
                                                           se.CalculateAufteilungsfaktoren()
                                                           If se.EntwaessertIn >= 0 Then
                                                               ' Single throws when the target ID is missing or
                                                               ' occurs twice, and the resulting exception reaches
                                                               ' the Catch block below.
                                                               Dim seEntwaessert As clsSystemelement =
                                                                   (From el As clsSystemelement In Me._SystemelementeListe
                                                                       Where el.ID = se.EntwaessertIn).Single
                                                               ' The target is in a lower level and is only
                                                               ' computed in a later pass of the outer loop.
                                                               ' Several elements of this level may feed it at once.
                                                               SyncLock seEntwaessert
                                                                   seEntwaessert.AddZufluss(se.Abfluss_m3)
                                                                   seEntwaessert.EZGGroesse_m2 += se.EZGGroesse_m2
                                                               End SyncLock
                                                           End If
                                                       End Sub)
            Next
            ' In this mode the undeveloped areas are derived from the element areas and
            ' MissingArea is not updated; in the other branch the undeveloped area is fixed and
            ' any uncovered area is added back.
            If Me.MainSystem.IsWABILA_AM Then
                With Me.UnbebauterZustand
                    If .BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen Then
                        Dim ID_UnbebauterZustand As Integer = 0
                        For Each zustand In .ListeUnbebauterZustand
                            ID_UnbebauterZustand = zustand.ID
                            ' Each undeveloped zone gets the summed area of the elements assigned
                            ' to its ID.
                            zustand.Groesse_m2 = (From se As clsSystemelement In Me.SystemelementeListe Where se.ID_unbebauterZustand = ID_UnbebauterZustand Select se.Groesse_m2).Sum
                        Next
                    Else
                        .Groesse_m2 = (From se As clsSystemelement In Me.SystemelementeListe Select se.Groesse_m2).Sum
                    End If
                    ' An error from the undeveloped factors ends the calculation before the
                    ' developed totals are built.
                    Me._FehlerInBerechnung = .CalculateAufteilungsfaktoren()
                End With
                If Me._FehlerInBerechnung <> "" Then
                    Return Me._FehlerInBerechnung
                End If
                'Jetzt noch die Anteile am unbebauten Zustand errechnen
                With Me.BebauterZustand
                    .Groesse_m2 = Me.UnbebauterZustand.Groesse_m2
                    Dim Fläche As Double = (From ele As clsSystemelement In Me.SystemelementeListe _
                                                     Select ele.Groesse_m2).Sum
                    Dim Zufluss As Double = (From ele As clsSystemelement In Me.SystemelementeListe _
                                                     Select ele.Zufluss_m3).Sum
                    ' Inflow is taken from the undeveloped state, whose area now equals the sum of
                    ' the element areas.
                    .Zufluss_m3 = Me.UnbebauterZustand.Zufluss_m3
                    .GWN_m3 = (From se As clsSystemelement In Me._SystemelementeListe Select se.GWN_m3).Sum
                    .Verdunstung_m3 = (From se As clsSystemelement In Me._SystemelementeListe Select se.Verdunstung_m3).Sum
                    ' Only the runoff of outlets leaves the system; runoff from other elements is
                    ' already part of their targets' inflow and would otherwise be counted twice.
                    .Abfluss_m3 = (From se As clsSystemelement In Me._SystemelementeListe _
                                    Where se.EntwaessertIn < 0 Select se.Abfluss_m3).Sum
                    Me._FehlerInBerechnung = .CalculateAufteilungsfaktoren()
                    Me.VolFehler = (.Abfluss_mm + .GWN_mm + .Verdunstung_mm - .Zufluss_mm) / .Zufluss_mm
                End With
            Else
                Dim MultiplesUZZustand As Boolean = False
                ' ListeFlächen means the undeveloped state is split into several zones, each
                ' checked against the elements assigned to it.
                If Me.UnbebauterZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen Then _
                    MultiplesUZZustand = True
                With Me._BebauterZustand
                    Me.UnbebauterZustand.CalculateAufteilungsfaktoren()
                    ' Groesse_m2 starts as the undeveloped area. The inflow below is precipitation
                    ' in mm times area in m², divided by 1000 to give m³. Example: 800 mm on 500
                    ' m² gives 400 m³.
                    .Groesse_m2 = Me.UnbebauterZustand.Groesse_m2
                    'Was ist die Ausgangsgröße des Zustandes
                    .Zufluss_m3 = (From se As clsSystemelement In Me._SystemelementeListe Select se.Niederschlag_mm * se.Groesse_m2).Sum / 1000
                    Dim GWN As Double = 0
                    Dim Verdunstung As Double = 0
                    Dim Abfluss As Double = 0
                    Dim Zufluss As Double = 0
                    Me.MissingArea = 0
                    If MultiplesUZZustand Then  'mehrere unbebaute  Zustände werden durch Einzelfläche beschrieben
                        For Each UZ In Me.UnbebauterZustand.ListeUnbebauterZustand
                            Dim ZustandsGroesse As Double = (From se As clsSystemelement In Me._SystemelementeListe _
                                                      Where se.ID_unbebauterZustand = UZ.ID Select se.Groesse_m2).Sum
                            ' Uncovered zone area keeps the zone's own undeveloped mm values.
                            ' Example: a zone of 2000 m² with 1500 m² assigned leaves 500 m²,
                            ' which at 200 mm GWN adds 100 m³.
                            Dim RemainingGroesse As Double = UZ.Groesse_m2 - ZustandsGroesse
                            If RemainingGroesse > 0 Then 'es wurde noch nicht alles mit Systemelementen hinterlegt
                                Me.MissingArea += RemainingGroesse
                                Zufluss += RemainingGroesse * UZ.Niederschlag_mm / 1000
                                GWN += RemainingGroesse * UZ.GWN_mm / 1000
                                Verdunstung += RemainingGroesse * UZ.Verdunstung_mm / 1000
                                Abfluss += RemainingGroesse * UZ.Abfluss_mm / 1000
                                'Also der Rest, der noch nicht belegt worden ist ist natürlich auch Teil der Anteile am unbelegten Zustand.
                            ElseIf RemainingGroesse < 0 Then
                                ' This message is returned without being stored in
                                ' _FehlerInBerechnung.
                                Return "Die Gesamtfläche " & UZ.Name & " ist kleiner als die ihr zugeordneten bebauten Flächen! Die Flächengröße muss korrigiert werden!"
                            End If
                        Next
                    Else
                        .Groesse_m2 = (From se As clsSystemelement In Me._SystemelementeListe Select se.Groesse_m2).Sum
                        ' Example: 10000 m² in total with 8000 m² of elements leaves 2000 m²
                        ' missing; that area is added back to Groesse_m2 and contributes its
                        ' undeveloped share to every term.
                        Me.MissingArea = (Me.UnbebauterZustand.Groesse_m2 - .Groesse_m2)
                        If Me.MissingArea > 0 Then 'Es wurde noch nicht die gesamte Fläche hinterlegt
                            Zufluss = Me.MissingArea * Me.UnbebauterZustand.Niederschlag_mm / 1000
                            .Groesse_m2 += Me.MissingArea
                            GWN = Me.MissingArea * Me.UnbebauterZustand.GWN_mm / 1000
                            Verdunstung = Me.MissingArea * Me.UnbebauterZustand.Verdunstung_mm / 1000
                            Abfluss = Me.MissingArea * Me.UnbebauterZustand.Abfluss_mm / 1000
                            'Also der Rest, der noch nicht belegt worden ist ist natürlich auch Teil der Anteile am unbelegten Zustand.
                        ElseIf Me.MissingArea < 0 Then
                            Me._FehlerInBerechnung = "Die Gebietsfläche ist kleiner als die gesamten bebauten Flächen! Die Flächengröße muss korrigiert werden!"
                            Return Me._FehlerInBerechnung
                        End If
                    End If
                    .Zufluss_m3 += Zufluss
                    .GWN_m3 = (From se As clsSystemelement In Me._SystemelementeListe Select se.GWN_m3).Sum + GWN
                    .Verdunstung_m3 = (From se As clsSystemelement In Me._SystemelementeListe Select se.Verdunstung_m3).Sum + Verdunstung
                    .Abfluss_m3 = (From se As clsSystemelement In Me._SystemelementeListe _
                                    Where se.EntwaessertIn < 0 Select se.Abfluss_m3).Sum + Abfluss
                    ' Withdrawal leaves the system wherever it is taken, like GWN and ETa.
                    .Entnahme_m3 = (From se As clsSystemelement In Me._SystemelementeListe _
                                    Select se.Entnahme_m3).Sum
                    Me._FehlerInBerechnung = .CalculateAufteilungsfaktoren()
                    ' Withdrawal counts as an outflow here, unlike in the other branch.
                    Me.VolFehler = (.Abfluss_mm + .GWN_mm + .Verdunstung_mm + .Entnahme_mm - .Zufluss_mm) / .Zufluss_mm
                End With
                If NeuRechnen Then
                    NeuRechnen = False
                    Calculation()
                End If
            End If
            Return Me._FehlerInBerechnung
        Catch ex As Exception
            ' An exception is returned as text but does not set _FehlerInBerechnung, so the NaN
            ' reset below looks only at that field.
            Return ex.ToString
        Finally
            ' Runs on every exit, including early returns. When an error is stored, all developed
            ' shares and amounts become NaN, so no partial result remains.
            If Me.FehlerInBerechnung <> "" Then
                With Me.BebauterZustand
                    .aAbfluss = Double.NaN
                    .aGWN = Double.NaN
                    .aVerdunstung = Double.NaN
                    .aEntnahme = Double.NaN
                    .Abfluss_mm = Double.NaN
                    .GWN_mm = Double.NaN
                    .Verdunstung_mm = Double.NaN
                    .Entnahme_mm = Double.NaN
                    .Abfluss_m3 = Double.NaN
                    .GWN_m3 = Double.NaN
                    .Verdunstung_m3 = Double.NaN
                    .Entnahme_m3 = Double.NaN
                End With
            End If
            ' Example: a 0.255 developed against 0.1 undeveloped gives aAbflusssumme +0.155.
            With Me.BebauterZustand
                aAbflusssumme = .aAbfluss - UnbebauterZustand.aAbfluss
                ' Computed on every exit; after an error the NaN values make all three deviations
                ' NaN.
                windex = Math.Abs(aAbflusssumme) + Math.Abs(.aGWN - UnbebauterZustand.aGWN) + Math.Abs(.aVerdunstung - UnbebauterZustand.aVerdunstung)
                WBsumme_mm = Math.Abs(.Abfluss_mm - UnbebauterZustand.Abfluss_mm) + Math.Abs(.GWN_mm - UnbebauterZustand.GWN_mm) + Math.Abs(.Verdunstung_mm - UnbebauterZustand.Verdunstung_mm)
            End With
        End Try
    End Function

    Public Property SystemelementeListe As BindingList(Of clsSystemelement)
        Get
            Return Me._SystemelementeListe
        End Get
        Set(value As BindingList(Of clsSystemelement))
            ' Assigning a new list moves the WithEvents handler to it; this setter does not attach
            ' the new list's elements to this variant.
            Me._SystemelementeListe = value
        End Set
    End Property
    Public ReadOnly Property UnbebauterZustand As Flaechen.clsUnbebauterZustand
        Get
            ' Read through MainSystem on every access, so MainSystem must be set.
            Return MainSystem.UnbebauterZustand
        End Get
    End Property
    ''' <summary>
    ''' Holds the developed-state results in the same type as the undeveloped state; the
    ''' constructors with arguments create it, and the parameterless one leaves it Nothing.
    ''' </summary>
    Public Property BebauterZustand As Flaechen.clsUnbebauterZustand


    ''' <summary>
    ''' In every element whose ElementTyp equals Elementtyp exactly, sets NeuerWert on the first
    ''' parameter whose name matches ParameterName when case is ignored. Returns an empty string, or
    ''' the exception text on failure.
    ''' </summary>
    Public Function ModifyParmaeter(ByVal Elementtyp As String, ByVal ParameterName As String, ByVal NeuerWert As Double) As Object
        Try
            Dim modEles As List(Of clsSystemelement) = (From ell As clsSystemelement In Me._SystemelementeListe Where ell.ElementTyp = Elementtyp).ToList
            For Each se In modEles
                For Each par As clsParameter In se.Parameter
                    If par.Name.ToLower = ParameterName.ToLower Then par.Wert = NeuerWert : Exit For
                Next
            Next
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function
End Class
