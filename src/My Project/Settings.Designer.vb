Namespace My
    
    'The application settings of the project, as the settings designer writes them. app.config
    'carries the same setting, so the program's config file can point the proxy elsewhere.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx")>  _
        Public ReadOnly Property Evmeria_ReportVersions_N3WebService_IMKeyDeliveryService() As String
            Get
                Return CType(Me("Evmeria_ReportVersions_N3WebService_IMKeyDeliveryService"), String)
            End Get
        End Property
    End Class
End Namespace
