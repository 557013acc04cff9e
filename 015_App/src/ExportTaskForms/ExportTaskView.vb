' Runs a multi-page export wizard: TasksList holds the ordered page names, CreateFormView turns
' each name into a page object, and Validate adds or removes optional pages as the shared
' TaskSettings change. Every page is built with the same TaskSettings object, so an edit made on
' one page is seen by Validate and by the other pages. Initialize sets the full page order, and
' Validate then trims or restores pages, disposing any removed page already built. When a changed
' page is left, OnBeforeDeactiviate re-validates the pages that depend on it. For the first page,
' it calls Validate first so the page set matches the new settings before anything is checked. The
' settings, the source site context and its credentials are also exposed through
' IExportTaskContext.
Imports Pelvera.SPListX.Exporting.Model
Imports App.ImportOptions
Imports App.Strings

Namespace ExportTaskForms
Public Class ExportTaskView : Inherits WizardViews.FormViewBase : Implements IExportTaskContext

    ''' <summary>
    ''' Passed by reference to every page that CreateFormView builds; assigning a new object through
    ''' TaskSettings replaces only this field, and pages already built keep the instance they were
    ''' given.
    ''' </summary>
    Private m_TaskSettings As TaskSettings

    Public Sub New(ctrl As System.Windows.Forms.Panel, t As TaskSettings)
        MyBase.New(ctrl)
        AllowOnBeforeDeactivate = True
        m_TaskSettings = t
    End Sub

    Public Property TaskSettings As TaskSettings Implements IExportTaskContext.TaskSettings
        Get
            Return m_TaskSettings
        End Get
        Set(value As TaskSettings)
            m_TaskSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until a caller assigns Web; Validate reads Nothing as an unknown site version
    ''' and keeps EncodedText10 in the page list.
    ''' </summary>
    Private m_Web As SourceSiteContext
    Public Property Web As SourceSiteContext Implements IExportTaskContext.Web
        Get
            Return m_Web
        End Get
        Set(value As SourceSiteContext)
            m_Web = value
        End Set
    End Property

    Public ReadOnly Property Credential As System.Net.ICredentials Implements IExportTaskContext.Credential
        Get
            ' Reads through m_Web with no Nothing check, so Web must be assigned before Credential
            ' is read.
            Return m_Web.RequestManager.GetWebCredentials()
        End Get
    End Property

    Protected Overrides Sub Initialize()
        ' Sets the starting order of twelve pages, from DecodeAt126562Len28 first to
        ' GetTableText018 last. Every optional page starts present. Validate later removes the
        ' ones the settings do not need and uses the remaining names as anchors when it puts pages
        ' back.
        TasksList.AddLast(StringTable.DecodeAt126562Len28())
        TasksList.AddLast(StringTable.EncodedText20())
        TasksList.AddLast(StringTable.EncodedText19())
        TasksList.AddLast(StringTable.EncodedText18())
        TasksList.AddLast(StringTable.EncodedText09())
        TasksList.AddLast(StringTable.EncodedText10())
        TasksList.AddLast(StringTable.EncodedText11())
        TasksList.AddLast(StringTable.EncodedText13())
        TasksList.AddLast(StringTable.GetViewNameText())
        TasksList.AddLast(StringTable.EncodedText12())
        TasksList.AddLast(StringTable.DecodeString140())
        TasksList.AddLast(StringTable.GetTableText018())
    End Sub

    Protected Overrides Function CreateFormView(viewName As String) As WizardViews.FormView
        ' Each of the twelve names added in Initialize maps to exactly one page type. The case
        ' order differs from the list order, which does not matter because matching is by string
        ' value.
        Select Case viewName
            Case StringTable.DecodeAt126562Len28()
                Return New ExportFormView1(viewName, m_TaskSettings)
            Case StringTable.EncodedText20()
                Return New ExportFormView2(viewName, m_TaskSettings)
            Case StringTable.EncodedText19()
                Return New ExportFormView5(viewName, m_TaskSettings)
            Case StringTable.GetViewNameText()
                Return New ExportFormView3(viewName, m_TaskSettings)
            Case StringTable.EncodedText18()
                Return New ExportFormView4(viewName, m_TaskSettings)
            Case StringTable.EncodedText09()
                Return New DestinationView(viewName, m_TaskSettings)
            Case StringTable.EncodedText10()
                Return New ExportFormView6(viewName, m_TaskSettings)
            Case StringTable.EncodedText13()
                Return New CompressionOptionsPage(viewName, m_TaskSettings)
            Case StringTable.EncodedText12()
                Return New ExportFormView8(viewName, m_TaskSettings)
            Case StringTable.DecodeString140()
                Return New ArchiveView(viewName, m_TaskSettings)
            Case StringTable.EncodedText11()
                Return New CompressionView(viewName, m_TaskSettings)
            Case StringTable.GetTableText018()
                Return New ExportFormView11(viewName, m_TaskSettings)
        End Select
        ' A name outside those twelve yields Nothing rather than an exception.
        Return Nothing
    End Function

    Protected Overrides Sub OnBeforeDeactiviate()
        ' Dependent pages are re-checked only when the page being left reports changes. Each
        ' ContainsKey guard skips pages not in GetWindowsList and avoids a missing-key lookup.
        If IsDirty Then
            Dim viewName As String = ActiveView.ViewName
            Select Case viewName
                Case StringTable.DecodeAt126562Len28()
                    ' Validate runs before the re-checks so that pages dropped by the new settings
                    ' are already removed and disposed. In the reverse order, pages about to be
                    ' discarded would be validated for nothing.
                    Validate()
                    ' The first page's settings can affect any later page, so every one present in
                    ' GetWindowsList is re-validated with ValidateView(False).
                    If GetWindowsList.ContainsKey(StringTable.EncodedText18()) Then
                        CType(GetWindowsList(StringTable.EncodedText18()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText09()) Then
                        CType(GetWindowsList(StringTable.EncodedText09()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.DecodeAt77890Len30()) Then
                        CType(GetWindowsList(StringTable.DecodeAt77890Len30()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText10()) Then
                        CType(GetWindowsList(StringTable.EncodedText10()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.GetViewNameText()) Then
                        CType(GetWindowsList(StringTable.GetViewNameText()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText13()) Then
                        CType(GetWindowsList(StringTable.EncodedText13()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText12()) Then
                        CType(GetWindowsList(StringTable.EncodedText12()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.DecodeString140()) Then
                        CType(GetWindowsList(StringTable.DecodeString140()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText16()) Then
                        CType(GetWindowsList(StringTable.EncodedText16()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText19()) Then
                        CType(GetWindowsList(StringTable.EncodedText19()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.EncodedText20()) Then
                        CType(GetWindowsList(StringTable.EncodedText20()), WizardViews.FormView).ValidateView(False)
                    End If
                ' The other pages have narrower dependencies: leaving EncodedText20 re-checks
                ' EncodedText19 and GetTableText018, EncodedText09 re-checks GetViewNameText,
                ' EncodedText19 re-checks EncodedText18, and EncodedText18 re-checks
                ' DecodeString140.
                Case StringTable.EncodedText20()
                    If GetWindowsList.ContainsKey(StringTable.EncodedText19()) Then
                        CType(GetWindowsList(StringTable.EncodedText19()), WizardViews.FormView).ValidateView(False)
                    End If
                    If GetWindowsList.ContainsKey(StringTable.GetTableText018()) Then
                        CType(GetWindowsList(StringTable.GetTableText018()), WizardViews.FormView).ValidateView(False)
                    End If
                Case StringTable.EncodedText09()
                    If GetWindowsList.ContainsKey(StringTable.GetViewNameText()) Then
                        CType(GetWindowsList(StringTable.GetViewNameText()), WizardViews.FormView).ValidateView(False)
                    End If
                Case StringTable.EncodedText19()
                    If GetWindowsList.ContainsKey(StringTable.EncodedText18()) Then
                        CType(GetWindowsList(StringTable.EncodedText18()), WizardViews.FormView).ValidateView(False)
                    End If
                Case StringTable.EncodedText18()
                    If GetWindowsList.ContainsKey(StringTable.DecodeString140()) Then
                        CType(GetWindowsList(StringTable.DecodeString140()), WizardViews.FormView).ValidateView(False)
                    End If
            End Select
        End If
        ' Cleared even when nothing was dirty, so the same changes are not re-validated on the
        ' next page switch; the base handler runs only after the dependent pages are up to date.
        IsDirty = False
        MyBase.OnBeforeDeactiviate()
    End Sub

    ''' <summary>
    ''' Makes TasksList match the current settings in two blocks, metadata pages first and
    ''' physical-file pages second. Each insert needs its anchor name to be present in the list, so
    ''' a missing anchor leaves that page out without any error.
    ''' </summary>
    Protected Overrides Sub Validate()
        If m_TaskSettings.Metadata.CreateMetadataFile Then
            If Not TasksList.Contains(StringTable.EncodedText18()) Then
                ' Puts EncodedText18 back just before EncodedText09, which is its place in the
                ' Initialize order.
                Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.EncodedText09())
                If Not node Is Nothing Then
                    TasksList.AddBefore(node, StringTable.EncodedText18())
                End If
            End If
            If Not TasksList.Contains(StringTable.DecodeString140()) Then
                ' DecodeString140 returns just before GetTableText018, the last page.
                Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.GetTableText018())
                If Not node Is Nothing Then
                    TasksList.AddBefore(node, StringTable.DecodeString140())
                End If
            End If
            If Not m_Web Is Nothing Then
                ' BuildVersion must convert with CInt. For example, a value of 2 keeps or
                ' reinserts EncodedText10 before EncodedText11, while a value of 1 removes
                ' EncodedText10 from TasksList.
                If CInt(m_Web.ManagementObject.BuildVersion) >= 2 Then
                    If Not TasksList.Contains(StringTable.EncodedText10()) Then
                        Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.EncodedText11())

                        If Not node Is Nothing Then
                            TasksList.AddBefore(node, StringTable.EncodedText10())
                        End If
                    End If
                Else
                    If TasksList.Contains(StringTable.EncodedText10()) Then
                        TasksList.Remove(StringTable.EncodedText10())
                    End If
                End If
            Else
                ' With no site context yet, EncodedText10 is kept rather than dropped, because the
                ' version cannot be checked.
                If Not TasksList.Contains(StringTable.EncodedText10()) Then
                    Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.EncodedText11())
                    If Not node Is Nothing Then
                        TasksList.AddBefore(node, StringTable.EncodedText10())
                    End If
                End If
            End If
        Else
            ' Without a metadata file, DecodeString140 and EncodedText10 leave both TasksList and
            ' GetWindowsList. Each built page is taken out of the dictionary before Dispose, so no
            ' later lookup can return a disposed page.
            If TasksList.Contains(StringTable.DecodeString140()) Then
                TasksList.Remove(StringTable.DecodeString140())
            End If
            If GetWindowsList.ContainsKey(StringTable.DecodeString140()) Then
                Dim component As WizardViews.FormView = CType(GetWindowsList(StringTable.DecodeString140()), WizardViews.FormView)
                GetWindowsList.Remove(StringTable.DecodeString140())
                component.Dispose()
            End If

            If TasksList.Contains(StringTable.EncodedText10()) Then
                TasksList.Remove(StringTable.EncodedText10())
            End If
            If GetWindowsList.ContainsKey(StringTable.EncodedText10()) Then
                Dim component As WizardViews.FormView = CType(GetWindowsList(StringTable.EncodedText10()), WizardViews.FormView)
                GetWindowsList.Remove(StringTable.EncodedText10())
                component.Dispose()
            End If
        End If

        ' EncodedText12 is anchored before DecodeString140 when that page is present, otherwise
        ' before GetTableText018. Because the metadata block runs first, its result decides the
        ' anchor. Example: with CreateMetadataFile False, DecodeString140 was just removed, so
        ' EncodedText12 lands directly before GetTableText018.
        If m_TaskSettings.FileOptions.ExportPhysicalFile Then
            If Not TasksList.Contains(StringTable.EncodedText12()) Then
                Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.DecodeString140())
                If node Is Nothing Then
                    node = TasksList.Find(StringTable.GetTableText018())
                    If Not node Is Nothing Then
                        TasksList.AddBefore(node, StringTable.EncodedText12())
                    End If
                Else
                    TasksList.AddBefore(node, StringTable.EncodedText12())
                End If
            End If
            ' EncodedText13 is reinserted after EncodedText11, and GetViewNameText is then
            ' reinserted after EncodedText13. The second insert therefore depends on the first: if
            ' EncodedText11 is absent, neither page comes back.
            If Not TasksList.Contains(StringTable.EncodedText13()) Then
                Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.EncodedText13())
                If node Is Nothing Then
                    node = TasksList.Find(StringTable.EncodedText11())
                    If Not node Is Nothing Then
                        TasksList.AddAfter(node, StringTable.EncodedText13())
                    End If
                End If
            End If
            If Not TasksList.Contains(StringTable.GetViewNameText()) Then
                Dim node As LinkedListNode(Of String) = TasksList.Find(StringTable.GetViewNameText())
                If node Is Nothing Then
                    node = TasksList.Find(StringTable.EncodedText13())
                    If Not node Is Nothing Then
                        TasksList.AddAfter(node, StringTable.GetViewNameText())
                    End If
                End If
            End If
        Else
            ' With physical files off, EncodedText12, GetViewNameText and EncodedText13 are
            ' dropped, and any that were built are removed from the dictionary and then disposed,
            ' as in the metadata block.
            If TasksList.Contains(StringTable.EncodedText12()) Then
                TasksList.Remove(StringTable.EncodedText12())
            End If
            If GetWindowsList.ContainsKey(StringTable.EncodedText12()) Then
                Dim component As WizardViews.FormView = CType(GetWindowsList(StringTable.EncodedText12()), WizardViews.FormView)
                GetWindowsList.Remove(StringTable.EncodedText12())
                component.Dispose()
            End If
            If TasksList.Contains(StringTable.GetViewNameText()) Then
                TasksList.Remove(StringTable.GetViewNameText())
            End If
            If GetWindowsList.ContainsKey(StringTable.GetViewNameText()) Then
                Dim component As WizardViews.FormView = CType(GetWindowsList(StringTable.GetViewNameText()), WizardViews.FormView)
                GetWindowsList.Remove(StringTable.GetViewNameText())
                component.Dispose()
            End If
            If TasksList.Contains(StringTable.EncodedText13()) Then
                TasksList.Remove(StringTable.EncodedText13())
            End If
            If GetWindowsList.ContainsKey(StringTable.EncodedText13()) Then
                Dim component As WizardViews.FormView = CType(GetWindowsList(StringTable.EncodedText13()), WizardViews.FormView)
                GetWindowsList.Remove(StringTable.EncodedText13())
                component.Dispose()
            End If
        End If
        ' Base validation runs only after the page list has been adjusted for both settings.
        MyBase.Validate()
    End Sub
End Class
End Namespace
