' Drives a multi-page export settings form. Initialize fills ViewOrder with thirteen page keys
' from StringTable, and CreateFormView builds the matching view the first time a key is needed,
' passing each view the shared currentSettings. When a page is left, OnBeforeDeactiviate acts only
' if IsDirty is set. Leaving the first page reruns Validate, which adds or drops page keys and
' disposes cached pages according to the metadata and physical-file flags in the settings. It then
' marks the remaining cached pages as not validated so they are checked again. The
' IExportTaskContext properties expose the settings, the site context and its credentials.
Imports System.Net

Imports App.ImportOptions
Imports App.Strings

Imports Pelvera.SPListX.Exporting.Model

Namespace ExportTaskForms
    ''' <summary>
    ''' Settings form whose pages are keyed by StringTable names. ViewOrder holds the page sequence
    ''' and Pages caches the views already built. Every view gets the same currentSettings instance, so all
    ''' pages edit one shared settings object.
    ''' </summary>
    Public Class ExportTaskForm
        Inherits WizardViews.FormViewBase
        Implements IExportTaskContext

        ''' <summary>
        ''' Set by the constructor and by the TaskSettings setter. Validate reads its Metadata and
        ''' FileOptions flags to decide which pages belong in the sequence.
        ''' </summary>
        Private currentSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

        Private credentials As Net.ICredentials

        ''' <summary>
        ''' c goes to the base constructor, and navigation is enabled before any page is built. e
        ''' becomes the settings object that every later view receives.
        ''' </summary>
        Public Sub New(ByVal c As Panel, ByVal e As Pelvera.SPListX.Exporting.Model.TaskSettings)
            MyBase.New(c)
            MyBase.SetAllowNavigation(True)
            currentSettings = e
        End Sub

        ''' <summary>
        ''' Returns the same object the pages edit, so callers reading it see the pages' changes.
        ''' </summary>
        Public Property TaskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings Implements IExportTaskContext.TaskSettings
            Get
                Return currentSettings
            End Get
            Set(value As Pelvera.SPListX.Exporting.Model.TaskSettings)
                currentSettings = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by webContext, which the Credential property reads through.
        ''' </summary>
        Public Property Web As SourceSiteContext Implements IExportTaskContext.Web
            Get
                Return webContext
            End Get
            Set(value As SourceSiteContext)
                webContext = value
            End Set
        End Property

        ''' <summary>
        ''' Computed on every read from the current Web context's request manager. Web must
        ''' therefore be set first, or the read throws a NullReferenceException.
        ''' </summary>
        Public ReadOnly Property Credential As ICredentials Implements IExportTaskContext.Credential
            Get
                Return webContext.RequestManager.GetCredentials()
            End Get
        End Property

        ''' <summary>
        ''' Sets the starting page order. Validate later reinserts keys next to anchor keys, for
        ''' example DecodeAt77890Len30 before EncodedText09, so the relative order here is what
        ''' those insertions rely on.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ViewOrder.AddLast(StringTable.DecodeAt126562Len28())
            ViewOrder.AddLast(StringTable.EncodedText17())
            ViewOrder.AddLast(StringTable.EncodedText14())
            ViewOrder.AddLast(StringTable.EncodedText15())
            ViewOrder.AddLast(StringTable.DecodeAt77890Len30())
            ViewOrder.AddLast(StringTable.EncodedText09())
            ViewOrder.AddLast(StringTable.EncodedText10())
            ViewOrder.AddLast(StringTable.EncodedText11())
            ViewOrder.AddLast(StringTable.EncodedText13())
            ViewOrder.AddLast(StringTable.EncodedText18())
            ViewOrder.AddLast(StringTable.EncodedText12())
            ViewOrder.AddLast(StringTable.DecodeString140())
            ViewOrder.AddLast(StringTable.GetTableText018())
        End Sub

        ''' <summary>
        ''' Builds the view for a key that is not cached yet. Each Case evaluates its StringTable
        ''' call at run time and compares it with viewName, because the keys are method results
        ''' rather than constants. A key that matches no case returns Nothing.
        ''' </summary>
        Protected Overrides Function CreateFormView(viewName As String) As WizardViews.FormView

            Dim form As WizardViews.FormView = Nothing
            Select Case viewName
                Case StringTable.DecodeAt126562Len28()
                    form = New ExportFormView1(viewName, currentSettings)
                Case StringTable.EncodedText17()
                    form = New ListSelectionView(viewName, currentSettings)
                Case StringTable.EncodedText14()
                    form = New FilterView(viewName, currentSettings)
                Case StringTable.EncodedText15()
                    form = New MappingView(viewName, currentSettings)
                Case StringTable.EncodedText18()
                    form = New ExportFormView3(viewName, currentSettings)
                Case StringTable.EncodedText09()
                    form = New DestinationView(viewName, currentSettings)
                Case StringTable.EncodedText10()
                    form = New ExportFormView6(viewName, currentSettings)
                Case StringTable.EncodedText13()
                    form = New CompressionOptionsPage(viewName, currentSettings)
                Case StringTable.DecodeAt77890Len30()
                    form = New MetadataView(viewName, currentSettings)
                Case StringTable.EncodedText12()
                    form = New ExportFormView8(viewName, currentSettings)
                Case StringTable.DecodeString140()
                    form = New ArchiveView(viewName, currentSettings)
                Case StringTable.EncodedText11()
                    form = New CompressionView(viewName, currentSettings)
                Case StringTable.GetTableText018()
                    form = New ExportFormView11(viewName, currentSettings)
            End Select
            Return form

        End Function

        ''' <summary>
        ''' Runs before the current page is left. Nothing is reset unless IsDirty is set, and
        ''' IsDirty is cleared either way before the base handler runs.
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()

            If IsDirty Then
                ' What gets reset depends on the page being left. Leaving DecodeAt126562Len28 can
                ' change which pages exist, so it runs Validate and resets every listed cached
                ' page. Leaving EncodedText14 or EncodedText17 resets only GetTableText018.
                ' Leaving EncodedText09 resets only EncodedText18.
                Select Case CurrentView.ViewName
                    Case StringTable.DecodeAt126562Len28()
                        ' Runs before the resets. Pages that Validate removes are already gone
                        ' from Pages, so the ContainsKey checks below skip them.
                        Validate()
                        ' Only views that are already built are reset. Views that were never built
                        ' are created fresh by CreateFormView when they are first needed.
                        If Pages.ContainsKey(StringTable.EncodedText14()) Then
                            CType(Pages(StringTable.EncodedText14()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText15()) Then
                            CType(Pages(StringTable.EncodedText15()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText18()) Then
                            CType(Pages(StringTable.EncodedText18()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText13()) Then
                            CType(Pages(StringTable.EncodedText13()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText10()) Then
                            CType(Pages(StringTable.EncodedText10()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText16()) Then
                            CType(Pages(StringTable.EncodedText16()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText09()) Then
                            CType(Pages(StringTable.EncodedText09()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.DecodeAt77890Len30()) Then
                            CType(Pages(StringTable.DecodeAt77890Len30()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.EncodedText12()) Then
                            CType(Pages(StringTable.EncodedText12()), WizardViews.FormView).SetValidated(False)
                        End If
                        If Pages.ContainsKey(StringTable.DecodeString140()) Then
                            CType(Pages(StringTable.DecodeString140()), WizardViews.FormView).SetValidated(False)
                        End If
                    Case StringTable.EncodedText14(), StringTable.EncodedText17()
                        If Pages.ContainsKey(StringTable.GetTableText018()) Then
                            CType(Pages(StringTable.GetTableText018()), WizardViews.FormView).SetValidated(False)
                        End If
                    Case StringTable.EncodedText09()
                        If Pages.ContainsKey(StringTable.EncodedText18()) Then
                            CType(Pages(StringTable.EncodedText18()), WizardViews.FormView).SetValidated(False)
                        End If
                End Select
            End If
            ' Cleared even when no case matched, so a later page starts with no pending change.
            IsDirty = False
            MyBase.OnBeforeDeactiviate()

        End Sub

        ''' <summary>
        ''' Keeps ViewOrder and Pages consistent with the settings. Each insertion is guarded by
        ''' Contains, so repeated calls add no duplicates. Each insertion also needs its anchor key
        ''' to be present, or nothing is added. Removing a key also disposes its cached view, so
        ''' turning a flag back on later builds a new view.
        ''' </summary>
        Protected Overrides Sub Validate()

            ' With CreateMetadataFile on, three keys are restored: DecodeAt77890Len30 before
            ' EncodedText09, DecodeString140 before GetTableText018, and EncodedText10 before
            ' EncodedText11. Starting from the initial order with those three removed, this puts
            ' each one back in its original position.
            If currentSettings.Metadata.CreateMetadataFile Then
                If Not ViewOrder.Contains(StringTable.DecodeAt77890Len30()) Then
                    Dim destinationNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText09())
                    If Not destinationNode Is Nothing Then
                        ViewOrder.AddBefore(destinationNode, StringTable.DecodeAt77890Len30())
                    End If
                End If
                If Not ViewOrder.Contains(StringTable.DecodeString140()) Then
                    Dim lastNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.GetTableText018())
                    If Not lastNode Is Nothing Then
                        ViewOrder.AddBefore(lastNode, StringTable.DecodeString140())
                    End If
                End If
                If Not ViewOrder.Contains(StringTable.EncodedText10()) Then
                    Dim compressionNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText11())
                    If Not compressionNode Is Nothing Then
                        ViewOrder.AddBefore(compressionNode, StringTable.EncodedText10())
                    End If
                End If
            Else
                ' With the flag off, each of the three keys is taken out of the order. Its cached
                ' view, if one exists, is removed from Pages before Dispose, so CreateFormView
                ' will never return that disposed instance.
                If ViewOrder.Contains(StringTable.DecodeAt77890Len30()) Then
                    ViewOrder.Remove(StringTable.DecodeAt77890Len30())
                End If
                If Pages.ContainsKey(StringTable.DecodeAt77890Len30()) Then
                    Dim metadataPage As WizardViews.FormView = CType(Pages(StringTable.DecodeAt77890Len30()), WizardViews.FormView)
                    Pages.Remove(StringTable.DecodeAt77890Len30())
                    metadataPage.Dispose()
                End If
                If ViewOrder.Contains(StringTable.DecodeString140()) Then
                    ViewOrder.Remove(StringTable.DecodeString140())
                End If
                If Pages.ContainsKey(StringTable.DecodeString140()) Then
                    Dim archivePage As WizardViews.FormView = CType(Pages(StringTable.DecodeString140()), WizardViews.FormView)
                    Pages.Remove(StringTable.DecodeString140())
                    archivePage.Dispose()
                End If
                If ViewOrder.Contains(StringTable.EncodedText10()) Then
                    ViewOrder.Remove(StringTable.EncodedText10())
                End If
                If Pages.ContainsKey(StringTable.EncodedText10()) Then
                    Dim optionsPage As WizardViews.FormView = CType(Pages(StringTable.EncodedText10()), WizardViews.FormView)
                    Pages.Remove(StringTable.EncodedText10())
                    optionsPage.Dispose()
                End If
            End If
            ' ExportPhysicalFile governs EncodedText12, EncodedText13 and EncodedText18. This
            ' block runs after the metadata block, so EncodedText12 goes before DecodeString140
            ' when that key is present, and otherwise before GetTableText018.
            If currentSettings.FileOptions.ExportPhysicalFile Then
                If Not ViewOrder.Contains(StringTable.EncodedText12()) Then
                    Dim archiveNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.DecodeString140())
                    If archiveNode Is Nothing Then
                        Dim lastNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.GetTableText018())
                        If Not lastNode Is Nothing Then
                            ViewOrder.AddBefore(lastNode, StringTable.EncodedText12())
                        End If
                    Else
                        ViewOrder.AddBefore(archiveNode, StringTable.EncodedText12())
                    End If
                End If
                ' EncodedText13 is placed directly after EncodedText11, so it is added only when
                ' EncodedText11 is in the order.
                If Not ViewOrder.Contains(StringTable.EncodedText13()) Then
                    Dim compressionOptionsNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText13())
                    If compressionOptionsNode Is Nothing Then
                        Dim compressionNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText11())
                        If Not compressionNode Is Nothing Then
                            ViewOrder.AddAfter(compressionNode, StringTable.EncodedText13())
                        End If
                    Else
                        ViewOrder.AddBefore(compressionOptionsNode, StringTable.EncodedText13())
                    End If
                End If
                ' EncodedText18 is then placed directly after EncodedText13, so it relies on the
                ' previous step. With both flags on and the three file keys missing, the order
                ' becomes EncodedText11, EncodedText13, EncodedText18, EncodedText12,
                ' DecodeString140, which matches the initial order.
                If Not ViewOrder.Contains(StringTable.EncodedText18()) Then
                    Dim fileNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText18())
                    If fileNode Is Nothing Then
                        Dim compressionOptionsNode As LinkedListNode(Of String) = ViewOrder.Find(StringTable.EncodedText13())
                        If Not compressionOptionsNode Is Nothing Then
                            ViewOrder.AddAfter(compressionOptionsNode, StringTable.EncodedText18())
                        End If
                    Else
                        ViewOrder.AddAfter(fileNode, StringTable.EncodedText18())
                    End If
                End If
            Else
                ' With the flag off, the same three keys are removed and their cached views
                ' disposed, mirroring the metadata branch.
                If ViewOrder.Contains(StringTable.EncodedText12()) Then
                    ViewOrder.Remove(StringTable.EncodedText12())
                End If
                If Pages.ContainsKey(StringTable.EncodedText12()) Then
                    Dim filePage As WizardViews.FormView = CType(Pages(StringTable.EncodedText12()), WizardViews.FormView)
                    Pages.Remove(StringTable.EncodedText12())
                    filePage.Dispose()
                End If
                If ViewOrder.Contains(StringTable.EncodedText18()) Then
                    ViewOrder.Remove(StringTable.EncodedText18())
                End If
                If Pages.ContainsKey(StringTable.EncodedText18()) Then
                    Dim fileViewPage As WizardViews.FormView = CType(Pages(StringTable.EncodedText18()), WizardViews.FormView)
                    Pages.Remove(StringTable.EncodedText18())
                    fileViewPage.Dispose()
                End If
                If ViewOrder.Contains(StringTable.EncodedText13()) Then
                    ViewOrder.Remove(StringTable.EncodedText13())
                End If
                If Pages.ContainsKey(StringTable.EncodedText13()) Then
                    Dim compressionPage As WizardViews.FormView = CType(Pages(StringTable.EncodedText13()), WizardViews.FormView)
                    Pages.Remove(StringTable.EncodedText13())
                    compressionPage.Dispose()
                End If
            End If
            ' The base validation runs last, after the page order matches the current settings.
            MyBase.Validate()
        End Sub

    End Class

End Namespace
