' Written (declared in no file): the mapping-template manager window that AllListUpdatingWizard/LookupSettingsView opens
' from its manage-templates button (New TemplateManagerDialog(True), shown modal; the page sets and reads nothing on it
' and rebuilds its template lists afterwards). No part holds this window (027's twin MappingPage hands the same button
' to WizardBaseObject.TemplateMgr, an ITemplateManager that nothing implements), so it is a plain stand-in: an empty
' window that closes.
Namespace PipeServices

    Public Class TemplateManagerDialog
        Inherits System.Windows.Forms.Form

        Private ReadOnly _manageTemplates As Boolean

        Public Sub New(ByVal manageTemplates As Boolean)
            _manageTemplates = manageTemplates
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        End Sub

    End Class

End Namespace
