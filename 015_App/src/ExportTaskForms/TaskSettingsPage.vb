' Drives the export wizard by keeping one TaskSettings object that every form built here receives,
' an ordered linked list of view names and a dictionary of view forms keyed by those names.
' Initialize seeds the list with eleven names, and CreateFormView maps each name to its form.
' Validate adds or removes names depending on whether a metadata file or physical files are
' exported, and disposes the forms of removed views. When a dirty page is left,
' OnBeforeDeactiviate runs Validate for the first view and calls MarkDirty(False) on the forms of
' views that follow from the page being left. Credentials are built from the source site context's
' request manager.
Imports WizardViews
Imports Pelvera.SPListX.Exporting.Model
Imports System.Net
Imports System.Windows.Forms
Imports App.ImportOptions
Imports App.Strings
Imports RemoteSiteModel


Namespace ExportTaskForms
    ''' <summary>
    ''' Represents a controller class for export form
    ''' </summary>
    Public Class TaskSettingsPage
        Inherits FormViewBase
        Implements IExportTaskContext

        ''' <summary>
        ''' Gets or sets a task setting
        ''' </summary>
        Public Property TaskSettings() As TaskSettings Implements IExportTaskContext.TaskSettings

        Private pCredentials As ICredentials
        ''' <summary>
        ''' Must be assigned before Credential is read, since that getter dereferences Web without a
        ''' check and would throw a NullReferenceException while it is Nothing.
        ''' </summary>
        Public Overloads Property Web As SourceSiteContext Implements IExportTaskContext.Web

        ''' <summary>
        ''' A new credential object is requested from the request manager on every read rather than
        ''' being cached here.
        ''' </summary>
        Public ReadOnly Property Credential() As ICredentials Implements IExportTaskContext.Credential
            Get
                'the credential manager method for accessing sharepoint server
                Return Me.Web.RequestManager.CreateCredential()
            End Get
        End Property

        ''' <summary>
        ''' Creates a new instance of <see cref="TaskSettingsPage"/>
        ''' </summary>
        Public Sub New(ByVal customPanel As Panel, ByVal settings As TaskSettings)
            ' The panel is handed to the base class, which hosts the wizard's forms.
            MyBase.New(customPanel)
            MyBase.EnableNavigation(True)
            ' CreateFormView passes this same settings instance to every form, and Validate reads
            ' its Metadata and FileOptions, so it must not be Nothing once navigation starts.
            Me.TaskSettings = settings
        End Sub

        ''' <summary>
        ''' The order of these calls is the starting page order, and Validate uses these names as
        ''' anchors when it puts back pages it has removed. A new view needs an entry here, a case
        ''' in CreateFormView and, if it is optional, matching add and remove code in Validate.
        ''' </summary>
        Protected Overrides Sub Initialize()
            'create navigation list
            'If you add or remove any views,modify this code 
            'accordingly
            Me.Views.AddLast(StringTable.DecodeAt126562Len28())
            Me.Views.AddLast(StringTable.EncodedText21())
            Me.Views.AddLast(StringTable.EncodedText18())
            Me.Views.AddLast(StringTable.EncodedText09())
            Me.Views.AddLast(StringTable.EncodedText10())
            Me.Views.AddLast(StringTable.EncodedText11())
            Me.Views.AddLast(StringTable.EncodedText13())
            Me.Views.AddLast(StringTable.EncodedTextExtra())
            Me.Views.AddLast(StringTable.EncodedText12())
            Me.Views.AddLast(StringTable.DecodeString140())
            Me.Views.AddLast(StringTable.GetTableText018())
        End Sub

        ''' <summary>
        ''' Creates a new view for the specified view
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            ' A name with no matching case leaves form as Nothing, and Nothing is what the caller
            ' receives.
            Dim form As FormView = Nothing
            Select Case viewName
                Case StringTable.DecodeAt126562Len28()
                    form = New ExportFormView1(viewName, Me.TaskSettings)
                Case StringTable.EncodedText21()
                    form = New ExportFormView2(viewName, Me.TaskSettings)
                Case StringTable.EncodedTextExtra()
                    form = New ExportFormView3(viewName, Me.TaskSettings)
                Case StringTable.EncodedText18()
                    form = New ExportFormView4(viewName, Me.TaskSettings)
                Case StringTable.EncodedText09()
                    form = New DestinationView(viewName, Me.TaskSettings)
                Case StringTable.EncodedText10()
                    form = New ExportFormView6(viewName, Me.TaskSettings)
                Case StringTable.EncodedText13()
                    form = New CompressionOptionsPage(viewName, Me.TaskSettings)
                Case StringTable.EncodedText12()
                    form = New ExportFormView8(viewName, Me.TaskSettings)
                Case StringTable.DecodeString140()
                    form = New ArchiveView(viewName, Me.TaskSettings)
                Case StringTable.EncodedText11()
                    form = New CompressionView(viewName, Me.TaskSettings)
                Case StringTable.GetTableText018()
                    form = New ExportFormView11(viewName, Me.TaskSettings)
            End Select
            Return form
        End Function

        Protected Overrides Sub OnBeforeDeactiviate()
            ' The reset only matters when the page being left has changed something, and the cases
            ' below are matched against the name of the page being left.
            If Me.IsDirty Then
                Select Case Me.ActiveView.ViewName
                    ' Leaving the first view calls Validate first, so the view list and disposed
                    ' forms match the current settings before MarkDirty(False) is called on the
                    ' remaining forms. Forms that were never created are skipped by each
                    ' ContainsKey check.
                    Case StringTable.DecodeAt126562Len28()
                        Me.Validate()
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText21()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText21()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedTextExtra()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedTextExtra()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText13()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText13()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText18()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText18()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText16()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText16()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText09()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText09()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText10()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText10()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.EncodedText12()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedText12()), FormView).MarkDirty(False)
                        End If
                        If Me.ViewForms.ContainsKey(StringTable.DecodeString140()) Then
                            DirectCast(Me.ViewForms(StringTable.DecodeString140()), FormView).MarkDirty(False)
                        End If
                    ' Leaving this view affects only the view named by GetTableText018.
                    Case StringTable.EncodedText21()
                        If Me.ViewForms.ContainsKey(StringTable.GetTableText018()) Then
                            DirectCast(Me.ViewForms(StringTable.GetTableText018()), FormView).MarkDirty(False)
                        End If
                    ' Leaving this view affects only the view named by EncodedTextExtra.
                    Case StringTable.EncodedText09()
                        If Me.ViewForms.ContainsKey(StringTable.EncodedTextExtra()) Then
                            DirectCast(Me.ViewForms(StringTable.EncodedTextExtra()), FormView).MarkDirty(False)
                        End If
                    ' Leaving this view affects only the view named by DecodeString140.
                    Case StringTable.EncodedText18()
                        If Me.ViewForms.ContainsKey(StringTable.DecodeString140()) Then
                            DirectCast(Me.ViewForms(StringTable.DecodeString140()), FormView).MarkDirty(False)
                        End If
                End Select
            End If
            'set the dirty flag to false
            Me.IsDirty = False
            ' IsDirty is cleared even when no case matched, so the next change must set it again
            ' before any reset runs.
            MyBase.OnBeforeDeactiviate()
        End Sub

        Protected Overrides Sub Validate()

            ' The metadata branch runs before the physical-file branch because the placement of
            ' EncodedText12 further down looks for DecodeString140, which this branch may have
            ' just put back.
            If Me.TaskSettings.Metadata.CreateMetadataFile Then
                ' Each insertion is relative to an anchor name. If the anchor is missing from the
                ' list, nothing is inserted and no error is raised.
                If Not Me.Views.Contains(StringTable.EncodedText18()) Then
                    Dim node As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedText09())
                    If Not node Is Nothing Then
                        Me.Views.AddBefore(node, StringTable.EncodedText18())
                    End If

                End If
                If Not Me.Views.Contains(StringTable.DecodeString140()) Then
                    Dim node As LinkedListNode(Of String) = Me.Views.Find(StringTable.GetTableText018())
                    If Not node Is Nothing Then
                        Me.Views.AddBefore(node, StringTable.DecodeString140())
                    End If

                End If

                If Not Me.Views.Contains(StringTable.EncodedText10()) Then
                    Dim node As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedText11())
                    If Not node Is Nothing Then
                        Me.Views.AddBefore(node, StringTable.EncodedText10())
                    End If
                End If
            Else

                ' Unlike the other metadata pages, the EncodedText18 page stays in the list when
                ' the metadata file is turned off.
                If Me.Views.Contains(StringTable.DecodeString140()) Then
                    Me.Views.Remove(StringTable.DecodeString140())
                End If
                ' The form is removed from the dictionary before it is disposed, so no disposed
                ' form stays reachable under that view name.
                If Me.ViewForms.ContainsKey(StringTable.DecodeString140()) Then
                    Dim view As FormView = DirectCast(Me.ViewForms(StringTable.DecodeString140()), FormView)
                    Me.ViewForms.Remove(StringTable.DecodeString140())
                    view.Dispose()
                End If

                If Me.Views.Contains(StringTable.EncodedText10()) Then
                    Me.Views.Remove(StringTable.EncodedText10())
                End If

                If Me.ViewForms.ContainsKey(StringTable.EncodedText10()) Then
                    Dim view As FormView = DirectCast(Me.ViewForms(StringTable.EncodedText10()), FormView)
                    Me.ViewForms.Remove(StringTable.EncodedText10())
                    view.Dispose()
                End If

            End If

            ' Example starting from the initial list with both options off: DecodeString140,
            ' EncodedText10, EncodedText12, EncodedTextExtra and EncodedText13 are removed. The
            ' list is left as DecodeAt126562Len28, 21, 18, 09, 11 and GetTableText018.
            If Me.TaskSettings.FileOptions.ExportPhysicalFile Then
                If Not Me.Views.Contains(StringTable.EncodedText12()) Then
                    ' With both options back on, the metadata branch has already rebuilt 09, 10,
                    ' 11, 140 and 018. EncodedText12 therefore lands before 140, giving 11, 12,
                    ' 140, 018.
                    Dim node1 As LinkedListNode(Of String) = Me.Views.Find(StringTable.DecodeString140())
                    If node1 Is Nothing Then
                        Dim node As LinkedListNode(Of String) = Me.Views.Find(StringTable.GetTableText018())
                        If Not node Is Nothing Then
                            Me.Views.AddBefore(node, StringTable.EncodedText12())
                        End If

                    Else
                        Me.Views.AddBefore(node1, StringTable.EncodedText12())
                    End If

                End If

                If Not Me.Views.Contains(StringTable.EncodedText13()) Then
                    Dim node1 As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedText13())
                    If node1 Is Nothing Then
                        ' EncodedText13 goes directly after EncodedText11, giving 11, 13, 12, 140,
                        ' 018.
                        Dim node As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedText11())
                        If Not node Is Nothing Then
                            Me.Views.AddAfter(node, StringTable.EncodedText13())
                        End If
                    End If

                End If

                If Not Me.Views.Contains(StringTable.EncodedTextExtra()) Then
                    Dim linkNode As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedTextExtra())
                    If linkNode Is Nothing Then
                        ' This depends on EncodedText13 having been placed just above. Going after
                        ' it restores 11, 13, Extra, 12, 140, 018, which is the same order
                        ' Initialize creates.
                        Dim listNode As LinkedListNode(Of String) = Me.Views.Find(StringTable.EncodedText13())
                        If Not listNode Is Nothing Then
                            Me.Views.AddAfter(listNode, StringTable.EncodedTextExtra())
                        End If
                    End If
                End If
            Else
                ' Each of the three file pages leaves both the list and the dictionary, with its
                ' form disposed, following the same pattern as the metadata branch.
                If Me.Views.Contains(StringTable.EncodedText12()) Then
                    Me.Views.Remove(StringTable.EncodedText12())
                End If
                If Me.ViewForms.ContainsKey(StringTable.EncodedText12()) Then
                    Dim view As FormView = DirectCast(Me.ViewForms(StringTable.EncodedText12()), FormView)
                    Me.ViewForms.Remove(StringTable.EncodedText12())
                    view.Dispose()
                End If

                If Me.Views.Contains(StringTable.EncodedTextExtra()) Then
                    Me.Views.Remove(StringTable.EncodedTextExtra())
                End If
                If Me.ViewForms.ContainsKey(StringTable.EncodedTextExtra()) Then
                    Dim view As FormView = DirectCast(Me.ViewForms(StringTable.EncodedTextExtra()), FormView)
                    Me.ViewForms.Remove(StringTable.EncodedTextExtra())
                    view.Dispose()
                End If

                If Me.Views.Contains(StringTable.EncodedText13()) Then
                    Me.Views.Remove(StringTable.EncodedText13())
                End If
                If Me.ViewForms.ContainsKey(StringTable.EncodedText13()) Then
                    Dim view As FormView = DirectCast(Me.ViewForms(StringTable.EncodedText13()), FormView)
                    Me.ViewForms.Remove(StringTable.EncodedText13())
                    view.Dispose()
                End If

            End If
            ' The base validation runs only after the list has been adjusted, so it sees the final
            ' set of views.
            MyBase.Validate()

        End Sub
    End Class
End Namespace
