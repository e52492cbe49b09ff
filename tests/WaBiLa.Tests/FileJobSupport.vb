Imports WaBiLa_dt

''' <summary>Answers for the dialogs of the file and variant jobs, and files for them.</summary>
Public Module FileJobSupport
    Private ReadOnly Folder As String = NewFolder()

    ''' <summary>This run's own temporary folder, removed when the tests end.</summary>
    Private Function NewFolder() As String
        Dim path = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "wabila-files-" & Guid.NewGuid().ToString("N"))).FullName
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() IO.Directory.Delete(path, True)
        Return path
    End Function

    Public Function TempPath(name As String) As String
        Return IO.Path.Combine(Folder, name)
    End Function

    ''' <summary>Answers an open or save dialog with this file.</summary>
    Public Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(d)
                   DialogAnswerer.AllControls(d).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   DialogAnswerer.AllControls(d).OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>Presses the button with this text (Mono's message box gives its No button DialogResult Cancel).</summary>
    Public Function Click(text As String) As Action(Of Form)
        Return Sub(d) DialogAnswerer.AllControls(d).OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Function

    ''' <summary>Answers an InputBox with this text and OK.</summary>
    Public Function TypeText(text As String) As Action(Of Form)
        Return Sub(d)
                   DialogAnswerer.AllControls(d).OfType(Of TextBox)().First().Text = text
                   DialogAnswerer.Press(d, DialogResult.OK)
               End Sub
    End Function

    ''' <summary>Imports Name/Typ/Fläche lines into the current variant through "Textdatei importieren".</summary>
    Public Sub ImportElements(f As WABILA_Main_RibbonForm1, ParamArray lines() As String)
        Dim file = TempPath(Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllLines(file, lines)
        Using New DialogAnswerer(ChooseFile(file))
            CallPrivate(f, "RibbonButton_EIN_File_import_Click", f, EventArgs.Empty)
        End Using
    End Sub

    Public ReadOnly ThreeElements() As String = {
        "Dach" & vbTab & "Steildach, alle Deckungsmaterialien" & vbTab & "300",
        "Hof" & vbTab & "Pflaster mit dichten Fugen" & vbTab & "150,5",
        "Garten" & vbTab & "Garten, Grünflächen" & vbTab & "400"}

    ''' <summary>The result grid's rows below the header: name and the eight values.</summary>
    Public Function ResultRows(f As WABILA_Main_RibbonForm1) As List(Of String)
        Return Enumerable.Range(1, f.fg_Ausgabe.Rows.Count - 1).Select(Function(r) String.Join(" ", Enumerable.Range(0, 9).Select(Function(c) CStr(f.fg_Ausgabe(r, c))))).ToList()
    End Function

    Public Function ResultNames(f As WABILA_Main_RibbonForm1) As String()
        Return Enumerable.Range(1, f.fg_Ausgabe.Rows.Count - 1).Select(Function(r) CStr(f.fg_Ausgabe(r, 0))).ToArray()
    End Function

    Public Function VariantItems(f As WABILA_Main_RibbonForm1) As String()
        Return f.RibbonComboBox_Variante.Items.Select(Function(i) i.Text).ToArray()
    End Function
End Module
