Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program keeps its settings in the registry (gReadSettingsFromRegistry). My.Settings holds
    ''' only the hosts that "Browse for more SQL servers" asks, separated by ';' or ','.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("localhost")> _
        Public Property SqlBrowserHosts() As String
            Get
                Return CType(Me("SqlBrowserHosts"), String)
            End Get
            Set(ByVal value As String)
                Me("SqlBrowserHosts") = value
            End Set
        End Property
    End Class
End Namespace
