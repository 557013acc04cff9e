' Delegates of the SOAP proxies' asynchronous calls (generated proxy code that the files use and
' do not hold).

Namespace Pelvera.SharePoint.Remoting.ListManagement

    Public Delegate Sub GetListCompletedEventHandler(ByVal sender As Object, ByVal e As GetListCompletedEventArgs)
    Public Delegate Sub GetListContentTypesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListContentTypesCompletedEventArgs)
    Public Delegate Sub GetListItemChangesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListItemChangesCompletedEventArgs)
    Public Delegate Sub GetListItemChangesSinceTokenCompletedEventHandler(ByVal sender As Object, ByVal e As GetListItemChangesSinceTokenCompletedEventArgs)
    Public Delegate Sub GetListItemsCompletedEventHandler(ByVal sender As Object, ByVal e As GetListItemsCompletedEventArgs)
    Public Delegate Sub GetVersionCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionCollectionCompletedEventArgs)
    Public Delegate Sub UndoCheckOutCompletedEventHandler(ByVal sender As Object, ByVal e As UndoCheckOutCompletedEventArgs)
    Public Delegate Sub UpdateContentTypeCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateContentTypeCompletedEventArgs)
    Public Delegate Sub UpdateContentTypeXmlDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateContentTypeXmlDocumentCompletedEventArgs)
    Public Delegate Sub UpdateContentTypesXmlDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateContentTypesXmlDocumentCompletedEventArgs)
    Public Delegate Sub UpdateListCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateListCompletedEventArgs)
    Public Delegate Sub UpdateListItemsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateListItemsCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.ROMDefinitionManagement

    Public Delegate Sub CreateWebCompletedEventHandler(ByVal sender As Object, ByVal e As CreateWebCompletedEventArgs)
    Public Delegate Sub GetWebDefinitionCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebDefinitionCompletedEventArgs)
    Public Delegate Sub HasUniqueAclCompletedEventHandler(ByVal sender As Object, ByVal e As HasUniqueAclCompletedEventArgs)
    Public Delegate Sub ModifyRoleInheritanceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub UpdateListCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateListCompletedEventArgs)
    Public Delegate Sub UpdateWebCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateWebCompletedEventArgs)
    Public Delegate Sub VerifyCompletedEventHandler(ByVal sender As Object, ByVal e As VerifyCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.SiteDataManagement

    Public Delegate Sub EnumerateFolderCompletedEventHandler(ByVal sender As Object, ByVal e As EnumerateFolderCompletedEventArgs)
    Public Delegate Sub GetAttachmentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAttachmentsCompletedEventArgs)
    Public Delegate Sub GetChangesCompletedEventHandler(ByVal sender As Object, ByVal e As GetChangesCompletedEventArgs)
    Public Delegate Sub GetContentCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentCompletedEventArgs)
    Public Delegate Sub GetListCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetListCollectionCompletedEventArgs)
    Public Delegate Sub GetListCompletedEventHandler(ByVal sender As Object, ByVal e As GetListCompletedEventArgs)
    Public Delegate Sub GetListItemsCompletedEventHandler(ByVal sender As Object, ByVal e As GetListItemsCompletedEventArgs)
    Public Delegate Sub GetSiteAndWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteAndWebCompletedEventArgs)
    Public Delegate Sub GetSiteCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteCompletedEventArgs)
    Public Delegate Sub GetSiteUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteUrlCompletedEventArgs)
    Public Delegate Sub GetURLSegmentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetURLSegmentsCompletedEventArgs)
    Public Delegate Sub GetWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.SiteManagement

    Public Delegate Sub ExportWebCompletedEventHandler(ByVal sender As Object, ByVal e As ExportWebCompletedEventArgs)
    Public Delegate Sub GetSiteTemplatesCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteTemplatesCompletedEventArgs)
    Public Delegate Sub GetUpdatedFormDigestCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdatedFormDigestCompletedEventArgs)
    Public Delegate Sub ImportWebCompletedEventHandler(ByVal sender As Object, ByVal e As ImportWebCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.TaxonomyManagement

    Public Delegate Sub AddTermsCompletedEventHandler(ByVal sender As Object, ByVal e As AddTermsCompletedEventArgs)
    Public Delegate Sub GetKeywordTermsByGuidsCompletedEventHandler(ByVal sender As Object, ByVal e As GetKeywordTermsByGuidsCompletedEventArgs)
    Public Delegate Sub GetTermSetsCompletedEventHandler(ByVal sender As Object, ByVal e As GetTermSetsCompletedEventArgs)
    Public Delegate Sub GetTermsByLabelCompletedEventHandler(ByVal sender As Object, ByVal e As GetTermsByLabelCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.VersionManagement

    Public Delegate Sub DeleteAllVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteAllVersionsCompletedEventArgs)
    Public Delegate Sub DeleteVersionCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteVersionCompletedEventArgs)
    Public Delegate Sub GetVersionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionsCompletedEventArgs)
    Public Delegate Sub RestoreVersionCompletedEventHandler(ByVal sender As Object, ByVal e As RestoreVersionCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.ViewManagement

    Public Delegate Sub AddViewCompletedEventHandler(ByVal sender As Object, ByVal e As AddViewCompletedEventArgs)
    Public Delegate Sub DeleteViewCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub GetViewCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewCollectionCompletedEventArgs)
    Public Delegate Sub GetViewCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewCompletedEventArgs)
    Public Delegate Sub GetViewHtmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetViewHtmlCompletedEventArgs)
    Public Delegate Sub UpdateViewCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewCompletedEventArgs)
    Public Delegate Sub UpdateViewHtml2CompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewHtml2CompletedEventArgs)
    Public Delegate Sub UpdateViewHtmlCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateViewHtmlCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.WebManagement

    Public Delegate Sub CreateContentTypeCompletedEventHandler(ByVal sender As Object, ByVal e As CreateContentTypeCompletedEventArgs)
    Public Delegate Sub CustomizeCssCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub DeleteContentTypeCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteContentTypeCompletedEventArgs)
    Public Delegate Sub GetActivatedFeaturesCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivatedFeaturesCompletedEventArgs)
    Public Delegate Sub GetAllSubWebCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllSubWebCollectionCompletedEventArgs)
    Public Delegate Sub GetColumnsCompletedEventHandler(ByVal sender As Object, ByVal e As GetColumnsCompletedEventArgs)
    Public Delegate Sub GetContentTypeCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentTypeCompletedEventArgs)
    Public Delegate Sub GetContentTypesCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentTypesCompletedEventArgs)
    Public Delegate Sub GetCustomizedPageStatusCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomizedPageStatusCompletedEventArgs)
    Public Delegate Sub GetListTemplatesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListTemplatesCompletedEventArgs)
    Public Delegate Sub GetWebCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebCollectionCompletedEventArgs)
    Public Delegate Sub GetWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebCompletedEventArgs)
    Public Delegate Sub RemoveContentTypeXmlDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveContentTypeXmlDocumentCompletedEventArgs)
    Public Delegate Sub RevertAllFileContentStreamsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub RevertCssCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub RevertFileContentStreamCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub UpdateColumnsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateColumnsCompletedEventArgs)
    Public Delegate Sub UpdateContentTypeCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateContentTypeCompletedEventArgs)
    Public Delegate Sub UpdateContentTypeXmlDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateContentTypeXmlDocumentCompletedEventArgs)
    Public Delegate Sub WebUrlFromPageUrlCompletedEventHandler(ByVal sender As Object, ByVal e As WebUrlFromPageUrlCompletedEventArgs)

End Namespace

Namespace Pelvera.SharePoint.Remoting.WebPartPagesManagement

    Public Delegate Sub AddWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As AddWebPartCompletedEventArgs)
    Public Delegate Sub AddWebPartToZoneCompletedEventHandler(ByVal sender As Object, ByVal e As AddWebPartToZoneCompletedEventArgs)
    Public Delegate Sub AssociateWorkflowMarkupCompletedEventHandler(ByVal sender As Object, ByVal e As AssociateWorkflowMarkupCompletedEventArgs)
    Public Delegate Sub ConvertWebPartFormatCompletedEventHandler(ByVal sender As Object, ByVal e As ConvertWebPartFormatCompletedEventArgs)
    Public Delegate Sub DeleteWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub ExecuteProxyUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteProxyUpdatesCompletedEventArgs)
    Public Delegate Sub FetchLegalWorkflowActionsCompletedEventHandler(ByVal sender As Object, ByVal e As FetchLegalWorkflowActionsCompletedEventArgs)
    Public Delegate Sub GetAssemblyMetaDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssemblyMetaDataCompletedEventArgs)
    Public Delegate Sub GetBindingResourceDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetBindingResourceDataCompletedEventArgs)
    Public Delegate Sub GetCustomControlListCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomControlListCompletedEventArgs)
    Public Delegate Sub GetDataFromDataSourceControlCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataFromDataSourceControlCompletedEventArgs)
    Public Delegate Sub GetExpandedListViewXmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetExpandedListViewXmlCompletedEventArgs)
    Public Delegate Sub GetFormCapabilityFromDataSourceControlCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCapabilityFromDataSourceControlCompletedEventArgs)
    Public Delegate Sub GetSafeAssemblyInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetSafeAssemblyInfoCompletedEventArgs)
    Public Delegate Sub GetWebPart2CompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPart2CompletedEventArgs)
    Public Delegate Sub GetWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartCompletedEventArgs)
    Public Delegate Sub GetWebPartCrossPageCompatibilityCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartCrossPageCompatibilityCompletedEventArgs)
    Public Delegate Sub GetWebPartPageCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageCompletedEventArgs)
    Public Delegate Sub GetWebPartPageConnectionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageConnectionInfoCompletedEventArgs)
    Public Delegate Sub GetWebPartPageDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageDocumentCompletedEventArgs)
    Public Delegate Sub GetWebPartProperties2CompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartProperties2CompletedEventArgs)
    Public Delegate Sub GetWebPartPropertiesCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPropertiesCompletedEventArgs)
    Public Delegate Sub GetXmlDataFromDataSourceCompletedEventHandler(ByVal sender As Object, ByVal e As GetXmlDataFromDataSourceCompletedEventArgs)
    Public Delegate Sub RemoveWorkflowAssociationCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveWorkflowAssociationCompletedEventArgs)
    Public Delegate Sub RenderWebPartForEditCompletedEventHandler(ByVal sender As Object, ByVal e As RenderWebPartForEditCompletedEventArgs)
    Public Delegate Sub SaveWebPart2CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub SaveWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Public Delegate Sub ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventArgs)

End Namespace

