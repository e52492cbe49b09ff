Imports WaBiLa_cr

Public Class LicenceTests
    <Fact>
    Public Sub LicenceCheckRefuses()
        clsWABILAOptions.settings = New clsWABILAOptions
        clsWABILAOptions.settings.LoadOptions()
        Assert.False(WABILARegistrierung.WABILA_dt_Registrierung())
    End Sub
End Class
