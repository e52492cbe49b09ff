' Carries project metadata; the constructor stamps the running application's version, the current
' user name and the current time as both creation and last-modified date.
Imports Microsoft.VisualBasic.FileIO

Public Class clsProject
    Public Sub New()
        ProjectName = ""
        WABILAVersion = My.Application.Info.Version
        User = My.User.Name
        DateCreation = Now
        DateLastModification = Now
    End Sub
    Public Property ProjectName As String
    Public Property WABILAVersion As Version
    Public Property User As String
    Public Property DateCreation As Date
    Public Property DateLastModification As Date
    Public Property ProjectDescription As String

End Class
