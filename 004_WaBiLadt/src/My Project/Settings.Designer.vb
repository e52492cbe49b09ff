Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's user settings (My Project\Settings.settings): the ribbon layout used at the
    ''' first start, before RibbonLayout.xml exists.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property QatItems() As String
            Get
                Return CType(Me("QatItems"), String)
            End Get
            Set(value As String)
                Me("QatItems") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property QatBelowRibbon() As Boolean
            Get
                Return CType(Me("QatBelowRibbon"), Boolean)
            End Get
            Set(value As Boolean)
                Me("QatBelowRibbon") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RibbonMinimized() As Boolean
            Get
                Return CType(Me("RibbonMinimized"), Boolean)
            End Get
            Set(value As Boolean)
                Me("RibbonMinimized") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.WaBiLa_dt.My.MySettings
            Get
                Return Global.WaBiLa_dt.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
