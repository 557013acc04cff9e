' A form that hosts a web browser showing a task's details and treats certain links in that page
' as commands. The two private fields are set once by the constructor and read by both methods.
' LoadTaskDetails clears the browser and fills it with one of two loaders, picked by the workspace
' prefix. When a link in the page fires Navigating, the handler matches the URL path against
' resource values, cancels the navigation and opens an import, filter, trace or merge-history
' dialog. SourceSettings in the Tasks namespace is a separate mutable holder of ten strings and
' four flags.
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Core
Imports Dialogs
Imports Export
Imports Filters
Imports Legacy
Imports Loaders
Imports Runtime2
Imports Tasks

Namespace ActivityLogViewer

    Partial Public Class TaskDetailsForm

        ''' <summary>
        ''' List name given to every ExportTask, TaskSettings read, dialog and title in this form.
        ''' Only the constructor assigns it.
        ''' </summary>
        Private mstrAllListName As String
        ''' <summary>
        ''' Workspace passed to the models and loaders. LoadTaskDetails checks its prefix against
        ''' Resources2.strHash() to choose the loader.
        ''' </summary>
        Private mstrWorkSpace As String

        ''' <summary>
        ''' The caption is set after InitializeComponent, so it replaces any caption the designer
        ''' assigned. The caption is the resource text followed directly by the list name, with no
        ''' separator added.
        ''' </summary>
        Public Sub New(ByVal strAllListName As String, ByVal strWorkSpace As String)
            InitializeComponent()

            mstrAllListName = strAllListName
            mstrWorkSpace = strWorkSpace
            Text = Resources2.strWaitDownload() & strAllListName
        End Sub

        ''' <summary>
        ''' Handles the Navigating event of the TaskDetailsBrowser control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.Windows.Forms.WebBrowserNavigatingEventArgs"/> instance containing the event data.</param>
        Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles TaskDetailsBrowser.Navigating

            ' Declared outside the Try so the Finally block can clear it. Only the content,
            ' metadata, definition and merge branches assign it.
            Dim objCurrentAllListModel As ExportTask = Nothing
            ' Assigned only by the four branches that open a FilterDialog. Each of those branches
            ' reads the settings fresh on every click.
            Dim objCurrentTaskSettings As TaskSettings = Nothing

            ' The outer Try logs any exception that no inner Try catches, such as one from
            ' building the model or reading settings, and the user sees no message. Because
            ' e.Cancel is set first in each branch, navigation stays cancelled even when a later
            ' step throws.
            Try
                ' Each branch compares the path with one or two resource values. On a match it
                ' cancels the navigation, so the page stays put and the link acts only as a
                ' command. A path that matches no branch navigates normally.
                If (e.Url.AbsolutePath = (Resources2.jsImportSourceTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportSourceTable1()))) Then
                    ' Proceed with Import Content
                    ' Show Import options 
                    e.Cancel = True

                    Dim objImportOptionsFrm As ProgressDialog
                    Dim strContentFileName As String = String.Empty

                    ' The content and definition branches pass False to this constructor. The
                    ' metadata branch passes True.
                    objImportOptionsFrm = New ProgressDialog(False)
                    objImportOptionsFrm.EnableVersionOptions(False)
                    objCurrentAllListModel = New ExportTask(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())
                    ' Template mode is switched on before the source file is chosen and read. The
                    ' merge branch does this in the opposite order.
                    objCurrentAllListModel.SetTemplateMode(True)

                    ' The content file is either the reference file or the design file, depending
                    ' on the model's IExportOptions.UseReferenceFile flag.
                    If (CType(objCurrentAllListModel, IExportOptions).UseReferenceFile()) Then
                        strContentFileName = CType(objCurrentAllListModel, IExportOptions).ReferenceFile()
                    Else
                        strContentFileName = CType(objCurrentAllListModel, IExportOptions).DesignFile()
                    End If

                    ' If the chosen file is missing, a warning names the path and no dialog opens.
                    If (File.Exists(strContentFileName)) Then
                        ' Unlike the outer Try, this inner Try shows any read or dialog error to
                        ' the user as a warning titled with the import-data text.
                        Try
                            objCurrentAllListModel.ContentFileName = strContentFileName
                            ' The sheet is read before TotalSourceCount is taken as the progress
                            ' maximum, so the count reflects the file just assigned.
                            objCurrentAllListModel.ReadContentSheetData()

                            objImportOptionsFrm.SetMaximum(objCurrentAllListModel.TotalSourceCount)
                            objImportOptionsFrm.SetAllListModel(objCurrentAllListModel)
                            objImportOptionsFrm.SetImportContent(True)
                            objImportOptionsFrm.SetSkipFormatting(True)
                            objImportOptionsFrm.SetAllListName(mstrAllListName)
                            objImportOptionsFrm.ShowDialog(Me)
                        Catch objExp As Exception
                            MessageBox.Show(objExp.Message, String.Format(Resources2.strImportDataTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                    Else
                        MessageBox.Show(String.Format(Resources2.strFileDoesNotExists(), strContentFileName), String.Format(Resources2.strImportDataTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportMetadataTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportMetadataTable1()))) Then
                    e.Cancel = True

                    Dim objImportOptionsFrm As ProgressDialog

                    objImportOptionsFrm = New ProgressDialog(True)
                    objImportOptionsFrm.EnableVersionOptions(False)
                    objCurrentAllListModel = New ExportTask(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())
                    objCurrentAllListModel.SetTemplateMode(True)

                    ' Lookup().FileName() is called again for the assignment and for the warning
                    ' text, rather than being stored once.
                    If (File.Exists(objCurrentAllListModel.Lookup().FileName())) Then
                        Try
                            objCurrentAllListModel.MetadataFileName = objCurrentAllListModel.Lookup().FileName()
                            objCurrentAllListModel.MetadataSheetName = objCurrentAllListModel.Lookup().SheetName()
                            objCurrentAllListModel.GetMetadataFileSheets()
                            objImportOptionsFrm.SetAllListModel(objCurrentAllListModel)
                            objImportOptionsFrm.SetImportContent(False)
                            objImportOptionsFrm.SetAllListName(mstrAllListName)
                            objImportOptionsFrm.SetMaximum(objCurrentAllListModel.TotalMetadataFileRowCount())
                            objImportOptionsFrm.ShowDialog(Me)
                        Catch objExp As Exception
                            MessageBox.Show(objExp.Message, String.Format(Resources2.strImportMetadataTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                    Else
                        MessageBox.Show(String.Format(Resources2.strFileDoesNotExists(), objCurrentAllListModel.Lookup().FileName()), String.Format(Resources2.strImportMetadataTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportDefinitionTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportDefinitionTable1()))) Then
                    e.Cancel = True

                    Dim objImportOptionsFrm As ProgressDialog

                    objImportOptionsFrm = New ProgressDialog(False)
                    objImportOptionsFrm.EnableVersionOptions(False)
                    objCurrentAllListModel = New ExportTask(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())
                    objCurrentAllListModel.SetTemplateMode(True)

                    If (File.Exists(objCurrentAllListModel.Definition().FileName())) Then
                        Try
                            objCurrentAllListModel.ContentFileName = objCurrentAllListModel.Definition().FileName()
                            objCurrentAllListModel.ContentSheetName = objCurrentAllListModel.Definition().SheetName()
                            objCurrentAllListModel.ReadContentSheetData()
                            objImportOptionsFrm.SetAllListModel(objCurrentAllListModel)
                            objImportOptionsFrm.SetImportContent(False)
                            objImportOptionsFrm.SetAllListName(mstrAllListName)
                            objImportOptionsFrm.SetMaximum(objCurrentAllListModel.TotalSourceCount)
                            objImportOptionsFrm.ShowDialog(Me)
                        Catch objExp As Exception
                            MessageBox.Show(objExp.Message, String.Format(Resources2.strImportDefinitionTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                    Else
                        MessageBox.Show(String.Format(Resources2.strFileDoesNotExists(), objCurrentAllListModel.Definition().FileName()), String.Format(Resources2.strImportDefinitionTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportLookupTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportLookupTable1()))) Then
                    e.Cancel = True
                    Dim objImportOptionsFrm As New FilterDialog()
                    ' Each click reads the settings again, so edits made here to the in-memory
                    ' object do not carry over to the next click.
                    objCurrentTaskSettings = TaskSettings.Read(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())

                    objCurrentTaskSettings.SetFilters(True)
                    objCurrentTaskSettings.Filter().FilterString = Resources2.strLookupFilterString()
                    objCurrentTaskSettings.Filter().Fields = Resources2.strDefaultFields()
                    objImportOptionsFrm.LoadFilterFromTaskSettings(objCurrentTaskSettings.Filter())
                    objImportOptionsFrm.SetImportLookupSheet(True)
                    objImportOptionsFrm.SetUseFilterString(True)
                    objImportOptionsFrm.SetAllListName(mstrAllListName)
                    ' True here and False in the lookup-data branch. Apart from this flag and the
                    ' filter string, the two branches are the same.
                    objImportOptionsFrm.SetImportLookupSheetName(True)
                    objImportOptionsFrm.ShowDialog(Me)
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportLookupdataTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportLookupdataTable1()))) Then
                    e.Cancel = True
                    Dim objImportOptionsFrm As New FilterDialog()
                    objCurrentTaskSettings = TaskSettings.Read(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())

                    objCurrentTaskSettings.SetFilters(True)
                    objCurrentTaskSettings.Filter().FilterString = Resources2.strLookupdataFilterString()
                    objCurrentTaskSettings.Filter().Fields = Resources2.strDefaultFields()
                    objImportOptionsFrm.LoadFilterFromTaskSettings(objCurrentTaskSettings.Filter())
                    objImportOptionsFrm.SetImportLookupSheet(True)
                    objImportOptionsFrm.SetUseFilterString(True)
                    objImportOptionsFrm.SetAllListName(mstrAllListName)
                    objImportOptionsFrm.SetImportLookupSheetName(False)
                    objImportOptionsFrm.ShowDialog(Me)
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportLookupbatchTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportLookupbatchTable1()))) Then
                    e.Cancel = True
                    Dim objImportOptionsFrm As New FilterDialog()
                    objCurrentTaskSettings = TaskSettings.Read(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())

                    objCurrentTaskSettings.SetFilters(True)
                    ' If the metadata file is missing, a warning titled with the lookup text is
                    ' shown and no dialog opens.
                    If (File.Exists(objCurrentTaskSettings.Lookup.MetadataFile)) Then
                        objCurrentTaskSettings.Lookup.FileName = objCurrentTaskSettings.Lookup.MetadataFile
                        objCurrentTaskSettings.Lookup.SheetName = objCurrentTaskSettings.Lookup.MetadataSheet
                        objImportOptionsFrm.LoadFilterFromTaskSettings(objCurrentTaskSettings.Lookup)
                        objImportOptionsFrm.SetImportLookupSheet(True)
                        objImportOptionsFrm.SetUseFilterString(False)
                        objImportOptionsFrm.SetAllListName(mstrAllListName)
                        objImportOptionsFrm.SetImportLookupSheetName(True)
                        objImportOptionsFrm.ShowDialog(Me)
                    Else
                        MessageBox.Show(String.Format(Resources2.strFileDoesNotExists(), objCurrentTaskSettings.Lookup.MetadataFile), String.Format(Resources2.strLookUpTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = (Resources2.jsImportBatchTable()) OrElse (e.Url.AbsolutePath = (Resources2.jsImportBatchTable1()))) Then
                    e.Cancel = True
                    Dim objImportOptionsFrm As New FilterDialog()
                    objCurrentTaskSettings = TaskSettings.Read(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())

                    objCurrentTaskSettings.SetFilters(True)
                    If (File.Exists(objCurrentTaskSettings.BatchOptions.BatchFileName)) Then
                        objCurrentTaskSettings.Lookup.FileName = objCurrentTaskSettings.BatchOptions.BatchFileName
                        objCurrentTaskSettings.Lookup.SheetName = objCurrentTaskSettings.BatchOptions.BatchSheetName
                        objImportOptionsFrm.LoadFilterFromTaskSettings(objCurrentTaskSettings.Lookup)
                        objImportOptionsFrm.SetImportLookupSheet(True)
                        objImportOptionsFrm.SetUseFilterString(False)
                        objImportOptionsFrm.SetAllListName(mstrAllListName)
                        objImportOptionsFrm.SetImportLookupSheetName(True)
                        objImportOptionsFrm.ShowDialog(Me)
                    Else
                        ' When the batch file is missing, the warning title uses the definition
                        ' title text, not the lookup text.
                        MessageBox.Show(String.Format(Resources2.strFileDoesNotExists(), objCurrentTaskSettings.BatchOptions.BatchFileName), String.Format(Resources2.strImportDefinitionTitleText(), mstrAllListName), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf (e.Url.AbsolutePath = (Resources2.jsShowTraceDataTable())) Then
                    e.Cancel = True
                    AboutDialog.Initialize()
                    Using objTraceDetailsFrm As New AboutDialog(String.Empty)
                        objTraceDetailsFrm.ShowDialog(Me)
                    End Using
                ElseIf (e.Url.AbsolutePath = (Resources2.jsMergeTaskHistory())) Then
                    e.Cancel = True

                    Dim strLastMergeDate As String = String.Empty
                    Dim strContentFile As String = ""

                    objCurrentAllListModel = New ExportTask(mstrAllListName, mstrWorkSpace, AppSession.CurrentUser())
                    strLastMergeDate = CType(objCurrentAllListModel, IExportOptions).LastMergeDate()
                    If (Not String.IsNullOrEmpty(strLastMergeDate)) Then
                        Dim objLastMergedDate As DateTime
                        Dim objMergeHistoryFrm As New ResultDialog()

                        objMergeHistoryFrm.SetAllListName(mstrAllListName)
                        objMergeHistoryFrm.SetSpreadSheetType(CType(objCurrentAllListModel, IExportOptions).SpreadSheetType())
                        ' The source depends on SpreadSheetType. The Excel or HTML type takes
                        ' Definition's file and sheet, the design type takes Lookup's, and any
                        ' other type falls back to the reference or design file. In every case the
                        ' content file is assigned only if it exists, so otherwise
                        ' ReadContentSheetData runs on whatever the model already held.
                        If (CType(objCurrentAllListModel, IExportOptions).SpreadSheetType() = (Resources2.strExcelFileType()) OrElse (CType(objCurrentAllListModel, IExportOptions).SpreadSheetType() = (Resources2.strHTMLFileType()))) Then
                            If (File.Exists(objCurrentAllListModel.Definition().FileName())) Then
                                objCurrentAllListModel.ContentFileName = objCurrentAllListModel.Definition().FileName()
                                objCurrentAllListModel.ContentSheetName = objCurrentAllListModel.Definition().SheetName()
                            End If
                        ElseIf (CType(objCurrentAllListModel, IExportOptions).SpreadSheetType() = (Resources2.strDesignFileType())) Then
                            If (File.Exists(objCurrentAllListModel.Lookup().FileName())) Then
                                objCurrentAllListModel.ContentFileName = objCurrentAllListModel.Lookup().FileName()
                                objCurrentAllListModel.ContentSheetName = objCurrentAllListModel.Lookup().SheetName()
                            End If
                        ElseIf (CType(objCurrentAllListModel, IExportOptions).UseReferenceFile()) Then
                            ' The reference-file and design-file cases set only the file name and
                            ' leave the content sheet name untouched.
                            strContentFile = CType(objCurrentAllListModel, IExportOptions).ReferenceFile()

                            If (File.Exists(strContentFile)) Then
                                objCurrentAllListModel.ContentFileName = strContentFile
                            End If
                        Else
                            strContentFile = CType(objCurrentAllListModel, IExportOptions).DesignFile()
                            If File.Exists(strContentFile) Then
                                objCurrentAllListModel.ContentFileName = strContentFile
                            End If

                        End If
                        ' No inner Try wraps this read, so a failure here goes to the outer
                        ' handler. It is logged, and the user sees nothing.
                        objCurrentAllListModel.ReadContentSheetData()
                        ' Here template mode is set after the sheet is read, whereas the import
                        ' branches set it before reading.
                        objCurrentAllListModel.SetTemplateMode(True)
                        objMergeHistoryFrm.SetAllListModel(objCurrentAllListModel)
                        objMergeHistoryFrm.SetSkipFormatting(True)
                        objMergeHistoryFrm.SetTitle(String.Format(Resources2.strMergeHistoryTitleText(), AppSession.CurrentUser(), mstrAllListName))
                        ' TryParse writes DateTime.MinValue to its output when parsing fails. The
                        ' next line therefore assigns Now again, so unparseable text such as "n/a"
                        ' shows the current time instead of MinValue.
                        objLastMergedDate = DateTime.Now
                        If Not DateTime.TryParse(strLastMergeDate, objLastMergedDate) Then objLastMergedDate = DateTime.Now
                        objMergeHistoryFrm.SetLastMergeDate(objLastMergedDate)
                        ' Shown without an owner, unlike the other dialogs, which receive Me.
                        objMergeHistoryFrm.ShowDialog()
                    End If
                End If
            Catch objExp As Exception
                ' Logged under the main category with an entry name specific to this handler. Only
                ' the exception message is recorded.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.strConstMainLogCategoryName(), Resources2.strConstHTMLTaskDetailsbrowserNavigatingLogEntryName(), objExp.Message)
            Finally
                ' Clears the local reference on every path, including early failures.
                objCurrentAllListModel = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Loads the task details into the browser.
        ''' </summary>
        Public Sub LoadTaskDetails()
            ' The browser is reset to the blank resource page and an empty string is written to
            ' its document, clearing earlier content before a loader fills it.
            Try
                TaskDetailsBrowser.Navigate(Resources2.strAboutBlank())
                Dim hDoc = TaskDetailsBrowser.Document
                hDoc.Write(String.Empty)

                ' CurrentDirectory is process-wide, so relative paths anywhere in the application
                ' resolve against the application path from here on, not just inside the loaders.
                System.Environment.CurrentDirectory = AppSession.CurrentApplicationPath()
                ' If the workspace is Nothing, StartsWith throws. The Catch below logs the
                ' exception, and neither loader runs.
                If (mstrWorkSpace.StartsWith(Resources2.strHash()))

                    Dim objHTMLContentProvider1 As TaskLoader
                    ' This loader takes its user from AppState.CurrentUser(), while the legacy
                    ' loader below takes it from AppSession.CurrentUser().
                    objHTMLContentProvider1 = New TaskLoader(mstrAllListName, mstrWorkSpace, TaskDetailsBrowser, AppState.CurrentUser())
                    objHTMLContentProvider1.Load()
                    ' Exit Sub stops the legacy loader from also writing to the same browser.
                    Exit Sub
                End If
                Dim objHTMLContentProvider As LegacyTaskLoader
                objHTMLContentProvider = New LegacyTaskLoader(mstrAllListName, mstrWorkSpace, TaskDetailsBrowser, AppSession.CurrentUser())
                objHTMLContentProvider.Load()

            Catch objExp As Exception
                ' A load failure is only logged, so the browser may be left blank or partly
                ' filled.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.strConstMainLogCategoryName(), Resources2.strConstInitializeTaskDetailsTabLogEntryName(), objExp.Message)
            End Try

        End Sub

    End Class

End Namespace

Namespace Tasks

    ''' <summary>
    ''' SourceSettings is a plain mutable holder with no validation. Every property reads or writes
    ''' its backing field directly, and Nothing or empty strings are kept as given.
    ''' </summary>
    Public Class SourceSettings
        Private mstrPrimaryName As String
        Private mstrThirdName As String
        Private mstrFourthName As String
        Private mstrFifthName As String
        Private mstrSourceText As String
        Private mstrSixthName As String
        Private mstrSecondaryName As String
        Private mstrSheetName As String
        Private mstrSourceAlias As String
        Private mstrSourceReference As String
        Private mblnFirstFlag As Boolean
        Private mblnSecondFlag As Boolean
        Private mblnThirdFlag As Boolean
        Private mblnFourthFlag As Boolean

        ''' <summary>
        ''' The parameter order differs from the field declaration order: secondary comes second,
        ''' then third to sixth, source text, alias, reference and sheet name. Positional callers
        ''' must follow this order. All four flags default to False when omitted.
        ''' </summary>
        Public Sub New(ByVal strPrimaryName As String, ByVal strSecondaryName As String, ByVal strThirdName As String, ByVal strFourthName As String, ByVal strFifthName As String, ByVal strSixthName As String, ByVal strSourceText As String, ByVal strSourceAlias As String, ByVal strSourceReference As String, ByVal strSheetName As String, Optional ByVal blnFirstFlag As Boolean = False, Optional ByVal blnSecondFlag As Boolean = False, Optional ByVal blnThirdFlag As Boolean = False, Optional ByVal blnFourthFlag As Boolean = False)
            mstrPrimaryName = strPrimaryName
            mstrSecondaryName = strSecondaryName
            mstrThirdName = strThirdName
            mstrFourthName = strFourthName
            mstrFifthName = strFifthName
            mstrSixthName = strSixthName
            mstrSourceText = strSourceText
            mstrSheetName = strSheetName
            mstrSourceAlias = strSourceAlias
            mstrSourceReference = strSourceReference
            mblnFirstFlag = blnFirstFlag
            mblnThirdFlag = blnThirdFlag
            mblnSecondFlag = blnSecondFlag
            mblnFourthFlag = blnFourthFlag
        End Sub

        ''' <summary>
        ''' No check or normalisation is done, so the getter returns exactly what the constructor or
        ''' the last set stored.
        ''' </summary>
        Public Property PrimaryName() As String
            Get
                Return mstrPrimaryName
            End Get
            Set(ByVal value As String)
                mstrPrimaryName = value
            End Set
        End Property

        Public Property SecondaryName() As String
            Get
                Return mstrSecondaryName
            End Get
            Set(ByVal value As String)
                mstrSecondaryName = value
            End Set
        End Property

        Public Property ThirdName() As String
            Get
                Return mstrThirdName
            End Get
            Set(ByVal value As String)
                mstrThirdName = value
            End Set
        End Property

        Public Property FourthName() As String
            Get
                Return mstrFourthName
            End Get
            Set(ByVal value As String)
                mstrFourthName = value
            End Set
        End Property

        Public Property FifthName() As String
            Get
                Return mstrFifthName
            End Get
            Set(ByVal value As String)
                mstrFifthName = value
            End Set
        End Property

        Public Property SixthName() As String
            Get
                Return mstrSixthName
            End Get
            Set(ByVal value As String)
                mstrSixthName = value
            End Set
        End Property

        Public Property SourceText() As String
            Get
                Return mstrSourceText
            End Get
            Set(ByVal value As String)
                mstrSourceText = value
            End Set
        End Property

        Public Property SourceAlias() As String
            Get
                Return mstrSourceAlias
            End Get
            Set(ByVal value As String)
                mstrSourceAlias = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of SourceAlias and SourceText. No property derives from another.
        ''' </summary>
        Public Property SourceReference() As String
            Get
                Return mstrSourceReference
            End Get
            Set(ByVal value As String)
                mstrSourceReference = value
            End Set
        End Property

        ''' <summary>
        ''' The sheet name is the last string parameter of the constructor, even though its field is
        ''' declared before the alias and reference fields.
        ''' </summary>
        Public Property SheetName() As String
            Get
                Return mstrSheetName
            End Get
            Set(ByVal value As String)
                mstrSheetName = value
            End Set
        End Property

        ''' <summary>
        ''' The flags can be given only through the trailing optional constructor parameters or set
        ''' afterwards. Nothing in this class reads them.
        ''' </summary>
        Public Property FirstFlag() As Boolean
            Get
                Return mblnFirstFlag
            End Get
            Set(ByVal value As Boolean)
                mblnFirstFlag = value
            End Set
        End Property

        Public Property SecondFlag() As Boolean
            Get
                Return mblnSecondFlag
            End Get
            Set(ByVal value As Boolean)
                mblnSecondFlag = value
            End Set
        End Property

        Public Property ThirdFlag() As Boolean
            Get
                Return mblnThirdFlag
            End Get
            Set(ByVal value As Boolean)
                mblnThirdFlag = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other flags, FourthFlag is False unless the fourteenth constructor argument or
        ''' this setter supplies True.
        ''' </summary>
        Public Property FourthFlag() As Boolean
            Get
                Return mblnFourthFlag
            End Get
            Set(ByVal value As Boolean)
                mblnFourthFlag = value
            End Set
        End Property

    End Class

End Namespace
