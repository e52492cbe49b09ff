Imports WaBiLa_cr

''' <summary>
''' Sets up the core as the program does: options first (New + LoadOptions), then a new project;
''' elements are added and edited through the properties the element grid binds to.
''' </summary>
Public Module CoreSupport
    Public Function NewProject(Optional siteArea As Double = 10000) As clsSystem
        clsWABILAOptions.settings = New clsWABILAOptions
        clsWABILAOptions.settings.LoadOptions()
        Dim p As New clsSystem
        p.UnbebauterZustand.Groesse_m2 = siteArea
        Return p
    End Function

    Public Function AddElement(v As clsSystemVariante, kind As Definitionen.FlRWB, typ As String, area As Double,
                               Optional name As String = Nothing) As clsSystemelement
        clsSystem.CurrentVariante = v
        Dim se As clsSystemelement = v.SystemelementeListe.AddNew()
        se.ObjektTyp = kind
        se.ElementTypCaption = typ
        se.Groesse_m2 = area
        If name IsNot Nothing Then se.NameElement = name
        Return se
    End Function

    ''' <summary>Case 1 of the hand-checked numbers: flat roof 2,000 m² and garden 3,000 m² on 10,000 m².</summary>
    Public Function RoofAndGarden() As clsSystem
        Dim p = NewProject()
        Dim v = p.VariantenListe(0)
        AddElement(v, Definitionen.FlRWB.Fläche, "Flachdach (Dachpappe, Faserzement)", 2000, "Dach")
        AddElement(v, Definitionen.FlRWB.Fläche, "Garten, Grünflächen", 3000, "Garten")
        Return p
    End Function

    ''' <summary>Case 2: pitched roof 1,000 m² → pipe → swale of the given size (0 = sized by the core).</summary>
    Public Function RoofPipeSwale(swaleArea As Double) As clsSystem
        Dim p = NewProject()
        Dim v = p.VariantenListe(0)
        Dim roof = AddElement(v, Definitionen.FlRWB.Fläche, "Steildach, alle Deckungsmaterialien", 1000, "Dach")
        Dim pipe = AddElement(v, Definitionen.FlRWB.Maßnahme, "Rohr, Rinne, steiler Graben", 0, "Rinne")
        AddElement(v, Definitionen.FlRWB.Maßnahme, "Versickerungsmulde", swaleArea, "Mulde")
        roof.EntwaessertInName = "Rinne"
        pipe.EntwaessertInName = "Mulde"
        Return p
    End Function

    Public Function Element(v As clsSystemVariante, name As String) As clsSystemelement
        Return v.SystemelementeListe.Single(Function(se) se.NameElement = name)
    End Function
End Module
