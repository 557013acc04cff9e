' Builds a read-only report in the view's grid from two XML activity files in the activity log
' folder. The detail file must be read for any report to appear, and the overall file supplies the
' per-site tables. Both files are loaded into one ActivityDataStore. The report then has a header
' taken from the single overall-history row, an optional status section chosen by the process
' result, and one numbered block per site-name row that has matching update history. Grid painting
' is suspended for the whole build and resumed in the Finally block. Errors are written to the
' log, and a read error also appears as a grid row.
Imports System.Windows.Forms
Imports System.IO
Imports App.Wizard
Imports Pelvera.DocKIT.Importing.ProcessManagement
Imports Pelvera.Utilities

Namespace ActivityExport
Partial Public Class ActivityLogView
    Inherits BaseGridForm

    ''' <summary>
    ''' Rows appear in the grid in exactly the order AddGridRow and AddLinkRow are called here, so
    ''' moving a call moves that row in the report. A failure at any point after the grid is found
    ''' leaves the rows added so far and logs the exception.
    ''' </summary>
    Private Sub LoadActivityLog2()

        Dim objDataGridView As DataGridView
        ' Set only after the detail file has been read without error. It chooses between the full
        ' report and the single SomeErrorDuringRead row. Reading only the overall file does not
        ' set it.
        Dim bDataExists As Boolean = False
        ' Declared outside the inner Try so the report sections and the Finally block can both
        ' reach it. It stays Nothing if the constructor throws.
        Dim objDtbDataset As ActivityDataStore = Nothing

        Try
            ' GridHost must be a GridHostControl whose ContentView is a DataGridView. If either
            ' cast fails, the outer Catch logs the error and no rows are added.
            objDataGridView = CType(CType(Me.GridHost, GridHostControl).ContentView, DataGridView)

            ' InitializeGrid runs before SuspendPaint. The suspend must be matched by ResumePaint
            ' in the Finally block, or the grid would stay unpainted after an exception.
            Me.InitializeGrid(objDataGridView)
            GridPaintSuspender.SuspendPaint(objDataGridView)

            Dim sOverall As String
            Dim sDetail As String

            Try
                ' The store is built with empty and false arguments. Only its DetailDataSet and
                ' OverallDataSet are used below.
                objDtbDataset = New ActivityDataStore("", "", "", Nothing, False, False, "")
                ' The file name is appended directly to ActivityLogPath, so the path must already
                ' end with a directory separator.
                sDetail = Me.ActivityLogPath & Strings2.DetailActivityFileName

                If (System.IO.File.Exists(sDetail)) Then
                    ' ReadXml loads into the store's existing DataSet. If it throws on a malformed
                    ' file, the flag is never set and the report falls through to the error row.
                    objDtbDataset.DetailDataSet.ReadXml(sDetail)
                    bDataExists = True
                End If

                sOverall = Me.ActivityLogPath & Strings2.OverallActivityFileName

                ' A missing overall file is not treated as an error. Its tables are simply not
                ' filled from disk.
                If (System.IO.File.Exists(sOverall)) Then
                    objDtbDataset.OverallDataSet.ReadXml(sOverall)
                End If

            Catch ex As Exception

                ' This inner handler logs the message, shows it as a bold row, and carries on. If
                ' the detail file loaded but the overall read failed, bDataExists is still True
                ' and the report is built from whatever the overall set holds.
                Call LogManager.GetLogger().WriteToLog(Strings2.TAB_DOCUMENT_SETTINGS, Strings2.ERR_ACTIVITY_LOG_FILE_VALIDATION, _
                                         ex.Message)

                Call AddGridRow(objDataGridView, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, _
                           DataGridViewContentAlignment.TopLeft)
            End Try

            If (bDataExists) Then

                ' Both tables are looked up by name in DetailDataSet. If a name is absent, the
                ' lookup gives Nothing and the later Rows access throws into the outer Catch.
                Dim objDataTableUpdateHistory As DataTable = objDtbDataset.DetailDataSet.Tables(Strings2.DetailUpdateHistory)
                Dim objDataTableOverallHistory As DataTable = objDtbDataset.DetailDataSet.Tables(Strings2.OverallUpdateHistory)
                Dim drOverall As DataRow = Nothing

                ' The header section needs exactly one overall row. With zero rows or several,
                ' drOverall stays Nothing and the code goes straight to the per-site section.
                If (objDataTableOverallHistory.Rows.Count = 1) Then
                    drOverall = objDataTableOverallHistory.Rows(0)
                End If

                If (Not drOverall Is Nothing) Then
                    ' These three columns are converted with no DBNull check. A null in any of
                    ' them throws an InvalidCastException, which ends the report in the outer
                    ' Catch.
                    Dim blIsSiteColumnLookup As Boolean = drOverall.Item(Strings2.IsSiteColumnLookup)
                    Dim iUserAction As Integer = drOverall.Item(Strings2.UserAction)
                    Dim bIsCreateColumn As Boolean = drOverall.Item(Strings2.IsSiteColumnCreated)
                    ' A DBNull list create type becomes an empty string. The same mapping is
                    ' applied to the server relative URL on the next line.
                    Dim sListCreateType As String = IIf(drOverall.Item(Strings2.ListCreateType) Is DBNull.Value, "", drOverall.Item(Strings2.ListCreateType))
                    Dim sServerRelativeURL As String = IIf(drOverall.Item(Strings2.ServerRelativeURL) Is DBNull.Value, "", drOverall.Item(Strings2.ServerRelativeURL))
                    ' True only for an exact match with CreateNewWebPart. For example, the empty
                    ' string produced from DBNull gives False.
                    Dim bWebCreated As Boolean = IIf(sListCreateType = Strings2.CreateNewWebPart, True, False)
                    ' A DBNull process result maps to Unknown, and Unknown suppresses the status
                    ' section further down.
                    Dim eProcessResult As MoveProcessResult = IIf(drOverall.Item(Strings2.ProcessResult) Is DBNull.Value, MoveProcessResult.Unknown, drOverall.Item(Strings2.ProcessResult))


                    ' AllLists and Perspective tasks get an extra list block, holding the server
                    ' relative URL and a blank separator, ahead of the site block. The site block
                    ' in both branches is identical.
                    If TaskType = Strings2.AllLists Or TaskType = Strings2.Perspective Then

                        Call AddGridRow(objDataGridView, New Object() {Strings2.ListName, Strings2.Version, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {"", Strings2.ServerRelativeUrlHeader, sServerRelativeURL}, False, DataGridViewContentAlignment.TopLeft, _
                                  DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {""}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {Strings2.SiteShortName, Strings2.Version, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {"", Strings2.Name, sListCreateType}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        ' In the Details text a site column lookup takes precedence over a created
                        ' web. When neither applies, the cell is empty.
                        Call AddGridRow(objDataGridView, New Object() {"", Strings2.Details, IIf(blIsSiteColumnLookup, Strings2.CreateNewWeb, IIf(bWebCreated, Strings2.CreateNewColumnInSiteColumn, ""))}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        If blIsSiteColumnLookup Then
                            ' For a site column lookup this row is a link to the settings file
                            ' under ActivityLogPath. Otherwise it is a plain row showing
                            ' AllListsPageUpdated or nothing.
                            Call AddLinkRow(objDataGridView, New Object() {"", Strings2.ActivityLogLink, String.Concat(Me.ActivityLogPath, Strings2.SettingsFileName)}, True, 2)
                        Else
                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.ActivityLogLink, IIf(bWebCreated, Strings2.AllListsPageUpdated, "")}, False, DataGridViewContentAlignment.TopLeft, _
                                      DataGridViewContentAlignment.TopLeft)
                        End If

                    Else

                        Call AddGridRow(objDataGridView, New Object() {Strings2.SiteShortName, Strings2.Version, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {"", Strings2.Name, sListCreateType}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        Call AddGridRow(objDataGridView, New Object() {"", Strings2.Details, IIf(blIsSiteColumnLookup, Strings2.CreateNewWeb, IIf(bWebCreated, Strings2.CreateNewColumnInSiteColumn, ""))}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                        If blIsSiteColumnLookup Then
                            Call AddLinkRow(objDataGridView, New Object() {"", Strings2.ActivityLogLink, String.Concat(Me.ActivityLogPath, Strings2.SettingsFileName)}, True, 2)
                        Else
                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.ActivityLogLink, IIf(bWebCreated, Strings2.AllListsPageUpdated, "")}, False, DataGridViewContentAlignment.TopLeft, _
                                      DataGridViewContentAlignment.TopLeft)
                        End If


                    End If

                    Call AddGridRow(objDataGridView, New Object() {""}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                    Call AddGridRow(objDataGridView, New Object() {Strings2.ListViewHeader, Strings2.Version, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                 DataGridViewContentAlignment.TopLeft)

                    ' ListViewSiteUrl and ListViewName are passed to the grid as raw values, so a
                    ' DBNull in either column goes into the cell unchanged.
                    Call AddGridRow(objDataGridView, New Object() {"", Strings2.ListViewSiteLabel, drOverall.Item(Strings2.ListViewSiteUrl)}, False, DataGridViewContentAlignment.TopLeft, _
                                                      DataGridViewContentAlignment.TopLeft)

                    Call AddGridRow(objDataGridView, New Object() {"", Strings2.ContentType, drOverall.Item(Strings2.ListViewName)}, False, DataGridViewContentAlignment.TopLeft, _
                                                    DataGridViewContentAlignment.TopLeft)

                    Call AddGridRow(objDataGridView, New Object() {""}, False, DataGridViewContentAlignment.TopLeft, _
                                   DataGridViewContentAlignment.TopLeft)

                    ' The status section needs a known result and a task that is neither
                    ' LabelTypeTask nor DescriptionTask. For example, Success on a DescriptionTask
                    ' shows no status.
                    If eProcessResult <> MoveProcessResult.Unknown AndAlso (Not TaskType = Strings2.LabelTypeTask And Not TaskType = Strings2.DescriptionTask) Then

                        Call AddGridRow(objDataGridView, New Object() {Strings2.Status, Strings2.Version, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                    DataGridViewContentAlignment.TopLeft)

                        Dim sResultDetail As String = ""

                        ' Success, SuccessWithError and Fail each add a result row followed by a
                        ' link to the detail activity log file. Any other result shows
                        ' ProcessStarted with no link, since Unknown has already been excluded.
                        Select Case eProcessResult

                            Case MoveProcessResult.Success

                                Call AddGridRow(objDataGridView, New Object() {"", Strings2.ResultLabel, Strings2.SuccessState}, False, DataGridViewContentAlignment.TopLeft, _
                                 DataGridViewContentAlignment.TopLeft)

                                Call AddLinkRow(objDataGridView, New Object() {"", Strings2.DetailLogLink, String.Concat(Me.ActivityLogPath, Strings2.DetailActivityLogFileName)}, True, 2)

                            Case MoveProcessResult.SuccessWithError

                                Call AddGridRow(objDataGridView, New Object() {"", Strings2.ResultLabel, Strings2.SuccessWithErrorState}, False, DataGridViewContentAlignment.TopLeft, _
                                          DataGridViewContentAlignment.TopLeft)

                                Call AddLinkRow(objDataGridView, New Object() {"", Strings2.DetailLogLink, String.Concat(Me.ActivityLogPath, Strings2.DetailActivityLogFileName)}, True, 2)

                            Case MoveProcessResult.Fail

                                Call AddGridRow(objDataGridView, New Object() {"", Strings2.ResultLabel, Strings2.FailureState}, False, DataGridViewContentAlignment.TopLeft, _
                                          DataGridViewContentAlignment.TopLeft)

                                Call AddLinkRow(objDataGridView, New Object() {"", Strings2.DetailLogLink, String.Concat(Me.ActivityLogPath, Strings2.DetailActivityLogFileName)}, True, 2)

                            Case Else
                                Call AddGridRow(objDataGridView, New Object() {"", Strings2.ResultLabel, Strings2.ProcessStarted}, False, DataGridViewContentAlignment.TopLeft, _
                                                                      DataGridViewContentAlignment.TopLeft)

                        End Select

                        Call AddGridRow(objDataGridView, New Object() {""}, False, DataGridViewContentAlignment.TopLeft, _
                                    DataGridViewContentAlignment.TopLeft)

                    End If
                End If


                ' The per-site section runs whenever the overall set exists, even when the header
                ' was skipped because there was not exactly one overall row.
                If Not objDtbDataset.OverallDataSet() Is Nothing Then

                    Dim objDataTable As DataTable = objDtbDataset.OverallDataSet().Tables(Strings2.SiteNameTable)
                    Dim iSiteRowCount As Integer = 0
                    Dim iTotalSiteRowCount As Integer = objDataTable.Rows.Count
                    ' The displayed number advances only for sites that have history rows, so
                    ' numbering stays 1, 2, 3 when a site is skipped. iSiteRowCount counts every
                    ' site so that progress reaches 100.
                    Dim iTotalDetailRowCountLoop As Integer = 1

                    ' The section header is added only when at least one site row exists.
                    If iTotalSiteRowCount > 0 Then
                        Call AddGridRow(objDataGridView, New Object() {Strings2.WebNameHeader, "", ""}, True, DataGridViewContentAlignment.TopLeft, _
                            DataGridViewContentAlignment.TopLeft)
                    End If

                    For Each objRowSiteName As DataRow In objDataTable.Rows

                        ' The filter is the IsDifferentSite prefix plus the quoted site name.
                        ' Matching rows are sorted by UpdateProcessStrartDate. When nothing
                        ' matches, Select returns an empty array and the site is skipped.
                        Dim objDataRows As DataRow() = objDataTableUpdateHistory.Select(String.Concat(Strings2.IsDifferentSite, FilterQuoter.Quote(objRowSiteName.Item(Strings2.NameColumn))), Strings2.UpdateProcessStrartDate)
                        Dim sSiteServerRelativeUrl As String = String.Empty

                        ' The first row seeds the URL, and any later row whose SubResult is not 1
                        ' replaces it. For example, rows (1, u1), (0, u2), (1, u3) leave u2. If
                        ' every row has SubResult 1, the result is u1.
                        For Each objDataRow As DataRow In objDataRows

                            If sSiteServerRelativeUrl = String.Empty Or objDataRow.Item(Strings2.SubResult) <> 1 Then
                                sSiteServerRelativeUrl = objDataRow.Item(Strings2.ServerRelativeUrlColumn)
                            End If

                        Next

                        If (objDataRows.Length > 0) Then

                            Dim dr As DataRow = objDataRows(0)

                            ' The site title cell is the running number, then Dot, then the site
                            ' name. The third site shown gets 3 as its prefix.
                            Call AddGridRow(objDataGridView, New Object() {iTotalDetailRowCountLoop & Strings2.Dot & objRowSiteName.Item(Strings2.NameColumn), "", sSiteServerRelativeUrl}, True, DataGridViewContentAlignment.TopLeft, _
                                        DataGridViewContentAlignment.TopLeft)

                            iTotalDetailRowCountLoop = iTotalDetailRowCountLoop + 1

                            Call AddGridRow(objDataGridView, New Object() {Strings2.ListNameHeader, Strings2.ListNameLabel, Strings2.VersionHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                             DataGridViewContentAlignment.TopLeft)

                            ' The four setting flags and the two dates come from the site-name
                            ' row, not from the update history rows. GetYesNoText turns each flag
                            ' into display text.
                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.FieldSettingToBeUpdate, GetYesNoText(objRowSiteName.Item(Strings2.FieldSetting))}, False, DataGridViewContentAlignment.TopLeft, _
                                             DataGridViewContentAlignment.TopLeft)

                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.ContentTypeSettingToBeUpdate, GetYesNoText(objRowSiteName.Item(Strings2.ContentTypeSetting))}, False, DataGridViewContentAlignment.TopLeft, _
                             DataGridViewContentAlignment.TopLeft)

                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.ListViewSettingToBeUpdate, GetYesNoText(objRowSiteName.Item(Strings2.ListViewSetting))}, False, DataGridViewContentAlignment.TopLeft, _
                             DataGridViewContentAlignment.TopLeft)

                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.AdvancedSettingToBeUpdate, GetYesNoText(objRowSiteName.Item(Strings2.AdvancedSetting))}, False, DataGridViewContentAlignment.TopLeft, _
                             DataGridViewContentAlignment.TopLeft)

                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.StartDateLabel, objRowSiteName.Item(Strings2.StartDate)}, False, DataGridViewContentAlignment.TopLeft, _
                             DataGridViewContentAlignment.TopLeft)

                            Call AddGridRow(objDataGridView, New Object() {"", Strings2.EndDateLabel, objRowSiteName.Item(Strings2.EndDate)}, False, DataGridViewContentAlignment.TopLeft, _
                             DataGridViewContentAlignment.TopLeft)

                            Dim dtContentType As DataTable = objDtbDataset.OverallDataSet.Tables(Strings2.ContentTypeTable)
                            ' Content types belong to a site when they match ListNameFilter plus
                            ' the quoted site name. No matches means the whole content-type block
                            ' is omitted.
                            Dim dataRowsContentType As DataRow() = dtContentType.Select(String.Concat(Strings2.ListNameFilter, FilterQuoter.Quote(objRowSiteName.Item(Strings2.NameColumn))))
                            If (dataRowsContentType.Length > 0) Then

                                Call AddGridRow(objDataGridView, New Object() {Strings2.CTNConSet, Strings2.CTNContentTypeName}, True, DataGridViewContentAlignment.TopLeft, _
                                    DataGridViewContentAlignment.TopLeft)

                                ' The conditional-setting suffix is added only to the first
                                ' content type, and then cleared. With three rows, only the first
                                ' name carries it.
                                Dim sConditionalSetting As String = Strings2.CTConditionalSetting
                                For Each dataContentType As DataRow In dataRowsContentType
                                    Call AddGridRow(objDataGridView, New Object() {"", dataContentType.Item(Strings2.NameColumn) & sConditionalSetting}, False, DataGridViewContentAlignment.TopLeft, _
                                        DataGridViewContentAlignment.TopLeft)
                                    sConditionalSetting = String.Empty
                                Next

                            End If


                            Dim dtFields As DataTable = objDtbDataset.OverallDataSet.Tables(Strings2.FieldTable)
                            Dim datarows As DataRow() = dtFields.Select(String.Concat(Strings2.ListNameFilter, FilterQuoter.Quote(objRowSiteName.Item(Strings2.NameColumn))))
                            If (datarows.Length > 0) Then

                                Call AddGridRow(objDataGridView, New Object() {Strings2.ListViewIgnoredSite, Strings2.OperationType, Strings2.ResultHeader}, True, DataGridViewContentAlignment.TopLeft, _
                                    DataGridViewContentAlignment.TopLeft)

                                ' A DBNull in IsDependent counts as independent. The value is
                                ' reassigned for every row, so one field's flag never carries over
                                ' to the next.
                                Dim bIsDependent As Boolean = False

                                For Each drField As DataRow In datarows

                                    If Not TypeOf (drField.Item(Strings2.IsDependent)) Is DBNull Then
                                        bIsDependent = Convert.ToBoolean(drField.Item(Strings2.IsDependent))
                                    Else
                                        bIsDependent = False
                                    End If

                                    ' The middle cell joins the field name, the dependent or
                                    ' independent suffix, the operation type and the result
                                    ' suffix. The last cell is GetYesNoText of OperationResult.
                                    Call AddGridRow(objDataGridView, New Object() {"", drField.Item(Strings2.NameColumn) & IIf(bIsDependent, Strings2.DependentSuffix, Strings2.IndependentSuffix) & drField.Item(Strings2.OperationTypeColumn) & Strings2.ResultSuffix, GetYesNoText(drField.Item(Strings2.OperationResult))}, False, DataGridViewContentAlignment.TopLeft, _
                                               DataGridViewContentAlignment.TopLeft)
                                Next
                            End If

                            ' A blank separator row closes each listed site.
                            Call AddGridRow(objDataGridView, New Object() {""}, False, DataGridViewContentAlignment.TopLeft, _
                                        DataGridViewContentAlignment.TopLeft)
                        End If

                        ' Progress advances for every site row, listed or skipped. The divisor is
                        ' never zero inside this loop. For example, three sites report 33, 67 and
                        ' 100, because CInt rounds 66.67 up.
                        iSiteRowCount = iSiteRowCount + 1
                        Call ProgressReporter.ReportProgress(Strings2.ProgressCaption, CInt(iSiteRowCount / iTotalSiteRowCount * 100))

                    Next

                End If
            Else
                ' This row is reached when the detail file was missing or failed to load. The
                ' overall file is then ignored.
                Call AddGridRow(objDataGridView, New Object() {Strings2.SomeErrorDuringRead}, True, DataGridViewContentAlignment.TopLeft, _
                                     DataGridViewContentAlignment.TopLeft)
            End If

            ' Progress is forced to 100 even when there were no sites or the report stopped at the
            ' error row.
            Call ProgressReporter.ReportProgress(Strings2.ProgressCaption, 100)

        Catch objex As Exception
            ' The outer handler only logs. Rows already added stay in the grid, and no error row
            ' is added here.
            Call LogManager.GetLogger().WriteToLog(Strings2.TAB_DOCUMENT_SETTINGS, Strings2.ERR_ACTIVITY_LOG_FILE_VALIDATION, _
                                        objex.Message)
        Finally
            objDtbDataset = Nothing
            ' Painting resumes on both the success and exception paths, so the rows built so far
            ' become visible.
            Call GridPaintSuspender.ResumePaint(objDataGridView)
            Call GridPaintSuspender.ResetHandle(IntPtr.Zero)
        End Try

    End Sub

End Class
End Namespace
