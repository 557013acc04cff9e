' Two wizard hosts for export tasks, one for web copy and one for bulk web work, each deriving
' from ExportViewBase and implementing IExportTaskHost. Initialize fills the PageOrder linked list
' with view names from Strings2, and CreateFormView turns a name into a page, handing each page
' the settings given to the constructor. When a dirty page is left, OnBeforeDeactiviate clears
' IsLoaded on pages that depend on it, then resets IsDirty and calls the base. The bulk host also
' reshapes part of its page order in Validate from its bulk settings, removing and disposing pages
' or inserting them after an anchor page.
#Region " Imports "

Imports WizardViews
Imports ExportWizard
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica
Imports ActivityLogExport

#End Region

Namespace App.ExportTasks

    Partial Public Class WebCopyTaskView
        Inherits ExportViewBase
        Implements IExportTaskHost

#Region " Constructors "

        ''' <summary>
        ''' Stores the settings that every page built by CreateFormView receives; the base
        ''' constructor gets the panel that hosts the pages.
        ''' </summary>
        Public Sub New(ByVal containerControl As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerControl)
            Me.SetFirstLoad(True)
            Me.m_taskSettings = settings
        End Sub

#End Region

#Region " Properties "

        Public Property TaskSettings As TaskSettings Implements IExportTaskHost.TaskSettings
            Get
                Return m_taskSettings
            End Get
            Set(ByVal value As TaskSettings)
                m_taskSettings = value
            End Set
        End Property

        ''' <summary>
        ''' SourceWeb and DestinationWeb wrap the base SourceSiteConnection and
        ''' DestinationSiteConnection, so the credential properties below read whatever connection
        ''' was last assigned here.
        ''' </summary>
        Public Property SourceWeb As SiteConnection
            Get
                Return SourceSiteConnection
            End Get
            Set(ByVal value As SiteConnection)
                SourceSiteConnection = value
            End Set
        End Property

        Public Property DestinationWeb As SiteConnection
            Get
                Return DestinationSiteConnection
            End Get
            Set(ByVal value As SiteConnection)
                DestinationSiteConnection = value
            End Set
        End Property

        ''' <summary>
        ''' Fetched from the connection's RequestManager on every read, with nothing cached here;
        ''' SourceSiteConnection must be set before this is read, or the member access fails with a
        ''' NullReferenceException.
        ''' </summary>
        Public ReadOnly Property SourceCredential As System.Net.ICredentials Implements IExportTaskHost.SourceCredential
            Get
                Return SourceSiteConnection.RequestManager.GetCredentials()
            End Get
        End Property

        ''' <summary>
        ''' Same as SourceCredential, but read from DestinationSiteConnection, which must likewise
        ''' be set first.
        ''' </summary>
        Public ReadOnly Property DestinationCredential As System.Net.ICredentials Implements IExportTaskHost.DestinationCredential
            Get
                Return DestinationSiteConnection.RequestManager.GetCredentials()
            End Get
        End Property

        Public Property HasXPlicaServices As Boolean Implements IExportTaskHost.HasXPlicaServices
            Get
                Return m_hasXPlicaServices
            End Get
            Set(ByVal value As Boolean)
                m_hasXPlicaServices = value
            End Set
        End Property

        Public Property HasSourceXPlicaServices As Boolean Implements IExportTaskHost.HasSourceXPlicaServices
            Get
                Return m_hasSourceXPlicaServices
            End Get
            Set(ByVal value As Boolean)
                m_hasSourceXPlicaServices = value
            End Set
        End Property

#End Region

#Region " Overrides "

        Protected Overrides Sub Initialize()

            ' Populates views to be activated
            PageOrder.AddLast(Strings2.hba())
            ' Every view name added here has a matching Case in CreateFormView, so each entry in
            ' the order can be built into a page.
            PageOrder.AddLast(Strings2.hbn())
            PageOrder.AddLast(Strings2.hbm())
            PageOrder.AddLast(Strings2.hbf())
            PageOrder.AddLast(Strings2.gwm())
            PageOrder.AddLast(Strings2.hav())
            PageOrder.AddLast(Strings2.haw())
            PageOrder.AddLast(Strings2.hau())
            PageOrder.AddLast(Strings2.hbb())
            PageOrder.AddLast(Strings2.has())
            PageOrder.AddLast(Strings2.hat())
            PageOrder.AddLast(Strings2.hax())
            PageOrder.AddLast(Strings2.hbd())
            PageOrder.AddLast(Strings2.fyc())

        End Sub

        ''' <summary>
        ''' Maps a view name to a new page. Case expressions are evaluated in order and the first
        ''' equal one wins; a name that matches no Case returns Nothing.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As WizardPageBase

            Dim view As WizardPageBase = Nothing

            Select Case viewName

                Case Strings2.hba()

                    view = New ExportViewDh(viewName, Me.m_taskSettings)

                Case Strings2.hbn()

                    view = New WebCopySitePage(viewName, Me.m_taskSettings)

                Case Strings2.hbm()

                    view = New BatchFileStepPage(viewName, Me.m_taskSettings)

                Case Strings2.gwm()

                    view = New ExportVersionPage(viewName, Me.m_taskSettings)

                Case Strings2.hbb()

                    view = New SharePointViewsPage(viewName, Me.m_taskSettings)

                Case Strings2.hav()

                    view = New SharePointColumnsPage(viewName, Me.m_taskSettings)

                Case Strings2.hau()

                    view = New MetadataLookupPage(viewName, Me.m_taskSettings)

                Case Strings2.hbc()

                    view = New DateImportPage(viewName, Me.m_taskSettings)

                Case Strings2.haw()

                    view = New MappingTemplatesPage(viewName, Me.m_taskSettings)

                Case Strings2.gsp()

                    view = New ContentTypeWizardPage(viewName, Me.m_taskSettings)

                Case Strings2.hat()

                    view = New ExportViewBmpzuz(viewName, Me.m_taskSettings)

                Case Strings2.hax()

                    view = New ItemOptionsPage(viewName, Me.m_taskSettings)

                Case Strings2.has()

                    ' This is the only page built with an extra argument, True, passed to
                    ' PermissionsPage.
                    view = New PermissionsPage(viewName, Me.m_taskSettings, True)

                Case Strings2.gqh()

                    view = New VersioningPage(viewName, Me.m_taskSettings)

                Case Strings2.hbd()

                    view = New MigrationRulesPage(viewName, Me.m_taskSettings)

                Case Strings2.hbe()

                    view = New TaskRunView(viewName, Me.m_taskSettings)

                Case Strings2.fyc()

                    view = New AuthenticationSchedulePage(viewName, Me.m_taskSettings)

                Case Strings2.hbf()

                    view = New SharePointOptionsPage(viewName, Me.m_taskSettings)

            End Select

            Return view

        End Function

        Protected Overrides Sub OnBeforeDeactiviate()

            Try

                ' Nothing is disabled unless the page being left was changed.
                If Me.IsDirty Then

                    Select Case DisplayedView.ViewName

                        ' A changed hau page marks hav, haw, hat and hax as not loaded.
                        ' SetViewEnabled skips any of them that has not been created yet.
                        Case Strings2.hau()

                            Me.SetViewEnabled(Strings2.hav(), False)
                            Me.SetViewEnabled(Strings2.haw(), False)
                            Me.SetViewEnabled(Strings2.hat(), False)
                            Me.SetViewEnabled(Strings2.hax(), False)

                        Case Strings2.hbm()

                            Me.SetViewEnabled(Strings2.fyc(), False)

                        Case Strings2.gwm()

                            Me.SetViewEnabled(Strings2.hat(), False)

                    End Select

                End If

            Catch ex As Exception

                ' Only the exception message is logged. The exception is not rethrown, so
                ' execution goes on into Finally and the base call.
                Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.hay(), Strings2.haz(), ex.Message)

            Finally

                ' Runs even after a failure, so each call clears the dirty flag and reaches the
                ' base deactivation.
                Me.IsDirty = False

                MyBase.OnBeforeDeactiviate()

            End Try

        End Sub

        ''' <summary>
        ''' Adds nothing to the base validation; this host does not reshape its page order here.
        ''' </summary>
        Protected Overrides Sub Validate()

            MyBase.Validate()

        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Only pages already created and held in CreatedPages are touched. A name
        ''' that was never created or has been removed is ignored.
        ''' </summary>
        Private Sub SetViewEnabled(ByVal name As String, ByVal isEnabled As Boolean)

            If Me.CreatedPages.ContainsKey(name) Then

                CType(Me.CreatedPages(name), WizardPageBase).IsLoaded = isEnabled

            End If

        End Sub

        ''' <summary>
        ''' Inserts nextName directly after the first node equal to name. Nothing happens if
        ''' nextName is already in PageOrder, which keeps each name unique, or if name is absent.
        ''' </summary>
        Private Sub InsertViewAfter(ByVal name As String, ByVal nextName As String)

            If Not PageOrder.Contains(nextName) Then

                Dim nextNode As LinkedListNode(Of String) = PageOrder.Find(name)

                If nextNode IsNot Nothing Then

                    PageOrder.AddAfter(nextNode, nextName)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Drops the page from the order and from CreatedPages before disposing it,
        ''' so the disposed instance can no longer be reached by name. Either step is skipped if the
        ''' name is absent.
        ''' </summary>
        Private Sub RemoveView(ByVal name As String)

            If PageOrder.Contains(name) Then

                PageOrder.Remove(name)

            End If

            If Me.CreatedPages.ContainsKey(name) Then

                Dim view As WizardPageBase = Me.CreatedPages(name)
                Me.CreatedPages.Remove(name)
                view.Dispose()

            End If

        End Sub

#End Region

#Region " Memebers "

        ''' <summary>
        ''' Set by the constructor and the TaskSettings property; CreateFormView passes it to each
        ''' page.
        ''' </summary>
        Private m_taskSettings As TaskSettings
        Private m_credential As System.Net.ICredentials
        Private m_hasXPlicaServices As Boolean
        Private m_hasSourceXPlicaServices As Boolean

#End Region

    End Class

    Partial Public Class BulkWebTaskView
        Inherits ExportViewBase
        Implements IExportTaskHost

#Region " Constructors "

        ''' <summary>
        ''' Same setup as WebCopyTaskView. Here the settings are also read by Initialize and
        ''' Validate to shape the page order.
        ''' </summary>
        Public Sub New(ByVal containerControl As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerControl)
            Me.SetFirstLoad(True)
            Me.m_taskSettings = settings
        End Sub

#End Region

#Region " Properties "

        Public Property TaskSettings As TaskSettings Implements IExportTaskHost.TaskSettings
            Get
                Return m_taskSettings
            End Get
            Set(ByVal value As TaskSettings)
                m_taskSettings = value
            End Set
        End Property

        Public Property SourceWeb As SiteConnection
            Get
                Return SourceSiteConnection
            End Get
            Set(ByVal value As SiteConnection)
                SourceSiteConnection = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the web copy host, the destination maps to the base TargetSiteConnection, which
        ''' DestinationCredential also reads.
        ''' </summary>
        Public Property DestinationWeb As SiteConnection
            Get
                Return TargetSiteConnection
            End Get
            Set(ByVal value As SiteConnection)
                TargetSiteConnection = value
            End Set
        End Property

        Public ReadOnly Property SourceCredential As System.Net.ICredentials Implements IExportTaskHost.SourceCredential
            Get
                Return SourceSiteConnection.RequestManager.GetCredentials()
            End Get
        End Property

        Public ReadOnly Property DestinationCredential As System.Net.ICredentials Implements IExportTaskHost.DestinationCredential
            Get
                Return TargetSiteConnection.RequestManager.GetCredentials()
            End Get
        End Property

        Public Property HasXPlicaServices As Boolean Implements IExportTaskHost.HasXPlicaServices
            Get
                Return m_hasXPlicaServices
            End Get
            Set(ByVal value As Boolean)
                m_hasXPlicaServices = value
            End Set
        End Property

        Public Property HasSourceXPlicaServices As Boolean Implements IExportTaskHost.HasSourceXPlicaServices
            Get
                Return m_hasSourceXPlicaServices
            End Get
            Set(ByVal value As Boolean)
                m_hasSourceXPlicaServices = value
            End Set
        End Property

#End Region

#Region " Overrides "

        Protected Overrides Sub Initialize()

            ' Populates views to be activated
            PageOrder.AddLast(Strings2.hba())
            ' hba, hbp, hbh and fyc are always added; the pages inside the If below depend on the
            ' settings.
            PageOrder.AddLast(Strings2.hbp())

            ' hbo, hbk, hbg and hbj can only be added when the retry option is anything other than
            ' No.
            If Me.m_taskSettings.retry.[option] <> RetrySettings.retry.No Then

                PageOrder.AddLast(Strings2.hbo())

                ' GetTaskType is tested with Contains, so any task type string holding ftn skips
                ' the hbk page.
                If Not Me.m_taskSettings.GetTaskType().Contains(Strings2.ftn()) Then

                    PageOrder.AddLast(Strings2.hbk())

                End If

                PageOrder.AddLast(Strings2.hbg())

                ' With ftm in the task type, hbj follows hbg. For example, retry not No, a type
                ' holding ftm but not ftn, and neither gvc nor gvd gives hba, hbp, hbo, hbk, hbg,
                ' hbj, hbh, fyc.
                If Me.m_taskSettings.GetTaskType().Contains(Strings2.ftm()) Then

                    PageOrder.AddLast(Strings2.hbj())

                End If

            End If

            PageOrder.AddLast(Strings2.hbh())

            ' Or does not short-circuit, so GetTaskType is called twice even when the first test
            ' already matches; either substring appends hbl and then hbi.
            If Me.m_taskSettings.GetTaskType().Contains(Strings2.gvc()) Or Me.m_taskSettings.GetTaskType().Contains(Strings2.gvd()) Then

                PageOrder.AddLast(Strings2.hbl())
                PageOrder.AddLast(Strings2.hbi())

            End If

            PageOrder.AddLast(Strings2.fyc())

        End Sub

        ''' <summary>
        ''' The Case list covers every name that Initialize or Validate can put into PageOrder.
        ''' Unmatched names return Nothing, and the first equal Case wins.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As WizardPageBase

            Dim view As WizardPageBase = Nothing

            Select Case viewName

                Case Strings2.hba()

                    view = New ExportViewDh(viewName, Me.m_taskSettings)

                Case Strings2.hbn()

                    view = New WebCopySitePage(viewName, Me.m_taskSettings)

                Case Strings2.hbg()

                    view = New BulkExportVersionPage(viewName, Me.m_taskSettings)

                Case Strings2.hbh()

                    view = New Pelvera.XPlica.UIManagement.Wizards.Views.BulkImportUserInfo(viewName, Me.m_taskSettings)

                Case Strings2.hbo()

                    view = New BatchFileStepPage(viewName, Me.m_taskSettings)

                Case Strings2.hbl()

                    view = New BulkExportSecurityPage(viewName, Me.m_taskSettings)

                Case Strings2.hbp()

                    view = New SiteCredentialsPage(viewName, Me.m_taskSettings)

                Case Strings2.hbj()

                    view = New BulkImportPage(viewName, Me.m_taskSettings)

                Case Strings2.hbi()

                    view = New WebPartsPage(viewName, Me.m_taskSettings)

                Case Strings2.hbk()

                    view = New Pelvera.XPlica.UIManagement.Wizards.Views.BulkGeneralSettingsView(viewName, Me.m_taskSettings)

                Case Strings2.hat()

                    view = New ExportViewBmpzuz(viewName, Me.m_taskSettings)

                Case Strings2.hax()

                    view = New ItemOptionsPage(viewName, Me.m_taskSettings)

                Case Strings2.gqh()

                    view = New VersioningPage(viewName, Me.m_taskSettings)

                Case Strings2.hbd()

                    view = New MigrationRulesPage(viewName, Me.m_taskSettings)

                Case Strings2.fyc()

                    view = New AuthenticationSchedulePage(viewName, Me.m_taskSettings)

            End Select

            Return view

        End Function

        Protected Overrides Sub OnBeforeDeactiviate()

            Try

                If Me.IsDirty Then

                    Select Case DisplayedView.ViewName

                        ' Leaving a changed hbk page reshapes the order through Validate first.
                        ' Pages it removed are gone from CreatedPages, so the SetViewEnabled calls
                        ' that follow skip them and clear IsLoaded only on pages that still exist.
                        Case Strings2.hbk()

                            Me.Validate()

                            Me.SetViewEnabled(Strings2.hbg(), False)
                            Me.SetViewEnabled(Strings2.hbh(), False)
                            Me.SetViewEnabled(Strings2.hbi(), False)
                            Me.SetViewEnabled(Strings2.hbj(), False)

                        Case Strings2.hbm()

                            Me.SetViewEnabled(Strings2.fyc(), False)

                        Case Strings2.gwm()

                            Me.SetViewEnabled(Strings2.hat(), False)

                    End Select

                End If

            Catch ex As Exception

                ' Failures, including ones raised inside Validate, are logged by message only and
                ' not rethrown.
                Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.hay(), Strings2.haz(), ex.Message)

            Finally

                Me.IsDirty = False

                MyBase.OnBeforeDeactiviate()

            End Try

        End Sub

        Protected Overrides Sub Validate()

            ' This is an exact comparison, unlike the Contains tests in Initialize, so a type that
            ' merely contains ftn still has its order reshaped.
            If Me.m_taskSettings.GetTaskType() <> Strings2.ftn() Then

                ' Specify drops hbg, hbh, hbi and hbj from the order and disposes any instance
                ' already built; any other option puts them back after hbk.
                If Me.m_taskSettings.BulkGeneralSettings.[option] = BulkGeneralSettings.IncludeDescendants.Specify Then

                    ' hbl is not removed here, so it stays in PageOrder if Initialize added it.
                    Me.RemoveView(Strings2.hbg())
                    Me.RemoveView(Strings2.hbh())
                    Me.RemoveView(Strings2.hbi())
                    Me.RemoveView(Strings2.hbj())

                Else

                    ' Repeated calls add no duplicates, because InsertViewAfter ignores names
                    ' already present. If hbk is not in PageOrder, as when the retry option is No,
                    ' hbg is not inserted, and every later insert anchored on hbg does nothing.
                    Me.InsertViewAfter(Strings2.hbk(), Strings2.hbg())

                    If Me.m_taskSettings.GetTaskType().Contains(Strings2.ftm()) Then

                        ' Worked case: a Specify pass leaves hba, hbp, hbo, hbk, fyc. Picking
                        ' another option with ftm in the type then yields hba, hbp, hbo, hbk, hbg,
                        ' hbj, hbh, fyc.
                        Me.InsertViewAfter(Strings2.hbg(), Strings2.hbj())
                        Me.InsertViewAfter(Strings2.hbj(), Strings2.hbh())

                    Else

                        ' Without ftm the chain is hbg, hbh, hbl, hbi. If hbl already sits
                        ' elsewhere from Initialize it is not moved, and hbi is placed right after
                        ' that existing hbl.
                        Me.InsertViewAfter(Strings2.hbg(), Strings2.hbh())
                        Me.InsertViewAfter(Strings2.hbh(), Strings2.hbl())
                        Me.InsertViewAfter(Strings2.hbl(), Strings2.hbi())

                    End If

                End If

            End If

            ' Base validation runs after any reshaping, and also when the type is exactly ftn.
            MyBase.Validate()

        End Sub


#End Region

#Region " Methods "

        ''' <summary>
        ''' Only pages already created and held in CreatedPages are touched. Names
        ''' never created or already removed are ignored.
        ''' </summary>
        Private Sub SetViewEnabled(ByVal name As String, ByVal isEnabled As Boolean)

            If Me.CreatedPages.ContainsKey(name) Then

                CType(Me.CreatedPages(name), WizardPageBase).IsLoaded = isEnabled

            End If

        End Sub

        ''' <summary>
        ''' Same rule as in WebCopyTaskView: nothing happens when nextName is already present or
        ''' name is missing.
        ''' </summary>
        Private Sub InsertViewAfter(ByVal name As String, ByVal nextName As String)

            If Not PageOrder.Contains(nextName) Then

                Dim nextNode As LinkedListNode(Of String) = PageOrder.Find(name)

                If nextNode IsNot Nothing Then

                    PageOrder.AddAfter(nextNode, nextName)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Drops the page from the order and from CreatedPages before disposing it,
        ''' so the disposed instance can no longer be reached by name. Either step is skipped if the
        ''' name is absent.
        ''' </summary>
        Private Sub RemoveView(ByVal name As String)

            If PageOrder.Contains(name) Then

                PageOrder.Remove(name)

            End If

            If Me.CreatedPages.ContainsKey(name) Then

                Dim view As WizardPageBase = Me.CreatedPages(name)
                Me.CreatedPages.Remove(name)
                view.Dispose()

            End If

        End Sub

#End Region

#Region " Memebers "

        ''' <summary>
        ''' Read by Initialize, CreateFormView and Validate. Validate reads BulkGeneralSettings from
        ''' it, so the reshaped order reflects its value at the moment Validate runs.
        ''' </summary>
        Private m_taskSettings As TaskSettings
        Private m_credential As System.Net.ICredentials
        Private m_hasXPlicaServices As Boolean
        Private m_hasSourceXPlicaServices As Boolean

#End Region

    End Class

End Namespace
