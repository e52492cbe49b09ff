Imports WaBiLa_cr
Imports WaBiLa_dt

Public Class ProjectFileJobTests
    ''' <summary>
    ''' Yes to the save question leads, with no file set, through the save-as dialog. So the answers
    ''' are Yes and then the file to choose. Each seen entry begins with its form's caption.
    ''' </summary>
    <Fact>
    Public Sub NewAsksToSaveAndYesSavesANeverSavedProjectThroughSaveAs()
        Dim f = StartMainForm()
        ImportElements(f, ThreeElements)
        Dim file = TempPath("neu.wxl")
        Using a As New DialogAnswerer(DialogResult.Yes, ChooseFile(file))
            CallPrivate(f, "NeuToolStripMenuItem_Click")
            Assert.StartsWith("Speichern?", a.Seen(0))
        End Using
        Assert.True(IO.File.Exists(file))
        ' The saved file holds one Systemelement, in the WaBiLa namespace, for each of the three
        ' imported lines.
        Assert.Equal(3, XDocument.Load(file).Descendants(XName.Get("Systemelement", "WaBiLa")).Count())
        ' a fresh computed project: one variant, no elements, the reference and its result row
        Assert.Single(WABILA_Main_RibbonForm1.project.VariantenListe)
        ' Two rows: the header and the empty new-element row.
        Assert.Equal(2, f.fg_eingabe.Rows.Count)
        Assert.Equal({"Referenz (unbebaut)", "bebaut"}, ResultNames(f))
        Assert.Equal("1000,0 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal("Wasserbilanz-Expert - <keine Datei>", f.Text)
    End Sub

    <Fact>
    Public Sub OpenShowsTheChosenFile()
        Dim f = StartMainForm()
        ImportElements(f, ThreeElements)
        ' VarianteAdd asks for the name through an InputBox, answered here with Süd.
        Using New DialogAnswerer(TypeText("Süd"))
            CallPrivate(f, "VarianteAdd")
        End Using
        WABILA_Main_RibbonForm1.project.UnbebauterZustand.Niederschlag_mm = 650
        Dim file = TempPath("offen.wxl")
        WABILA_Main_RibbonForm1.project.FileAndPath = New IO.FileInfo(file)
        ' Saving straight through the project, with FileAndPath set, writes the file without any
        ' dialog. The changed precipitation goes into the file so it can be checked after opening.
        WABILA_Main_RibbonForm1.project.Save(WABILA_Main_RibbonForm1.project.VariantenListe)
        Using New DialogAnswerer(DialogResult.No)
            CallPrivate(f, "NeuToolStripMenuItem_Click")
        End Using

        Using New DialogAnswerer(ChooseFile(file))
            CallPrivate(f, "ÖffnenToolStripMenuItem_Click", f, EventArgs.Empty)
        End Using
        ' The caption shows the file name without its extension.
        Assert.Equal("Wasserbilanz-Expert - <offen>", f.Text)
        Assert.Equal({"bebaut", "Süd"}, VariantItems(f))
        Assert.Equal("bebaut", f.RibbonComboBox_Variante.Text)
        ' grid: header, the three elements, new row; labels, base data, results and charts follow
        Assert.Equal(5, f.fg_eingabe.Rows.Count)
        Assert.Equal("Garten", f.fg_eingabe(3, f.fg_eingabe.Cols("NameElement").Index))
        ' Worked: the three elements cover 300 + 150.5 + 400 = 850.5 m², and 1000 − 850.5 = 149.5,
        ' where a new project shows 1000,0.
        Assert.Equal("149,5 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal(650.0, f.RibbonNumericBox_Niederschlag.Value)
        Assert.Equal({"Referenz (unbebaut)", "bebaut", "Süd"}, ResultNames(f))
        Assert.Equal(3, f.C1Chart_Bars.ChartGroups.Group0.ChartData.SeriesList.Count)
        Assert.Equal(2, f.C1Chart_Abweichung.ChartGroups.Group0.ChartData.SeriesList(0).PointData.Length)
    End Sub

    <Fact>
    Public Sub SaveOfANeverSavedProjectGoesThroughSaveAsAndReopensTheSame()
        Dim f = StartMainForm()
        Dim p = WABILA_Main_RibbonForm1.project
        p.UnbebauterZustand.Groesse_m2 = 2000
        p.UnbebauterZustand.Niederschlag_mm = 700
        ImportElements(f, ThreeElements)
        Using New DialogAnswerer(TypeText("Nord"))
            CallPrivate(f, "VarianteAdd")
        End Using
        ' VarianteAdd left Nord current, so this import lands in Nord, as its first element's
        ' parameter shows below.
        ImportElements(f, "Dach Nord" & vbTab & "Flachdach (Kies)" & vbTab & "500")
        p.Variante("Nord").SystemelementeListe(0).Parameter(0).Wert = 0.8
        ' The parameter is set on the model directly, so Calculate is called to bring the results
        ' up to date before they are captured.
        CallPrivate(f, "Calculate")
        Dim before = ResultRows(f)

        Dim file = TempPath("bau.wxl")
        Using New DialogAnswerer(ChooseFile(file))
            ' With no file yet, Speichern goes through the save-as dialog; the caption then shows
            ' the chosen name.
            CallPrivate(f, "SpeichernToolStripMenuItem_Click")
        End Using
        Assert.Equal("Wasserbilanz-Expert - <bau>", f.Text)

        ' Opening by path skips the file dialog. The loaded project is a new object, and its
        ' recalculated result rows must match, as text, the ones captured before saving.
        CallPrivate(f, "open_project", file)
        Dim q = WABILA_Main_RibbonForm1.project
        Assert.NotSame(p, q)
        Assert.Equal({"bebaut", "Nord"}, q.VariantenListe.Select(Function(v) v.NameVariante))
        Assert.Equal({"Dach", "Hof", "Garten"}, q.Variante("bebaut").SystemelementeListe.Select(Function(e) e.NameElement))
        Assert.Equal(150.5, q.Variante("bebaut").SystemelementeListe(1).Groesse_m2)
        Assert.Equal(0.8, q.Variante("Nord").SystemelementeListe(0).Parameter(0).Wert)
        Assert.Equal(2000.0, q.UnbebauterZustand.Groesse_m2)
        Assert.Equal(700.0, q.UnbebauterZustand.Niederschlag_mm)
        Assert.Equal(before, ResultRows(f))
    End Sub

    <Fact>
    Public Sub RecentProjectsListSavedFilesNewestFirstUpToTheOptionsNumberAndOpenThem()
        Dim f = StartMainForm()
        clsWABILAOptions.settings.last_projects.Clear()
        clsWABILAOptions.settings.last_projects_number = 2
        CallPrivate(f, "Setlastprojects")
        Assert.Equal({"(keine Dateien)"}, f.RibbonMenu_openlast.Items.Select(Function(i) i.Text))

        ' Each save-as puts its file first in the recent list, which keeps two entries. After a, b
        ' and c only c and b remain, numbered from 1.
        For Each name In {"a", "b", "c"}
            Using New DialogAnswerer(ChooseFile(TempPath(name & ".wxl")))
                CallPrivate(f, "SpeichernUnterToolStripMenuItem_Click")
            End Using
        Next
        Assert.Equal({"1  c.wxl", "2  b.wxl"}, f.RibbonMenu_openlast.Items.Select(Function(i) i.Text))

        ' choosing an entry opens that file
        Using New DialogAnswerer(DialogResult.No)
            ' The menu item's protected OnClick is called through reflection. Item 1 is b.wxl, and
            ' No declines a save question for the project open before.
            CallPrivate(f.RibbonMenu_openlast.Items(1), "OnClick", EventArgs.Empty)
        End Using
        Assert.Equal("Wasserbilanz-Expert - <b>", f.Text)
        Assert.Equal(TempPath("b.wxl"), WABILA_Main_RibbonForm1.project.FileAndPath.FullName)
    End Sub

    <Fact>
    Public Sub CloseAsksOnceCancelKeepsTheWindowAndOptionsAndLayoutAreSaved()
        Dim f = StartMainForm()
        ' shown as on screen (its Load, the licence check, is left out as in StartMainForm)
        RemoveHandler f.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "WABILA_Main_RibbonForm1_Load"), EventHandler)
        f.Show()
        ImportElements(f, ThreeElements)
        Dim marker = TempPath("zuletzt.wxl")
        IO.File.WriteAllText(marker, "")
        ' An empty file put first in the recent list shows, after closing, whether the options
        ' were written to disk.
        clsWABILAOptions.settings.last_projects.Insert(0, marker)
        Dim layout = IO.Path.Combine(CStr(CallPrivate(f, "GetUserSettingsDir")), "RibbonLayout.xml")
        ' The start is set two seconds back, so a write time just before this point still counts
        ' as written by the close.
        Dim start = Date.Now.AddSeconds(-2)

        ' Yes with a save that fails (its folder is missing): the error shows and the window stays.
        WABILA_Main_RibbonForm1.project.FileAndPath = New IO.FileInfo(TempPath("fehlt/p.wxl"))
        ' Two dialogs: the save question answered Yes, then the error of the failing save answered
        ' OK. The window stays open.
        Using a As New DialogAnswerer(DialogResult.Yes, DialogResult.OK)
            CallPrivate(f, "BeendenToolStripMenuItem_Click", f, EventArgs.Empty)
            Assert.Equal(2, a.Seen.Count)
        End Using
        Assert.False(f.IsDisposed)
        Using a As New DialogAnswerer(DialogResult.Cancel)
            CallPrivate(f, "BeendenToolStripMenuItem_Click", f, EventArgs.Empty)
            Assert.Single(a.Seen)
        End Using
        Assert.False(f.IsDisposed)
        Using a As New DialogAnswerer(DialogResult.No)
            CallPrivate(f, "BeendenToolStripMenuItem_Click", f, EventArgs.Empty)
            Assert.Single(a.Seen)
        End Using
        Assert.True(f.IsDisposed)

        ' A fresh options object reads what the close wrote. The marker is removed and saved back
        ' before asserting, so a failing assert doesn't leave it in the options other tests read.
        Dim saved As New clsWABILAOptions
        saved.LoadOptions()
        Dim wasSaved = saved.last_projects.Contains(marker)
        saved.last_projects.Remove(marker)
        saved.SaveOptions()
        Assert.True(wasSaved)
        Assert.True(IO.File.GetLastWriteTime(layout) > start)
    End Sub
End Class
