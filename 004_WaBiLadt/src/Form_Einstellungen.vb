''' <summary>
''' Shows a modal dialog that edits the passed options object through BindingSource_Options and
''' saves it with SaveOptions unless the dialog is cancelled. The two numeric inputs are limited to
''' ranges taken from WaBiLa_cr.Definitionen. OK and Cancel set the dialog result and close the
''' form. The logo button test-loads the chosen file with IsValidImage, then stores the image and
''' its path in the shared settings and refreshes the bindings.
''' </summary>
Public Class Form_Einstellungen


    Public Sub Anzeigen(ByVal wabilasettings As WaBiLa_cr.clsWABILAOptions)

        BindingSource_Options.DataSource = wabilasettings

        InputNumericBox_P.Minimum = WaBiLa_cr.Definitionen.DefaultP_Min
        InputNumericBox_P.Maximum = WaBiLa_cr.Definitionen.DefaultP_Max
        InputNumericBox_ETP.Minimum = WaBiLa_cr.Definitionen.DefaultETp_Min
        InputNumericBox_ETP.Maximum = WaBiLa_cr.Definitionen.DefaultETp_Max

        ' Closing the window by its title bar also returns Cancel, so saving happens only after
        ' OK.
        If Me.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        wabilasettings.SaveOptions()

    End Sub

    Private Sub C1Button_OK_Click(sender As Object, e As EventArgs) Handles C1Button_OK.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub C1Button_Cancel_Click(sender As Object, e As EventArgs) Handles C1Button_Cancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub InputButton1_Click(sender As Object, e As EventArgs) Handles InputButton1.Click
        Dim fileDialog As New System.Windows.Forms.OpenFileDialog
        fileDialog.Title = "Auswahl eines Bildes / Logos"
        fileDialog.Filter = "Bilddateien(*.bmp;*.jpg;*.png)|*.BMP;*.JPG;*.PNG;*.GIF|alle Dateien (*.*)|*.*"
        fileDialog.Multiselect = False

        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If IsValidImage(fileDialog.FileName) Then
                ' Image.FromFile keeps the file locked for as long as the logo image exists.
                WaBiLa_cr.clsWABILAOptions.settings.company_logo = Drawing.Image.FromFile(fileDialog.FileName)
                WaBiLa_cr.clsWABILAOptions.settings.company_logo_file = fileDialog.FileName

                ' Passing False tells the bound controls to reread their values without reloading
                ' the property list, so the new logo and path appear.
                BindingSource_Options.ResetBindings(False)
            Else
                MsgBox("Die ausgewählte Datei ist keine gültige Bilddatei!", vbOKOnly, "Warnung")
            End If

        End If

    End Sub

    Private Function IsValidImage(ByVal filename As String) As Boolean
        Try
            Dim img As Image = Image.FromFile(filename)
            ' Disposing right away releases the test image and its file lock, because only the
            ' outcome of the load matters here.
            img.Dispose()
            Return True
        Catch exception As OutOfMemoryException
            ' Image.FromFile throws an OutOfMemoryException
            ' if the file does not have a valid image format or
            ' cannot be read for any other reason
            Return False
        End Try
    End Function


End Class
