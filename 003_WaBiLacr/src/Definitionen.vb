''' <summary>
''' Holds the module-wide defaults for two input values together with their bounds. It holds the
''' fixed type-name catalogues for surfaces and for line, area and point installations, and helpers
''' that classify a type name and build combo-box strings from those catalogues. Estimate_FlRWB_ext
''' and both GetTypenComboString overloads read the same public arrays through Flaechentypen and
''' Anlagen. Changing an array's contents or order therefore changes both classification and the
''' order of the combo entries. A name is matched by exact string comparison, so spelling, case and
''' special characters must agree with the catalogue entries.
''' </summary>
Public Module Definitionen
    ''' <summary>
    ''' DefaultETp_value and DefaultP are writable fields, while the Min/Max bounds below are
    ''' constants; nothing in this module clamps the fields to those bounds.
    ''' </summary>
    Public DefaultETp_value As Double = 500
    Public DefaultP As Double = 800
    Public Const DefaultETp_Min As Double = 450
    Public Const DefaultETp_Max As Double = 700
    Public Const DefaultP_Min As Double = 500
    Public Const DefaultP_Max As Double = 1700

    Public Enum FlRWB
        Fläche = 0
        Maßnahme = 1
    End Enum

    Public Enum FlRWB_ext
        Fläche = 0
        RWB_Fläche = 1
        RWB_Linie = 2
        RWB_Punkt = 3
    End Enum

    Public Enum BerechnungUnbebauterZustand
        EineFläche_fixedFactors = 0
        BebauterZustand_fixedFactors = 1
        EineFläche_GWNeu = 2
        ListeFlächen = 3
    End Enum

    ''' <summary>
    ''' Kombinationsskript definiert Basis-Typen der Flächen und RW-Anlagen, nur die Endnutzer-Typen (realisierbare Emissionsflächen, Systemelemente) werden direkt in Eingabefenstern angezeigt
    ''' </summary>
    ''' <param name="Name">Der Name des Typen</param>
    Public Function Estimate_FlRWB_ext(Name As String) As FlRWB_ext
        ' Checks run in this order and the first hit wins: "Teich" is listed both as a surface and
        ' as an area installation, so it returns Fläche, never RWB_Fläche. Any unknown name also
        ' falls back to Fläche.
        If Flaechentypen.Contains(Name) Then Return FlRWB_ext.Fläche
        If AnlagenFlächen.Contains(Name) Then Return FlRWB_ext.RWB_Fläche
        If AnlagenLinie.Contains(Name) Then Return FlRWB_ext.RWB_Linie
        If AnlagenPunkt.Contains(Name) Then Return FlRWB_ext.RWB_Punkt
        Return FlRWB_ext.Fläche
    End Function

    Public Function GetTypenComboString(Sttyp As String) As String
        Dim Stenum As FlRWB
        ' The default overload is case-sensitive and also accepts numeric text, so "1" becomes
        ' Maßnahme and yields the installations list; text that does not parse gives an empty
        ' string.
        If [Enum].TryParse(Sttyp, Stenum) Then
            Return GetTypenComboString(Stenum)
        Else
            Return ""
        End If

    End Function

    Public Function GetTypenComboString(OBtyp As FlRWB) As String
        Dim ausgabe = ""
        ' This placeholder array is always replaced by one of the two branches below.
        Dim listentypen = New String(0) {}

        If OBtyp = FlRWB.Fläche Then
            listentypen = Flaechentypen()
        Else
            listentypen = Anlagen()
        End If
        ' Each name gets a leading separator, e.g. {"A","B"} builds "|A|B", and Substring(1) then
        ' returns "A|B". This relies on the list being non-empty, as both lists are here.
        For Each Typname As String In listentypen
            ausgabe &= "|" & Typname
        Next
        Return ausgabe.Substring(1)

    End Function

#Region "Artdefinitionen"
    Public Flaechenbefestigttypen As String() = New String() {
    "Steildach, alle Deckungsmaterialien",
    "Flachdach (Metall, Glas)",
    "Flachdach (Dachpappe, Faserzement)",
    "Flachdach (Kies)",
    "Gründach mit Extensivbegrünung",
    "Gründach mit Intensivbegrünung",
    "Einstaudach",
    "Asphalt, fugenloser Beton",
    "Pflaster mit dichten Fugen",
    "teildurchlässige Flächenbeläge (Fugenanteil 2% bis 5%)",
    "teildurchlässige Flächenbeläge (Fugenanteil 6% bis 10%)",
    "teildurchlässige Beläge (Porensteine, Sickersteine)",
    "Kiesbelag, Schotterrasen",
    "Rasengittersteine (Fugenanteil 20% – 30%)",
    "wassergebundene Decke",
    "offenes Becken oder Sickeranlage",
    "geschlossenes Becken, befestigt",
    "geschlossenes Becken, begrünt",
    "offene Wasserfläche (> 1% v. Ages)",
    "Garten, Grünflächen",
    "Teich"}

    Public GruenflaechenTypen As String() = New String() {
    "Vegetation: Stadtgrün in lockerer Bebauung",
    "Vegetation: Stadtgrün in dichter Bebauung",
    "Vegetation: städtische Grünflächen, Parks",
    "Vegetation: Sport- und Freizeitanlagen",
    "Vegetation: Industrie- und Gewerbefläche",
    "Vegetation: Flächen mit spärlicher Vegetation",
    "Vegetation: Kleingärten",
    "Vegetation: Hausgärten",
    "Vegetation: Vertikale Bauwerksbegrünung",
    "Vegetation: Abstandsgrün",
    "Vegetation: Straßenbegleitgrün",
    "Vegetation: Bäume in Verkehrsflächen"}

    ''' <summary>
    ''' The second entry contains ChrW(160), a non-breaking space, so a name compared against it
    ''' must carry that same character to match.
    ''' </summary>
    Public AnlagenLinie As String() = New String() {
        "Rohr, Rinne, steiler Graben",
        "flache Gräben mit Bewuchs (Fläche des Grabens A_Graben > 2" & ChrW(160) & "% von angeschlossenem Au)"}

    Public AnlagenFlächen As String() = New String() {
        "Versickerungsfläche",
        "Versickerungsmulde",
        "Mulden-Rigolen-Element",
        "Mulden-Rigolen-System",
        "Teich",
        "Regenbecken ohne Dauerstau",
        "offenes Regenbecken mit Dauerstau",
        "Retentionsbodenfilter"}

    Public AnlagenPunkt As String() = New String() {
        "Versickerungsschacht, -rohr, -rigole",
        "Regenwassernutzung"}

    ''' <summary>
    ''' Returns a new array each call, paved types first and then green types; this order is the
    ''' order of the combo string.
    ''' </summary>
    Public Function Flaechentypen() As String()
        Dim fl = New List(Of String)
        fl.AddRange(Flaechenbefestigttypen.ToList)
        fl.AddRange(GruenflaechenTypen.ToList)
        Return fl.ToArray()
    End Function

    ''' <summary>
    ''' Concatenates area, line and point installations in that order into a new array.
    ''' </summary>
    Public Function Anlagen() As String()
        Dim fl = New List(Of String)
        fl.AddRange(AnlagenFlächen.ToList)
        fl.AddRange(AnlagenLinie.ToList)
        fl.AddRange(AnlagenPunkt.ToList)
        Return fl.ToArray()
    End Function
#End Region
End Module
