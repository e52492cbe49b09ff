''' <summary>
''' Declares a Windows Forms window type; this declaration adds no members beyond those inherited
''' from Form.
''' </summary>
Public Class Form_Fehlermeldungen
    Inherits System.Windows.Forms.Form

End Class
