' A step-by-step wizard for a setup task, driven by a base navigator that keeps an ordered list of
' step names (ListItems) and a cache of built views (FormViewsHash). Initialize seeds the step
' order. CreateFormView builds a SiteWizard view for a step name, picking its texts by the task's
' BaseActionType. When a changed step is left, OnBeforeDeactiviate calls Validate, which adds or
' removes optional steps according to HasDocKITServices, and flags dependent views as not loaded.
' TaskSettings, the two remote webs, HasDocKITServices and ConnectedList are one shared state,
' seen through both ITaskWizardNavigator and ITaskContext.
Imports RemoteWeb = Pelvera.SharePoint.Remoting.SPWeb
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.Management
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms
Imports System.Web
Imports Pelvera.DocKIT
Imports System.Net
Imports BdcRecordLookup

Namespace DocKitTaskNavigation

    ''' <summary>
    ''' Each public property implements the matching member of both interfaces, so callers typed
    ''' against either interface read and write the same fields.
    ''' </summary>
    Public Class SetupTaskNavigator
        Inherits NavigatorBase
        Implements ITaskWizardNavigator, Pelvera.Dockit.AllList.UIManagement.ITaskContext

#Region "Memeber Derline"

        ''' <summary>
        ''' Set by the constructor and passed to every view CreateFormView builds; its
        ''' BaseActionType also picks the texts of the cbd and cbg steps.
        ''' </summary>
        Private _TaskSettings As TaskSettings
        Dim _sourceCredential As ICredentials
        Private spSourceWeb As RemoteWeb
        Private spDestinationWeb As RemoteWeb

        ''' <summary>
        ''' The settings are stored before any view is requested, because CreateFormView reads
        ''' BaseActionType from them.
        ''' </summary>
        Public Sub New(ByVal parent As Panel, ByVal taskSettings As TaskSettings)
            MyBase.New(parent)
            MyBase.IsWelcomeViewAttached = True
            Me._TaskSettings = taskSettings
        End Sub

        Public Property TaskSettings() As TaskSettings Implements ITaskWizardNavigator.TaskSettings, Pelvera.Dockit.AllList.UIManagement.ITaskContext.TaskSettings
            Get
                Return _TaskSettings
            End Get
            Set(ByVal value As TaskSettings)
                _TaskSettings = value
            End Set
        End Property

        Public Property SourceWeb() As RemoteWeb Implements ITaskWizardNavigator.SourceWeb, Pelvera.Dockit.AllList.UIManagement.ITaskContext.SourceWeb
            Get
                Return spSourceWeb
            End Get
            Set(ByVal value As RemoteWeb)
                spSourceWeb = value
            End Set
        End Property

        Public Property DestinationWeb() As RemoteWeb Implements ITaskWizardNavigator.DestinationWeb, Pelvera.Dockit.AllList.UIManagement.ITaskContext.DestinationWeb
            Get
                Return spDestinationWeb
            End Get
            Set(ByVal value As RemoteWeb)
                spDestinationWeb = value
            End Set
        End Property

        ''' <summary>
        ''' Read from the source web's request manager on every access, so SourceWeb must be
        ''' assigned before this property is read.
        ''' </summary>
        Public ReadOnly Property SourceCredential() As ICredentials Implements ITaskWizardNavigator.SourceCredential, Pelvera.Dockit.AllList.UIManagement.ITaskContext.SourceCredential
            Get
                Return spSourceWeb.RequestManager.GetCredential
            End Get
        End Property

        ''' <summary>
        ''' Same precondition as SourceCredential: DestinationWeb must be set first.
        ''' </summary>
        Public ReadOnly Property DestinationCredential() As ICredentials Implements ITaskWizardNavigator.DestinationCredential, Pelvera.Dockit.AllList.UIManagement.ITaskContext.DestinationCredential
            Get
                Return spDestinationWeb.RequestManager.GetCredential
            End Get
        End Property


#End Region

#Region "Overrides"
        ''' <summary>
        ''' Initializes this instance.
        ''' </summary>
        Protected Overrides Sub Initialize()
            'We should initialize the list
            ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbc)
            ' AddLast keeps insertion order, so the steps run cbc, cbd, cbg, then caw last;
            ' Validate may later splice extra names after existing ones.
            ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbd)
            ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbg)
            ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.caw)
        End Sub

        ''' <summary>
        ''' Maps a step name to its view; a name matched by no case leaves view as Nothing, and
        ''' Nothing is returned.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            Dim view As FormView = Nothing
            Select Case viewName
                Case AllListUpdatingWizard.ResourceStrings.cbc
                    view = New SiteWizard.TaskSummaryView(viewName, _TaskSettings)

                Case AllListUpdatingWizard.ResourceStrings.cbd
                    view = New SiteWizard.SiteConnectionView(viewName, _TaskSettings)
                    ' Only the CopyAndMoveFolderWfMergeDocsInSingleDoc action gets description
                    ' cbe; every other BaseActionType gets cbf.
                    If _TaskSettings.BaseActionType = BaseActionType.CopyAndMoveFolderWfMergeDocsInSingleDoc Then
                        view.Description = AllListUpdatingWizard.ResourceStrings.cbe
                    Else
                        view.Description = AllListUpdatingWizard.ResourceStrings.cbf
                    End If

                Case AllListUpdatingWizard.ResourceStrings.cbg
                    view = New SiteWizard.ItemUpdateView(viewName, _TaskSettings)
                    ' Same action test as the cbd step, here picking both texts: bxz with cbh for
                    ' that action, bxx with cbi otherwise.
                    If _TaskSettings.BaseActionType = BaseActionType.CopyAndMoveFolderWfMergeDocsInSingleDoc Then
                        view.Title = AllListUpdatingWizard.ResourceStrings.bxz
                        view.Description = AllListUpdatingWizard.ResourceStrings.cbh
                    Else
                        view.Title = AllListUpdatingWizard.ResourceStrings.bxx
                        view.Description = AllListUpdatingWizard.ResourceStrings.cbi
                    End If

                Case AllListUpdatingWizard.ResourceStrings.caw
                    ' The TaskSettings property returns the same field that the other cases read
                    ' directly.
                    view = New SiteWizard.ExportTaskPage(viewName, TaskSettings)

            End Select

            Return view
        End Function

        ''' <summary>
        ''' Runs as the current step is left, and does nothing beyond the base call unless that step
        ''' set IsDirty.
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If Me.IsDirty Then

                    Select Case MyBase.CurrentView.ViewName

                        ' Leaving cav re-runs Validate so the optional steps match
                        ' HasDocKITServices, flags caw as not loaded, resets cax and flags cay as
                        ' not loaded; the ContainsKey checks skip views never built.
                        Case AllListUpdatingWizard.ResourceStrings.cav
                            Validate()
                            If FormViewsHash.ContainsKey(AllListUpdatingWizard.ResourceStrings.caw) Then
                                CType(FormViewsHash(AllListUpdatingWizard.ResourceStrings.caw), FormView).IsLoaded = False
                            End If
                            If FormViewsHash.ContainsKey(AllListUpdatingWizard.ResourceStrings.cax) Then
                                ' The cast needs the cax view to implement IResettableView; if it
                                ' does not, the InvalidCastException is caught and logged below.
                                CType(FormViewsHash(AllListUpdatingWizard.ResourceStrings.cax), IResettableView).Reset()
                            End If

                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cay, False)

                        Case AllListUpdatingWizard.ResourceStrings.cax
                            Validate()
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cay, False)

                        ' Leaving caq flags five dependent views as not loaded; EnsureForm skips
                        ' any that were never built.
                        Case AllListUpdatingWizard.ResourceStrings.caq
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.caz, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.car, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cas, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cat, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cau, False)

                    End Select
                End If

            Catch ex As Exception
                ' Any exception from the branches above is logged with its message and not
                ' rethrown, so leaving the step goes ahead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListUpdatingWizard.ResourceStrings.cba, AllListUpdatingWizard.ResourceStrings.cbb, ex.Message)
            Finally
                ' Finally runs after success or error: IsDirty is cleared, so the next
                ' deactivation acts only if the step changes again, and the base handler always
                ' runs.
                Me.IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

#Region "Conditional Flows"

        ''' <summary>
        ''' Keeps the optional steps car, cas and cau in line with HasDocKITServices, then hands on
        ''' to the base Validate.
        ''' </summary>
        Protected Overrides Sub Validate()
            If _HasDocKITServices Then
                ' Order matters, because each insert looks for the name placed before it. Example:
                ' with HasDocKITServices set, a list holding …caq, cat… becomes …caq, car, cas,
                ' cat, cau…. If caq or cat is not in the list, the matching insert does nothing.
                InsertListItem(AllListUpdatingWizard.ResourceStrings.caq, AllListUpdatingWizard.ResourceStrings.car)
                InsertListItem(AllListUpdatingWizard.ResourceStrings.car, AllListUpdatingWizard.ResourceStrings.cas)
                InsertListItem(AllListUpdatingWizard.ResourceStrings.cat, AllListUpdatingWizard.ResourceStrings.cau)
            Else
                ' Without the services, the three names leave the list, and any views already
                ' built for them are disposed and dropped from FormViewsHash.
                RemoveFormList(AllListUpdatingWizard.ResourceStrings.car)
                RemoveFormList(AllListUpdatingWizard.ResourceStrings.cas)
                RemoveFormList(AllListUpdatingWizard.ResourceStrings.cau)
            End If
            MyBase.Validate()
        End Sub

#End Region

#End Region

#Region "Private Method"
        ''' <summary>
        ''' Sets IsLoaded only on a view that has already been built; a name with no view yet is
        ''' ignored, so callers need no check.
        ''' </summary>
        Private Sub EnsureForm(ByVal viewName As String, ByVal load As Boolean)
            If FormViewsHash.ContainsKey(viewName) Then
                CType(FormViewsHash(viewName), FormView).IsLoaded = load
            End If
        End Sub

        ''' <summary>
        ''' Puts current right after the first node equal to previous. It does nothing when current
        ''' is already listed, so repeated Validate calls add no duplicates, and nothing when
        ''' previous is absent.
        ''' </summary>
        Private Sub InsertListItem(ByVal previous As String, ByVal current As String)
            If Not ListItems.Contains(current) Then
                Dim node As LinkedListNode(Of String) = ListItems.Find(previous)
                If Not node Is Nothing Then
                    Me.ListItems.AddAfter(node, current)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the first node equal to name is removed. The view leaves FormViewsHash before
        ''' Dispose, so the cache never holds a disposed view.
        ''' </summary>
        Private Sub RemoveFormList(ByVal name As String)
            If ListItems.Contains(name) Then
                ListItems.Remove(name)
            End If
            ' this is destroy the form
            If FormViewsHash.ContainsKey(name) Then
                Dim form As FormView = CType(FormViewsHash(name), FormView)
                FormViewsHash.Remove(name)
                form.Dispose()
            End If
        End Sub

#End Region

#Region "ITaskWizardNavigator Members"
        ''' <summary>
        ''' Read by Validate each time it runs, so a change takes effect at the next Validate call.
        ''' </summary>
        Private _HasDocKITServices As Boolean
        Public Property HasDocKITServices() As Boolean Implements ITaskWizardNavigator.HasDocKITServices, Pelvera.Dockit.AllList.UIManagement.ITaskContext.HasDocKITServices
            Get
                Return Me._HasDocKITServices
            End Get
            Set(ByVal value As Boolean)
                Me._HasDocKITServices = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned for the interface callers; no logic in this class reads it.
        ''' </summary>
        Private _ConnectedList As ConnectedList
        Public Property ConnectedList() As ConnectedList Implements ITaskWizardNavigator.ConnectedList, Pelvera.Dockit.AllList.UIManagement.ITaskContext.ConnectedList
            Get
                Return Me._ConnectedList
            End Get
            Set(ByVal value As ConnectedList)
                Me._ConnectedList = value

            End Set
        End Property

#End Region

    End Class

End Namespace
