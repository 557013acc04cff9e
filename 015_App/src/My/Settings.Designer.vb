Option Strict On
Option Explicit On

Namespace My

    ''' <summary>Settings of this part: the web service address of its Lists SOAP proxy. The proxy starts
    ''' from this address and its caller points it at the site in use.</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Lists.asmx")>
        Public ReadOnly Property Pelvera_SPListX_UIManagement_Lists_Lists() As String
            Get
                Return CType(Me("Pelvera_SPListX_UIManagement_Lists_Lists"), String)
            End Get
        End Property
    End Class
End Namespace
