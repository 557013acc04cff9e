Option Strict On
Option Explicit On

Namespace My

    ''' <summary>Settings of this part: the web service addresses of its SOAP proxies. Each proxy
    ''' starts from this address and the request managers point it at the site in use.</summary>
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
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/AreaService.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_AreaManagement_AreaService() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_AreaManagement_AreaService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Lists.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_ListManagement_Lists() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_ListManagement_Lists"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/SPDefinitionService.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_ROMDefinitionManagement_SPDefinitionService() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_ROMDefinitionManagement_SPDefinitionService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/SiteData.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_SiteDataManagement_SiteData() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_SiteDataManagement_SiteData"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Sites.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_SiteManagement_Sites() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_SiteManagement_Sites"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Taxonomy.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_TaxonomyManagement_Taxonomy_x0020_web_x0020_service() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_TaxonomyManagement_Taxonomy_x0020_web_x0020_service"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Versions.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_VersionManagement_Versions() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_VersionManagement_Versions"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Views.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_ViewManagement_Views() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_ViewManagement_Views"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Webs.asmx")>
        Public ReadOnly Property Pelvera_Office_SharePoint_Remoting_WebManagement_Webs() As String
            Get
                Return CType(Me("Pelvera_Office_SharePoint_Remoting_WebManagement_Webs"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Admin.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_Admin_Admin() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_Admin_Admin"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Copy.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_CopyManagement_Copy() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_CopyManagement_Copy"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/FormsServices.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_FormServiceManagement_FormsServicesWebService() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_FormServiceManagement_FormsServicesWebService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Forms.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_FormsManagement_Forms() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_FormsManagement_Forms"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Meetings.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_MeetingsManagement_Meetings() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_MeetingsManagement_Meetings"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/WebPartPages.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_WebpartManagement_WebPartPagesWebService() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_WebpartManagement_WebPartPagesWebService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Workflow.asmx")>
        Public ReadOnly Property Pelvera_SharePoint_Remoting_WorkflowManagement_Workflow() As String
            Get
                Return CType(Me("Pelvera_SharePoint_Remoting_WorkflowManagement_Workflow"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property Pelvera_UpdateService_Service() As String
            Get
                Return CType(Me("Pelvera_UpdateService_Service"), String)
            End Get
        End Property

    End Class

End Namespace
