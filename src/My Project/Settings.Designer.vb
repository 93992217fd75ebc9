Namespace My

    ' The project's application settings. An application's config file overrides each default value.
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://cos.braberel.com/cosuserwebdesktop.asmx")> _
        Public ReadOnly Property Sacrament_Desktop_com_braberel_cos_cosuserwebdesktop() As String
            Get
                Return CType(Me("Sacrament_Desktop_com_braberel_cos_cosuserwebdesktop"), String)
            End Get
        End Property
    End Class
End Namespace
