Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The library's settings. The application's configuration overrides each default under
    ''' applicationSettings, section CapaNegocio.My.MySettings.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://zensatro.com/Service1.asmx")> _
        Public ReadOnly Property CapaNegocio_com_zensatro_Service1() As String
            Get
                Return CType(Me("CapaNegocio_com_zensatro_Service1"), String)
            End Get
        End Property

        ''' <summary>The database of the stock count that Cierre adjusts.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=SOFTWARE\SQLEXPRESS; Database=GM62; User Id=sa             ; password=<password>           ;")> _
        Public ReadOnly Property ConexionCierre() As String
            Get
                Return CType(Me("ConexionCierre"), String)
            End Get
        End Property

        ''' <summary>The database of the stock count that PreCierre adjusts.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=SOFTWARE\SQLEXPRESS; Database=GM62; User Id=sa             ; password=<PASSWORD>           ;")> _
        Public ReadOnly Property ConexionPreCierre() As String
            Get
                Return CType(Me("ConexionPreCierre"), String)
            End Get
        End Property
    End Class
End Namespace
