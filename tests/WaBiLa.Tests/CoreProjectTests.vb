Imports System.IO
Imports WaBiLa_cr

''' <summary>Project jobs of the core: new project, variants, save/load, text import, options.</summary>
Public Class CoreProjectTests

    <Fact>
    Public Sub NewProjectHasVariantBebautAndUndevelopedStateFromOptions()
        Dim p = NewProject()
        Dim s = clsWABILAOptions.settings

        Assert.NotNull(clsSystem.DefaultParameter)
        Assert.Equal({"bebaut"}, p.VariantenListe.Select(Function(v) v.NameVariante).ToArray)
        Assert.Same(p.VariantenListe(0), clsSystem.CurrentVariante)
        With p.UnbebauterZustand
            Assert.Equal(Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors, .BerechnungsMethodeBilanz)
            Assert.Equal(s.precipitation, .Niederschlag_mm)
            Assert.Equal(s.pot_evaporation, .Verdunstung_mm_pot)
            Assert.Equal(s.kf_value, .kfWert_mmh)
            Assert.Equal(0.1, .aAbfluss, 9)
            Assert.Equal(0.3, .aGWN, 9)
            Assert.Equal(0.6, .aVerdunstung, 9)
        End With
        ' An empty variant has nothing to compute; its developed state is the undeveloped one.
        Assert.Equal("Nichts zu berechnen!", p.BerechnungBebauterZustand())
        Assert.Equal(10000, p.VariantenListe(0).MissingArea)
        Assert.Equal(p.UnbebauterZustand.Abfluss_mm, p.VariantenListe(0).BebauterZustand.Abfluss_mm)
    End Sub

    <Fact>
    Public Sub VariantsAddCopyDeleteAndLookUp()
        Dim p = RoofPipeSwale(120)
        Dim id2 As Integer
        Assert.Equal("Variante 2", p.VarianteAdd("Variante 2", id2))
        Assert.Equal("Variante 2", p.Variante(id2).NameVariante)
        ' Names are unique, case-insensitively: the ID is appended.
        Dim id3 As Integer
        Dim dup = p.VarianteAdd("BEBAUT", id3)
        Assert.Equal("BEBAUT (" & id3 & ")", dup)

        Dim original = p.Variante("bebaut")
        Dim copyName = p.VarianteCopy(original.IDVariante, "Kopie")
        Dim copy = p.Variante(copyName)
        Assert.Same(copy, clsSystem.CurrentVariante)
        Assert.Equal(3, copy.SystemelementeListe.Count)
        ' Drainage targets point at the copy's own elements.
        Assert.Equal(Element(copy, "Rinne").ID, Element(copy, "Dach").EntwaessertIn)
        Assert.DoesNotContain(Element(copy, "Dach").EntwaessertIn, original.SystemelementeListe.Select(Function(se) se.ID))

        Assert.Equal("", p.VarianteDelete(dup))
        Assert.Equal("", p.VarianteDelete(id2))
        Assert.Equal({"bebaut", "Kopie"}, p.VariantenListe.Select(Function(v) v.NameVariante).ToArray)

        Assert.Equal("", p.BerechnungBebauterZustand())
        Assert.Equal(original.BebauterZustand.Abfluss_mm, copy.BebauterZustand.Abfluss_mm, 9)
        Assert.Equal(original.BebauterZustand.GWN_mm, copy.BebauterZustand.GWN_mm, 9)
    End Sub

    <Fact>
    Public Sub SaveAndLoadGivesTheSameProject()
        Dim p = RoofPipeSwale(120)
        p.Name = "Testprojekt"
        p.VarianteAdd("ohne Mulde")
        clsSystem.CurrentVariante = p.Variante("ohne Mulde")
        AddElement(clsSystem.CurrentVariante, Definitionen.FlRWB.Fläche, "Garten, Grünflächen", 500, "Garten")
        Assert.Equal("", p.BerechnungBebauterZustand())

        Dim file = Path.Combine(Path.GetTempPath(), "CoreSaveLoad.wxl")
        Try
            p.FileAndPath = New FileInfo(file)
            Assert.Equal("", p.Save(p.VariantenListe))
            Dim xdoc = XDocument.Load(file)
            Dim typen = xdoc.Descendants(XName.Get("Systemelement", "WaBiLa")).Select(Function(x) x.@Typ).ToArray
            Assert.Equal({"Fläche", "Maßnahme", "Maßnahme", "Fläche"}, typen)
            Assert.Equal("EineFläche_fixedFactors", xdoc.Descendants(XName.Get("unbebauterZustandListe", "WaBiLa")).Single.@Berechnungsverfahren)

            Dim q As New clsSystem(file)
            Assert.Equal("", q.BerechnungBebauterZustand())
            Assert.Equal("Testprojekt", q.Name)
            Assert.Equal(p.UnbebauterZustand.Groesse_m2, q.UnbebauterZustand.Groesse_m2)
            Assert.Equal(p.VariantenListe.Select(Function(v) v.NameVariante), q.VariantenListe.Select(Function(v) v.NameVariante))
            For Each v In p.VariantenListe
                Dim w = q.Variante(v.IDVariante)
                Assert.Equal(v.SystemelementeListe.Select(Function(se) se.NameElement & "|" & se.ElementTyp & "|" & se.Groesse_m2 & "|" & se.EntwaessertInName),
                             w.SystemelementeListe.Select(Function(se) se.NameElement & "|" & se.ElementTyp & "|" & se.Groesse_m2 & "|" & se.EntwaessertInName))
                Assert.Equal(v.BebauterZustand.Abfluss_mm, w.BebauterZustand.Abfluss_mm, 9)
                Assert.Equal(v.BebauterZustand.GWN_mm, w.BebauterZustand.GWN_mm, 9)
                Assert.Equal(v.BebauterZustand.Verdunstung_mm, w.BebauterZustand.Verdunstung_mm, 9)
            Next
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TextImportAddsAreasToTheCurrentVariant()
        Dim p = NewProject()
        Dim file = Path.Combine(Path.GetTempPath(), "CoreImport.txt")
        Try
            ' Name<TAB>Typ<TAB>Fläche, area in the user's (German) number format; other lines are skipped.
            IO.File.WriteAllText(file, "Dach Nord" & vbTab & "Gründach mit Extensivbegrünung" & vbTab & "1200,5" & vbLf &
                                       "eine Zeile ohne Felder" & vbLf &
                                       "Hof" & vbTab & "Asphalt, fugenloser Beton" & vbTab & "800" & vbLf, Text.Encoding.Default)
            Assert.Equal("", clsImportFromtxtFile.Import(file))
        Finally
            IO.File.Delete(file)
        End Try
        Dim liste = p.VariantenListe(0).SystemelementeListe
        Assert.Equal({"Dach Nord", "Hof"}, liste.Select(Function(se) se.NameElement).ToArray)
        Assert.Equal({"Gründach mit Extensivbegrünung", "Asphalt, fugenloser Beton"}, liste.Select(Function(se) se.ElementTyp).ToArray)
        Assert.Equal({1200.5, 800.0}, liste.Select(Function(se) se.Groesse_m2).ToArray)
        Assert.All(liste, Sub(se) Assert.Equal(Definitionen.FlRWB.Fläche, se.ObjektTyp))
        Assert.Equal("", p.BerechnungBebauterZustand())
    End Sub

    <Fact>
    Public Sub OptionsSaveAndLoad()
        clsWABILAOptions.settings = New clsWABILAOptions
        clsWABILAOptions.settings.LoadOptions()
        Dim opt = clsWABILAOptions.settings
        Dim before = IO.File.ReadAllBytes(opt.PathOptions)
        Try
            ' The file is written invariant ("12.5"); loading must read it back under de-DE.
            opt.kf_value = 12.5
            opt.precipitation = 900
            opt.pot_evaporation = 550
            opt.company = "Ingenieurbüro Test"
            opt.SaveOptions()

            Dim loaded As New clsWABILAOptions
            loaded.LoadOptions()
            Assert.Equal(12.5, loaded.kf_value)
            Assert.Equal(900, loaded.precipitation)
            Assert.Equal(550, loaded.pot_evaporation)
            Assert.Equal("Ingenieurbüro Test", loaded.company)
        Finally
            IO.File.WriteAllBytes(opt.PathOptions, before)
            clsWABILAOptions.settings = New clsWABILAOptions
            clsWABILAOptions.settings.LoadOptions()
        End Try
    End Sub
End Class
