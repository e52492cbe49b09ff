Imports TORVENEX.lic
Imports WaBiLa_cr
Imports WaBiLa_dt

Public Class RegistrationJobTests
    ''' <summary>The registration dialog's key box (multiline) or its machine ID box.</summary>
    Private Shared Function Box(d As Form, key As Boolean) As TextBox
        ' Single needs exactly one multiline and one single-line text box in the dialog, and
        ' throws otherwise.
        Return DialogAnswerer.AllControls(d).OfType(Of TextBox)().Single(Function(t) t.Multiline = key)
    End Function

    Private Shared Function Register(key As String) As Action(Of Form)
        Return Sub(d)
                   Box(d, True).Text = key
                   Click("Registrieren")(d)
               End Sub
    End Function

    <Fact>
    Public Sub AboutOpensTheRegistrationThatRefusesAnyKeyThenDemoModeIsSetUpAgain()
        Dim f = StartMainForm(True)
        Dim storedKey = clsWABILAOptions.settings.registration_key
        Dim id = "", afterRemoval = "x"
        ' The ten answers meet ten modal forms in turn. Each time a message box closes, the
        ' registration dialog becomes the top form again and the answerer counts it as new, so it
        ' appears between the messages in Seen.
        Using answers As New DialogAnswerer(
            Click("Registrierung"),
            Sub(d)
                ' The machine ID box is read before the wrong key is registered, to compare with
                ' clslic.getID afterwards.
                id = Box(d, False).Text
                Register("ABC-123-XYZ")(d)
            End Sub, DialogResult.OK,
            Register(""), DialogResult.OK,
            Sub(d)
                Box(d, True).Text = "ABC-123-XYZ"
                Click("Registrierung entfernen")(d)
            End Sub, DialogResult.OK,
            Sub(d)
                ' The key box is read after the removal and must be empty.
                afterRemoval = Box(d, True).Text
                Click("Schließen")(d)
            End Sub,
            Click("OK"),
            DialogResult.Yes)
            CallPrivate(f, "RibbonButton_Ein_Registry_Click", f, EventArgs.Empty)

            Dim seen = answers.Seen
            Assert.Equal(10, seen.Count)
            Assert.Contains("Demoversion mit maximal 5 Elementen", seen(0))
            Assert.StartsWith("Wasserbilanz-Expert 2 Registrierung", seen(1))
            Assert.Contains("Registrierungsschlüssel nicht korrekt.", seen(2))
            Assert.Contains("Registrierungsschlüssel nicht korrekt.", seen(4))
            Assert.Contains("wirklich aufgehoben", seen(6))
            Assert.Contains("Soll der Demomodus gestartet werden", seen(9))
        End Using
        Assert.Equal(clslic.getID(), id)
        Assert.Equal("", afterRemoval)
        ' Neither the refused keys nor the removal changed the key stored in the options.
        Assert.Equal(storedKey, clsWABILAOptions.settings.registration_key)
        ' demo mode as after the start: file buttons off, elements can still be added
        Assert.True(WABILA_Main_RibbonForm1.IsDemoModus)
        Assert.False(f.RibbonButton_New.Enabled)
        Assert.True(f.fg_eingabe.AllowAddNew)
    End Sub
End Class
