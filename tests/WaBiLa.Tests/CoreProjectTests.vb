Imports System.IO
Imports WaBiLa_cr

''' <summary>Rules of the core's project jobs that the window tests do not reach.</summary>
Public Class CoreProjectTests

    ''' <summary>
    ''' Builds a project as the program does and checks what a new one holds before any element
    ''' exists.
    ''' </summary>
    <Fact>
    Public Sub NewProjectHasVariantBebautAndUndevelopedStateFromOptions()
        Dim p = NewProject()
        Dim s = clsWABILAOptions.settings

        Assert.NotNull(clsSystem.DefaultParameter)
        Assert.Equal({"bebaut"}, p.VariantenListe.Select(Function(v) v.NameVariante).ToArray)
        ' Same, not Equal: the shared current variant is the object in the list itself, so edits
        ' made through it reach the project.
        Assert.Same(p.VariantenListe(0), clsSystem.CurrentVariante)
        With p.UnbebauterZustand
            Assert.Equal(Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors, .BerechnungsMethodeBilanz)
            Assert.Equal(s.precipitation, .Niederschlag_mm)
            Assert.Equal(s.pot_evaporation, .Verdunstung_mm_pot)
            Assert.Equal(s.kf_value, .kfWert_mmh)
            ' The default shares 0.1, 0.3 and 0.6 add up to 1.
            Assert.Equal(0.1, .aAbfluss, 9)
            Assert.Equal(0.3, .aGWN, 9)
            Assert.Equal(0.6, .aVerdunstung, 9)
        End With
        ' An empty variant has nothing to compute; its developed state is the undeveloped one.
        Assert.Equal("Nichts zu berechnen!", p.BerechnungBebauterZustand())
        ' With no elements, the whole 10,000 m² site from NewProject's default is still
        ' unassigned.
        Assert.Equal(10000, p.VariantenListe(0).MissingArea)
        Assert.Equal(p.UnbebauterZustand.Abfluss_mm, p.VariantenListe(0).BebauterZustand.Abfluss_mm)
    End Sub

    <Fact>
    Public Sub VariantCopyPointsDrainageAtItsOwnElements()
        ' A swale of 120 m² is big enough for its kf. With 100 m² the core reports an error.
        Dim p = RoofPipeSwale(120)
        Dim original = p.Variante("bebaut")
        ' The share is set before copying, so the copy must carry 0.5 rather than the default.
        Element(original, "Dach").AnteilFlaeche = 0.5
        Dim copy = p.Variante(p.VarianteCopy(original.IDVariante, "Kopie"))
        Assert.Equal(0.5, Element(copy, "Dach").AnteilFlaeche)
        ' The copy's roof must drain into the copy's own pipe. Its target ID must also not be any
        ' element ID of the original, so the copy never points back into the original.
        Assert.Equal(Element(copy, "Rinne").ID, Element(copy, "Dach").EntwaessertIn)
        Assert.DoesNotContain(Element(copy, "Dach").EntwaessertIn, original.SystemelementeListe.Select(Function(se) se.ID))
    End Sub

    <Fact>
    Public Sub SaveWritesTheCoreNamesAndLoadKeepsTheDrainageTargets()
        Dim p = RoofPipeSwale(120)
        Dim file = Path.Combine(Path.GetTempPath(), "CoreSaveLoad.wxl")
        Try
            p.FileAndPath = New FileInfo(file)
            Assert.Equal("", p.Save(p.VariantenListe))
            Dim xdoc = XDocument.Load(file)
            ' Elements are written in list order: the roof as Fläche, and the pipe and swale as
            ' Maßnahme. They are read in the WaBiLa namespace.
            Assert.Equal({"Fläche", "Maßnahme", "Maßnahme"}, xdoc.Descendants(XName.Get("Systemelement", "WaBiLa")).Select(Function(x) x.@Typ))
            Assert.Equal("EineFläche_fixedFactors", xdoc.Descendants(XName.Get("unbebauterZustandListe", "WaBiLa")).Single.@Berechnungsverfahren)
            Dim q As New clsSystem(file)
            ' After reloading through the file constructor, the targets still resolve. The swale,
            ' which has no target, shows Ableitung.
            Assert.Equal({"Rinne", "Mulde", "Ableitung"}, q.VariantenListe(0).SystemelementeListe.Select(Function(se) se.EntwaessertInName))
        Finally
            ' Finally removes the temporary file even when an assert fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsFileIsReadBackUnderTheGermanCulture()
        clsWABILAOptions.settings = New clsWABILAOptions
        clsWABILAOptions.settings.LoadOptions()
        Dim opt = clsWABILAOptions.settings
        ' The user's options file is overwritten below. Its bytes are kept so that Finally can
        ' restore it exactly.
        Dim before = IO.File.ReadAllBytes(opt.PathOptions)
        Try
            ' The file is written invariant ("12.5"); loading must read it back under de-DE.
            opt.kf_value = 12.5
            opt.SaveOptions()
            Dim loaded As New clsWABILAOptions
            loaded.LoadOptions()
            Assert.Equal(12.5, loaded.kf_value)
            ' A logo file that is no image is left out; the other options still load.
            Dim logo = Path.Combine(Path.GetTempPath(), "NoImage.png")
            IO.File.WriteAllText(logo, "no image")
            opt.company_logo_file = logo
            opt.SaveOptions()
            loaded.LoadOptions()
            ' A logo that cannot be read as an image leaves company_logo Nothing. The kf value
            ' from the same file still loads.
            Assert.Null(loaded.company_logo)
            Assert.Equal(12.5, loaded.kf_value)
        Finally
            IO.File.WriteAllBytes(opt.PathOptions, before)
            IO.File.Delete(Path.Combine(Path.GetDirectoryName(opt.PathOptions), "NoImage.png"))
            ' The options are rebuilt from the restored file, so later tests see the original
            ' settings.
            clsWABILAOptions.settings = New clsWABILAOptions
            clsWABILAOptions.settings.LoadOptions()
        End Try
    End Sub
End Class
