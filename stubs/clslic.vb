' Stand-in for the maker's licence-key service (TORVENEX.lic.clslic), which can't be had.
' It always refuses: no key is made here and none is accepted. See README.md.
Public Class clslic

    Public Enum CompaniesForIPAccess
        kein = 0
    End Enum

    ''' <summary>This machine's identifier, shown in the registration dialog.</summary>
    Public Shared Function getID() As String
        Dim idFile As String = "/etc/machine-id"
        If IO.File.Exists(idFile) Then Return IO.File.ReadAllText(idFile).Trim().ToUpperInvariant()
        Return Environment.MachineName.ToUpperInvariant()
    End Function

    ''' <summary>
    ''' Never a key: a new random text with a space in it each call, so no entered key
    ''' (the dialog strips spaces) can ever contain it.
    ''' </summary>
    Public Shared Function genlicTORVENEX(text As String, salt As String) As String
        Return "no licence " & Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>No company network grants access here.</summary>
    Public Shared Function Check_IP_SubNet(company As CompaniesForIPAccess, address As String) As Boolean
        Return False
    End Function

    ''' <summary>Hands a new mail (mailto:) to the desktop's mail program.</summary>
    Public Shared Sub NeueNachricht(recipient As String, subject As String, body As String)
        Dim address As String = "mailto:" & recipient & "?subject=" & System.Uri.EscapeDataString(subject) & "&body=" & System.Uri.EscapeDataString(body)
        Try
            Process.Start("xdg-open", address) ' the desktop's opener (Process.Start of a URL fails under Mono 6.8)
        Catch ex As Exception
            MsgBox("Kein Mailprogramm gefunden: " & address, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
