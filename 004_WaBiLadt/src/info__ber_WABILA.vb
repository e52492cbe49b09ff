' Shows an about dialog whose version label depends on WABILA_dt_Registrierung: when it reports
' registered, the label shows the assembly file version; otherwise it shows a demo notice. The
' register button runs WABILA_dt_RegDialog, then repeats the same check to refresh the label.
Imports System.Reflection
Imports WaBiLa_cr.WABILARegistrierung

Public NotInheritable Class info_über_WABILA
    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Ist Registriert?
        If WABILA_dt_Registrierung() Then

            'Versionsnummer holen und ausgeben:
            Dim attrib As AssemblyFileVersionAttribute
            ' If the assembly has no file version attribute, attrib is Nothing, ?. yields Nothing,
            ' and the label reads only "Version ".
            attrib = Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly(), GetType(AssemblyFileVersionAttribute))
            Dim AssemblyVersion As String = attrib?.Version
            lbVersion.Text = "Version " & AssemblyVersion

        Else
            lbVersion.Text = "Demoversion mit maximal 5 Elementen und eingeschränktem Umfang"
        End If

    End Sub

    ''' <summary>
    ''' Also handles MyBase.Click, so clicking the form's background closes the dialog too.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1Button_OK.Click, MyBase.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel5_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
        OpenWithDesktop("https://github.com/legacy-icons")
    End Sub

    Private Sub C1Button_Register_Click(sender As Object, e As EventArgs) Handles C1Button_Register.Click


        WABILA_dt_RegDialog()
        ' Checked after the dialog returns, so a registration made there updates the label at
        ' once.
        If WABILA_dt_Registrierung() Then

            'Versionsnummer holen und ausgeben:
            Dim attrib As AssemblyFileVersionAttribute
            attrib = Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly(), GetType(AssemblyFileVersionAttribute))
            Dim AssemblyVersion As String = attrib?.Version
            lbVersion.Text = "Version " & AssemblyVersion

        Else
            lbVersion.Text = "Demoversion mit maximal 5 Elementen und eingeschränktem Umfang"

        End If
    End Sub
End Class
