' Wraps a licence-registration component in two checks that both report whether its first
' component is unlocked. The silent check evaluates the stored key. The dialog variant also
' presets that key, lets the user enter one, and saves the new key only on success. Any exception
' in either path results in False instead of being raised.
Imports TORVENEX.lic

Public Module WABILARegistrierung

    Public Function WABILA_dt_Registrierung() As Boolean
        Try
            Dim reg As New Registrierung
            reg.SoftwareName = "Wasserbilanz-Expert 2"
            reg.RegistrationComponents = New String() {"Wasserbilanz-Expert 2"}
            reg.checkRegistration(clsWABILAOptions.settings.registration_key)
            ' Index 0 corresponds to the single entry set in RegistrationComponents.
            Return reg.FreischaltungComponents(0)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function WABILA_dt_RegDialog() As Boolean
        Try
            Dim reg As New Registrierung
            ' The stored key is preset so the dialog opens showing it.
            reg.REGID = clsWABILAOptions.settings.registration_key
            reg.SoftwareName = "Wasserbilanz-Expert 2"
            reg.RegistrationComponents = New String() {"Wasserbilanz-Expert 2"}
            reg.checkRegistration(clsWABILAOptions.settings.registration_key)
            reg.KontaktMail = "info@support.example"
            reg.ShowDialog()
            ' The key is written and saved only when unlocked, so a failed attempt leaves the
            ' stored key unchanged.
            If reg.FreischaltungComponents(0) Then
                clsWABILAOptions.settings.registration_key = reg.REGID
                clsWABILAOptions.settings.SaveOptions()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
