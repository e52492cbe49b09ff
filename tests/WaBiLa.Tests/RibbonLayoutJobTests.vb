Imports WaBiLa_dt

''' <summary>
''' The project is shared through WABILA_Main_RibbonForm1.project, and these asserts read the layout
''' back only through a second form that loads the file the first one wrote.
''' </summary>
Public Class RibbonLayoutJobTests
    <Fact>
    Public Sub QuickAccessItemsTheirPlaceAndMinimizedAreKeptFromCloseToTheNextStart()
        ' The closing handler and LoadRibbonLayout share this file; its bytes from before the run,
        ' or Nothing when it was absent, are kept so the user's own layout is left as it was.
        Dim file = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TORVENEX", "WasserbilanzExpert", "RibbonLayout.xml")
        Dim users = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            Dim f = StartMainForm(True) ' demo mode: closing asks nothing
            Dim items = f.C1Ribbon1.QatItemNames & ",RibbonButton_Ein_Registry"
            f.C1Ribbon1.QatItemNames = items
            ' Flipping the current value, rather than setting a fixed one, makes the saved
            ' position differ from the start's default either way.
            f.C1Ribbon1.Qat.BelowRibbon = Not f.C1Ribbon1.Qat.BelowRibbon
            Dim below = f.C1Ribbon1.Qat.BelowRibbon
            f.C1Ribbon1.Minimized = True
            ' Calling the handler directly with UserClosing saves the layout without showing or
            ' closing the window.
            CallPrivate(f, "WABILA_Main_RibbonForm1_FormClosing", f, New FormClosingEventArgs(CloseReason.UserClosing, False))

            Dim g = StartMainForm(True)
            ' A fresh form does not carry the saved items yet; only LoadRibbonLayout applies them.
            Assert.NotEqual(items, g.C1Ribbon1.QatItemNames)
            CallPrivate(g, "LoadRibbonLayout") ' as the window's Load does
            Assert.Equal(items, g.C1Ribbon1.QatItemNames)
            Assert.Equal(below, g.C1Ribbon1.Qat.BelowRibbon)
            Assert.True(g.C1Ribbon1.Minimized)
        Finally
            If users IsNot Nothing Then IO.File.WriteAllBytes(file, users) Else IO.File.Delete(file)
        End Try
    End Sub
End Class
