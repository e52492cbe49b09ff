''' <summary>
''' Dialog that checks a registration key against the machine ID from clslic.getID and records which
''' named components it unlocks. checkRegistration sizes FreischaltungComponents to one flag per
''' entry of RegistrationComponents, then sets them all true through the IP subnet check or tests
''' each against the given key. btnRegister_Click repeats the key test on the typed text. REGID and
''' tbPassword stay in step through the property setter. checkRegistration must run before
''' btnRegister_Click, because it sizes the flag array that the click handler fills.
''' </summary>
Public Class Registrierung
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Registrierungsdialog_Load()

    End Sub
    Public Property AllowIPbasedReg As Boolean = False
    Public Property SoftwareName As String = "Wasserbilanz-Expert"
    Public Property KontaktMail As String = "registrierung@software.example"
    ''' <summary>
    ''' Initialised from the default SoftwareName, so by default the dialog registers a single
    ''' component with that name.
    ''' </summary>
    Public Property RegistrationComponents As String() = {SoftwareName}
    Public Property FreischaltungComponents() As Boolean() = {}
    Public Property IPBasierteFreiaschlatung As Boolean = False
    Private _REGID As String = ""
    Public Property REGID As String
        Set(value As String)
            _REGID = value
            ' Every assignment also shows the key in tbPassword, so clearing REGID in
            ' btnRemoveReg_Click empties the box too.
            tbPassword.Text = _REGID

        End Set
        Get
            Return _REGID
        End Get
    End Property

    Public Property DateFinal As Date = "30.12.1899"
    Private Sub Registrierungsdialog_Load() Handles MyBase.Load
        Dim id As Object = clslic.getID
        Me.tbSecString.Text = id
        Text = SoftwareName + " Registrierung"
    End Sub

    Sub checkRegistration(ByVal st_regid As String)
        ' One flag per component; an empty component list yields an empty flag array.
        ReDim FreischaltungComponents(RegistrationComponents.GetUpperBound(0))
        If AllowIPbasedReg And clslic.Check_IP_SubNet(clslic.CompaniesForIPAccess.kein, "") Then
            For i = 0 To FreischaltungComponents.GetUpperBound(0)
                Me.FreischaltungComponents(i) = True
            Next
            IPBasierteFreiaschlatung = True
        Else
            Dim id As Object = clslic.getID
            REGID = st_regid
            For i = 0 To FreischaltungComponents.GetUpperBound(0)
                Dim reg = clslic.genlicTORVENEX(id & RegistrationComponents(i), "")
                ' A component counts as unlocked when its generated key appears anywhere in REGID,
                ' so one string can hold several keys; with components {"A","B"} and only the key
                ' for id & "B" inside, the flags become {False, True}.
                Me.FreischaltungComponents(i) = REGID.Contains(reg)
            Next
            IPBasierteFreiaschlatung = False
        End If
    End Sub

    Private Sub btnRemoveReg_Click(sender As Object, e As EventArgs) Handles btnRemoveReg.Click
        If MsgBox("Achtung! Soll die Registrierung von " + SoftwareName + " wirklich aufgehoben werden?", vbOKCancel) = vbOK Then
            Me.REGID = ""
        End If

    End Sub

    Private Sub btnMailToKalimod_Click(sender As Object, e As EventArgs) Handles btnMailToKalimod.Click
        clslic.NeueNachricht(KontaktMail, "Anfrage für Registrierungsschlüssel: " + Me.tbSecString.Text.Trim, "")
    End Sub

    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        Dim output As String = ""
        Try
            Dim id As String = clslic.getID
            Dim reg_id As String = Me.tbPassword.Text.Replace(vbCrLf, "")
            ' Line breaks and spaces are stripped so a key pasted over several lines or with gaps
            ' still matches.
            reg_id = reg_id.Replace(" ", "")

            For i = 0 To FreischaltungComponents.GetUpperBound(0)
                Dim reg = clslic.genlicTORVENEX(id & RegistrationComponents(i), "")
                Me.FreischaltungComponents(i) = reg_id.Contains(reg)
                If FreischaltungComponents(i) Then output += RegistrationComponents(i)
            Next
            ' Stored even when nothing matched, replacing the earlier key.
            REGID = reg_id
        Catch ex As Exception
            MsgBox("Fehler in der Registrierung.", vbCritical)
        End Try
        ' Success means at least one component matched; output holds the matched names run
        ' together without separators.
        If output <> "" Then
            MsgBox("Folgende Komponenten wurden erfolgreich registriert:" + vbCrLf + vbCrLf + output, vbInformation)
            Me.Close()
        Else
            MsgBox("Registrierungsschlüssel nicht korrekt.", vbExclamation)
        End If
    End Sub

    Private Sub C1Button1_Click(sender As Object, e As EventArgs) Handles C1Button1.Click
        DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub
End Class
