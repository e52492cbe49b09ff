Imports System.Reflection
Imports WaBiLa_cr
Imports WaBiLa_dt

''' <summary>Options (Form_Einstellungen): company, logo, recent-list length and the defaults of a new project.</summary>
Public Class OptionsTests
    <Fact>
    Public Sub OptionsAreSavedAndTheNextNewProjectTakesTheDefaults()
        Dim f = StartMainForm()
        ' A fixed folder, emptied first, so the config file only exists once this test's save
        ' writes it.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "wabila-options-test")
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
        Dim cfg = IO.Path.Combine(dir, "WE20.config"), logo = IO.Path.Combine(IO.Path.GetTempPath(), "wabila-logo.png")
        ' this test's options go to a file of its own, not to the options the other tests read
        GetType(clsWABILAOptions).GetField("_PathOptions", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(clsWABILAOptions.settings, cfg)
        Using b As New Bitmap(40, 20)
            b.Save(logo, Imaging.ImageFormat.Png)
        End Using
        Try
            ' Four answers in order. The options form is filled and the logo button scheduled. The
            ' file dialog that button opens gets the logo. The options form, top again, is
            ' confirmed with OK. A No answers a save question if one comes.
            Using d As New DialogAnswerer(
                New Action(Of Form)(
                    Sub(p)
                        Dim o As Form_Einstellungen = p
                        o.tb_Unternehmen.Text = "Planungsbüro Test"
                        ElementJobs.Enter(o.InputNumericBox_P, "900")
                        ElementJobs.Enter(o.InputNumericBox_ETP, "550")
                        ElementJobs.Enter(o.InputNumericBox3, "50")
                        For Each box As Control In {o.tb_Unternehmen, o.InputNumericBox_P, o.InputNumericBox_ETP, o.InputNumericBox3}
                            box.DataBindings(0).WriteValue()                  ' leaving a box writes its binding
                        Next
                        ' OnClick is protected, so it is called through reflection. BeginInvoke
                        ' runs it after this answer returns, so the file dialog shows as a new top
                        ' modal form for the next answer.
                        p.BeginInvoke(New Action(Sub() CallPrivate(o.InputButton1, "OnClick", EventArgs.Empty)))   ' logo "..."
                    End Sub),
                ChooseFile(logo),                                             ' the file dialog
                New Action(Of Form)(
                    Sub(p)
                        CType(p, Form_Einstellungen).C1Button_OK.PerformClick()
                    End Sub),
                DialogResult.No)                                              ' save the project? (if asked)
                CallPrivate(f, "RibbonButton_EIN_options_Click", Nothing, EventArgs.Empty)
                Dim saved = XDocument.Load(cfg).Root
                ' The logo is chosen from the temp folder but saved as a path in the config file's
                ' folder under the same name.
                Assert.Equal({"Planungsbüro Test", IO.Path.Combine(dir, "wabila-logo.png"), "50", "900", "550"},
                             {"company_name", "company_logo", "kf_value", "precipitation", "pot_evaporation"}.Select(Function(n) saved.Element(n).Value).ToArray())
                Assert.NotNull(clsWABILAOptions.settings.company_logo)
                ' Neu is called inside the Using, so the No answer is still queued for a question
                ' the new project may ask.
                CallPrivate(f, "NeuToolStripMenuItem_Click")                  ' ribbon "Neu"
            End Using
            ' The new project's base data take the saved defaults: 900 precipitation, 550 ETp, 50
            ' kf.
            Assert.Equal({900.0, 550, 50}, {f.RibbonNumericBox_Niederschlag.Value, f.RibbonNumericBox_ETp.Value, f.RibbonNumericBox_kf.Value})
        Finally
            StartMainForm()                                                   ' the usual options and defaults again
        End Try
    End Sub
End Class
