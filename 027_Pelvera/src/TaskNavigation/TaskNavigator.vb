' Drives a step-by-step task setup wizard whose pages are created on demand for the task settings
' passed in at construction. The base navigator walks the page names in ViewOrder and asks
' CreateFormView for each page. Whether the file options page appears depends on the source in
' those settings. It is dropped for SharePoint sources and otherwise inserted after the mapping
' wizard, and this check runs on validation, on refresh and on leaving a changed page. Leaving an
' edited page also marks later pages as not loaded.
Imports TaskWizard
Imports Pelvera.Windows.Application.UI
Imports System.Windows.Forms

Namespace TaskNavigation
Public Class TaskNavigator
    Inherits NavigatorBase
    Implements App2.ITaskSettingsHolder, MappingWizard.IDeactivatable

#Region "Constructor"

    ''' <summary>
    ''' The panel goes to the base navigator, the welcome page is turned off, and the settings are
    ''' kept for every page this class builds.
    ''' </summary>
    Public Sub New(ByVal coPanel As Panel, ByVal coTasksettings As App2.TaskSettings2)
        MyBase.New(coPanel)
        Me.IsWelcomeViewAttached = False
        Me.Tasksettings = coTasksettings
    End Sub

#End Region

    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskSettingsHolder.Tasksettings
    Public Property FieldsList As Dictionary(Of String, Locators.SharePointLocator) Implements MappingWizard.IDeactivatable.FieldsList

    ''' <summary>
    ''' Sets the default order of seven pages, with file options included. RefreshViewOrder,
    ''' Validate and OnBeforeDeactiviate later remove it or put it back.
    ''' </summary>
    Protected Overrides Sub Initialize()
        Me.ViewOrder.AddLast(ResourceStrings.ImportSourceViewName)
        Me.ViewOrder.AddLast(ResourceStrings.MetadataFileViewName)
        Me.ViewOrder.AddLast(ResourceStrings.ColumnMappingViewName)
        Me.ViewOrder.AddLast(ResourceStrings.MappingWizardViewName)
        Me.ViewOrder.AddLast(ResourceStrings.FileOptionsViewName)
        Me.ViewOrder.AddLast(ResourceStrings.ScheduleTaskViewName)
        Me.ViewOrder.AddLast(ResourceStrings.ActivityViewName)
    End Sub

    ''' <summary>
    ''' Repeats the source check used in Validate so that callers outside the navigator can bring
    ''' the page order back in line with the current source.
    ''' </summary>
    Public Sub RefreshViewOrder() Implements MappingWizard.IDeactivatable.RefreshViewOrder
        If (Tasksettings.GetSourceInfo().IsSharePointSource()) Then
            RemoveView(ResourceStrings.FileOptionsViewName())
        Else
            InsertViewAfter(ResourceStrings.MappingWizardViewName(), ResourceStrings.FileOptionsViewName())
        End If
    End Sub

    ''' <summary>
    ''' The order is adjusted before base validation runs, so the base sees the page list that
    ''' matches the chosen source.
    ''' </summary>
    Protected Overrides Sub Validate()
        If (Tasksettings.GetSourceInfo().IsSharePointSource()) Then
            RemoveView(ResourceStrings.FileOptionsViewName())
        Else
            InsertViewAfter(ResourceStrings.MappingWizardViewName(), ResourceStrings.FileOptionsViewName())
        End If
        MyBase.Validate()
    End Sub

    ''' <summary>
    ''' Any name not matched below returns Nothing. Only the import source and column mapping pages
    ''' get a title and description set here.
    ''' </summary>
    Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
        Dim cFormView As FormView = Nothing
        Select Case viewName
            Case ResourceStrings.ImportSourceViewName
                cFormView = New App.Scheduling.ImportSourceView(False, ResourceStrings.ImportSourceCaption, viewName, Me.Tasksettings)
                cFormView.Title = ResourceStrings.ImportSourceTitle
                cFormView.Description = ResourceStrings.ImportSourceDescription
            Case ResourceStrings.MetadataFileViewName
                cFormView = New App.Scheduling.MetadataFilePage(viewName, Me.Tasksettings)
            Case ResourceStrings.ColumnMappingViewName
                cFormView = New App.Scheduling.ColumnMappingView(viewName, Me.Tasksettings)
                cFormView.Title = ResourceStrings.ColumnMappingViewName
                cFormView.Description = ResourceStrings.ColumnMappingDescription
            Case ResourceStrings.FileFolderRulesViewName
                cFormView = New App.Scheduling.FileFolderRulesView(viewName, Me.Tasksettings)
            Case ResourceStrings.MappingWizardViewName
                cFormView = New App.Scheduling.MappingWizardView(viewName, Me.Tasksettings, False)
            Case ResourceStrings.FileOptionsViewName
                cFormView = New App.Scheduling.FileOptionsView(viewName, Me.Tasksettings)
            Case ResourceStrings.ScheduleTaskViewName
                cFormView = New App.Scheduling.ScheduleTaskPage(viewName, Me.Tasksettings)
            Case ResourceStrings.ActivityViewName
                cFormView = New App.Scheduling.ActivityView(viewName, Me.Tasksettings)
        End Select
        Return (cFormView)
    End Function

    ''' <summary>
    ''' When the page being left has changed, later pages that depend on it are marked not loaded.
    ''' Errors are swallowed, and the Finally block still clears IsDirty and calls the base.
    ''' </summary>
    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            If (Me.IsDirty) Then
                Select Case Me.CurrentView.ViewName
                    Case ResourceStrings.ImportSourceViewName
                        ' For example, if the source was changed to SharePoint, file options is
                        ' removed and disposed. Otherwise it is put back after the mapping wizard
                        ' and marked not loaded so it rebuilds from the new source.
                        If (Tasksettings.GetSourceInfo().IsSharePointSource()) Then
                            RemoveView(ResourceStrings.FileOptionsViewName())
                        Else
                            InsertViewAfter(ResourceStrings.MappingWizardViewName(), ResourceStrings.FileOptionsViewName())
                            SetViewLoaded(ResourceStrings.FileOptionsViewName(), False)
                        End If
                        SetViewLoaded(ResourceStrings.MetadataFileViewName(), False)
                        SetViewLoaded(ResourceStrings.ScheduleTaskViewName(), False)
                    ' A metadata file change affects both scheduling and column mapping, so both
                    ' are marked not loaded.
                    Case ResourceStrings.MetadataFileViewName
                        SetViewLoaded(ResourceStrings.ScheduleTaskViewName(), False)
                        SetViewLoaded(ResourceStrings.ColumnMappingViewName(), False)
                End Select
            End If
        Catch cException As Exception

        Finally
            ' IsDirty is reset even after an error, so the same change will not trigger these
            ' updates again on the next page change.
            Me.IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try
    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' The isDirty argument is written to IsLoaded as it stands. Nothing happens for a page that
    ''' has not been created yet.
    ''' </summary>
    Private Sub SetViewLoaded(ByVal viewName As String, ByVal isDirty As Boolean)
        If (Me.Views.ContainsKey(viewName)) Then
            DirectCast(Me.Views(viewName), FormView).IsLoaded = isDirty
        End If
    End Sub
    ''' <summary>
    ''' Used to add a view.
    ''' </summary>
    ''' <param name="viewName">Name of the view after which target view has to be added</param>
    ''' <param name="targetViewName">Name of the view which has to be added</param>
    ''' <remarks></remarks>
    Private Sub InsertViewAfter(ByVal viewName As String, ByVal targetViewName As String)
        ' This does nothing if the page is already in the order, which prevents duplicates when
        ' called repeatedly. It also does nothing if the anchor page is missing.
        If (Not Me.ViewOrder.Contains(targetViewName)) Then
            Dim cNode As LinkedListNode(Of String) = Me.ViewOrder.Find(viewName)
            If Not cNode Is Nothing Then
                Me.ViewOrder.AddAfter(cNode, targetViewName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the page from the order and from the created views before disposing it, so the
    ''' disposed page can no longer be reached through Views.
    ''' </summary>
    Private Sub RemoveView(ByVal viewName As String)
        If (Me.ViewOrder.Contains(viewName)) Then
            Me.ViewOrder.Remove(viewName)
        End If
        If Me.Views.ContainsKey(viewName) Then
            Dim cFormView As FormView = DirectCast(Me.Views(viewName), FormView)
            Me.Views.Remove(viewName)
            cFormView.Dispose()
        End If
    End Sub

#End Region

End Class
End Namespace
