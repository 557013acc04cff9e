' What the site structure options dialog (SiteTraversalOptionDialog; ItemsExportView's settings action opens it as
' SiteMigrationOptionDialog) is called with and reads, and no file declares: the page's constructor call with the site
' collection creation flag, the page's IsDontImportList (a choice this dialog does not offer, so the lists are imported),
' and its constants class. The traversal choices are the values the item rows hold (SharePointConstants' options, which
' the built SiteFilterOptionDialog writes too); the texts, template names and process names are hidden class constants,
' so they are placeholders (each its own name).

Namespace Pelvera.XPlica.UIManagement

    Partial Class SiteTraversalOptionDialog

        ''' <summary>The page's call: the site collection creation flag (0 or 1) is not used by this dialog.</summary>
        Public Sub New(ByVal isSiteUrl As Boolean, ByVal createTopSite As Boolean, ByVal sourceWebTemplate As String, ByVal targetWebTemplate As String, ByVal isSCCreation As Boolean)
            Me.New(isSiteUrl, createTopSite, sourceWebTemplate, targetWebTemplate)
        End Sub

        Public ReadOnly Property IsDontImportList() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

    Friend NotInheritable Class BlueprintConstants
        Public Shared ReadOnly TRAVERSAL_ALLSITES As String = SharePointConstants.OPTION_TRAVERSE_ALL_SITES()
        Public Shared ReadOnly TRAVERSAL_ALLSITES_DEFAULT As String = SharePointConstants.OPTION_TRAVERSE_ALL_SITES()
        Public Shared ReadOnly TRAVERSAL_TOPLEVELSITE_ONE_LEVEL_BELOW As String = SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE()
        Public Shared ReadOnly TRAVERSAL_ALLSITES_SITESTRUCTURE As String = SharePointConstants.OPTION_TRAVERSE_ALL_SITE_STRUCTURE()
        Public Shared ReadOnly TRAVERSAL_TOPSITE_SITESTRUCTURE As String = SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE_STRUCTURE()
        Public Const USEDEFAULTTEMPLATE_LITERAL As String = NameOf(USEDEFAULTTEMPLATE_LITERAL)
        Public Const EMPTYSITE As String = NameOf(EMPTYSITE)
        Public Const DEFAULT_SITETEMPLATE_EXT As String = NameOf(DEFAULT_SITETEMPLATE_EXT)
        Public Const PSU_LOADTEMPLATE As String = NameOf(PSU_LOADTEMPLATE)
        Public Const CONNECT_TARGET As String = NameOf(CONNECT_TARGET)
        Public Const ERR_TEXT_TITLE As String = NameOf(ERR_TEXT_TITLE)
        Public Const SELECT_TOPSITE_TEMPLATE As String = NameOf(SELECT_TOPSITE_TEMPLATE)
        Public Const CREATE_TOP_SITE_NO_TEMPLATE As String = NameOf(CREATE_TOP_SITE_NO_TEMPLATE)
        Public Const DIALOG_TEXT_SELECT_TEMPLATE As String = NameOf(DIALOG_TEXT_SELECT_TEMPLATE)
        Public Const SITE_CREATE_TEMPLATE_NO As String = NameOf(SITE_CREATE_TEMPLATE_NO)
        Public Const LOG_LOCATION_CLS As String = NameOf(LOG_LOCATION_CLS)
        Public Const LOG_SUMMARY_GET_AVAILABLE_WEB_TEMPLATES As String = NameOf(LOG_SUMMARY_GET_AVAILABLE_WEB_TEMPLATES)
    End Class

End Namespace
