' Builds the activity log report in a wizard grid: it reads the XML activity log from disk, keeps
' the elements that IsActivityEntry accepts, and writes a total row, a blank spacer row, then one
' numbered row per entry. The filtered entries are walked twice. The first pass sums every numeric
' attribute so the total row can sit at the top, and the second formats each entry's own row while
' reporting progress. Row layout depends on TaskType, where the compact type drops the item
' count/size column, and on whether any CN or CA counts are non-zero. A missing file or an empty
' log gives a single message row, and every error is written to the error log.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard

Namespace ActivityExport
    Partial Public Class ActivityLogExporter
        Inherits AppEnvironmentHost.FormBase

        ''' <summary>
        ''' Fills the grid from the log file and always finishes the grid update in the Finally
        ''' block, even when building the report fails.
        ''' </summary>
        Private Sub GenerateReport()
            ' Declared outside the Try so the Finally block can reach it; if the cast below fails,
            ' it is still Nothing when EndGridUpdate runs.
            Dim lvwActivityLogReportGenerator As DataGridView = Nothing

            Try

                ' The grid is the content view of the wizard container; a container or view of
                ' another type throws InvalidCastException, which only the outer Catch logs.
                lvwActivityLogReportGenerator = DirectCast(DirectCast(ActivityLogReportGenerator, WizardFramework.GridContainer).ContentView, DataGridView)

                ' Columns are set up and reordered before any row is added, so the row arrays
                ' below must match that column order.
                Me.InitializeActivityLogReportsView(lvwActivityLogReportGenerator)

                AppEnvironmentHost.GridNativeHelper.ReorderColGridView(lvwActivityLogReportGenerator)

                Try

                    Dim logfilepath As String
                    ' String.Concat inserts no separator, so ActivityLogPath must already end with
                    ' one for the path to be valid.
                    logfilepath = String.Concat(ActivityLogPath, UiText.ActivityLogFileName())
                    ' A missing file is not an error; it falls through to the "no activity"
                    ' message row at the end of this If.
                    If File.Exists(logfilepath) Then

                        Dim readerSettings As New XmlReaderSettings()
                        ' Document-type declarations are skipped rather than rejected, and with no
                        ' resolver no external resource is fetched while loading.
                        readerSettings.DtdProcessing = DtdProcessing.Ignore
                        readerSettings.XmlResolver = Nothing
                        Dim x1 As XElement = Nothing
                        ' XElement.Load reads the whole tree into memory, so the Using block can
                        ' close the file before any rows are built.
                        Using reader As XmlReader = XmlReader.Create(logfilepath, readerSettings)
                            x1 = XElement.Load(reader)
                        End Using
                        ' This is a deferred LINQ query, so Count and each ToList below re-run it
                        ' and call IsActivityEntry again on every element.
                        Dim x2 = From xml In x1.Elements() Where IsActivityEntry(xml) Select xml

                        ' Running totals for the summary row, filled only by the first pass over
                        ' the entries.
                        Dim DestinationTotalItemsCount1 As Integer = 0
                        Dim DestinationTotalItemsCount2 As Integer = 0
                        Dim TotalSize As Double = 0

                        Dim strTotalSize As String = String.Empty

                        Dim TotalCreatedItem As Integer = 0
                        Dim TotalUpdatedItem As Integer = 0

                        Dim TotalDestinationItems1 As Integer = 0
                        Dim TotalDestinationItems2 As Integer = 0

                        Dim TotalwithCN As Integer = 0
                        Dim TotalwithCA As Integer = 0

                        Dim TotalSourceItems1 As Integer = 0
                        Dim TotalSourceItems2 As Integer = 0

                        Dim DestinationTotalSize As Double = 0
                        Dim strDestinationTotalSize As String = String.Empty

                        Dim TotalCheckedInItem1 As Integer = 0
                        ' An empty result (the file exists but has no accepted entries) gets the
                        ' same "no activity" message row as a missing file.
                        If x2 IsNot Nothing AndAlso x2.Count > 0 Then
                            ' index numbers the rows in the second pass only; it counts entries
                            ' whose parsing failed too, so numbering stays 1..count.
                            Dim index As Integer = 0
                            ' count is taken once and used as the denominator for the progress
                            ' percentage.
                            Dim count As Integer = x2.Count

                            For Each xe As XElement In x2.ToList()
                                ' Because each Dim has an initializer, every value resets to zero
                                ' on each iteration, so a failing entry never inherits the
                                ' previous entry's numbers.
                                Dim ItemCount1 As Integer = 0
                                Dim ItemCount2 As Integer = 0
                                Dim ItemSize As Double = 0
                                Dim strSize As String = String.Empty

                                Dim WithCWa As Integer = 0
                                Dim WithCWb As Integer = 0

                                Dim SourceItemsCount1 As Integer = 0
                                Dim SourceItemsCount2 As Integer = 0

                                Dim WithCN As Integer = 0
                                Dim WithCA As Integer = 0

                                Dim DestinationItemsCount1 As Integer = 0
                                Dim DestinationItemsCount2 As Integer = 0

                                Dim DestinationItemSize As Double = 0
                                Dim strDestinationSize As String = String.Empty

                                Dim TaskName As String = String.Empty

                                ' Attribute values are strings assigned to numeric variables
                                ' through Visual Basic's implicit conversion; a missing attribute
                                ' (Nothing.Value) or non-numeric text throws and is caught below.
                                Try
                                    TaskName = xe.Attribute(UiText.TaskNameAttribute()).Value
                                    ItemCount1 = xe.Attribute(UiText.ItemCount1Attribute()).Value
                                    ItemCount2 = xe.Attribute(UiText.ItemCount2Attribute()).Value
                                    ItemSize = xe.Attribute(UiText.ItemSizeAttribute()).Value
                                    strSize = FormatSize(ItemSize)
                                    ' Only created/updated allow an empty value, which counts as
                                    ' 0; the attribute itself must still be present, or reading
                                    ' .Value throws.
                                    WithCWa = If(String.IsNullOrEmpty(xe.Attribute(UiText.CreatedItemsAttribute()).Value), 0, Convert.ToInt32(xe.Attribute(UiText.CreatedItemsAttribute()).Value))
                                    WithCWb = If(String.IsNullOrEmpty(xe.Attribute(UiText.UpdatedItemsAttribute()).Value), 0, Convert.ToInt32(xe.Attribute(UiText.UpdatedItemsAttribute()).Value))
                                    SourceItemsCount1 = xe.Attribute(UiText.SourceCount1Attribute()).Value
                                    DestinationItemsCount1 = xe.Attribute(UiText.DestinationCount1Attribute()).Value
                                    DestinationItemSize = xe.Attribute(UiText.DestinationSizeAttribute()).Value
                                    SourceItemsCount2 = xe.Attribute(UiText.SourceCount2Attribute()).Value
                                    DestinationItemsCount2 = xe.Attribute(UiText.DestinationCount2Attribute()).Value
                                    WithCN = xe.Attribute(UiText.WithCNAttribute()).Value
                                    WithCA = xe.Attribute(UiText.WithCAAttribute()).Value
                                    strDestinationSize = FormatSize(DestinationItemSize)

                                    ' The sums come after all parsing, so an entry with any bad
                                    ' attribute adds nothing to the totals; an Integer overflow
                                    ' here, though, leaves the sums already made for this entry in
                                    ' place.
                                    DestinationTotalItemsCount1 = DestinationTotalItemsCount1 + ItemCount1
                                    DestinationTotalItemsCount2 = DestinationTotalItemsCount2 + ItemCount2
                                    TotalSize = TotalSize + ItemSize
                                    TotalCreatedItem = TotalCreatedItem + WithCWa
                                    TotalUpdatedItem = TotalUpdatedItem + WithCWb
                                    TotalDestinationItems1 = TotalDestinationItems1 + DestinationItemsCount1
                                    TotalDestinationItems2 = TotalDestinationItems2 + DestinationItemsCount2
                                    TotalSourceItems1 = TotalSourceItems1 + SourceItemsCount1
                                    TotalSourceItems2 = TotalSourceItems2 + SourceItemsCount2
                                    DestinationTotalSize = DestinationTotalSize + DestinationItemSize
                                    TotalwithCN = TotalwithCN + WithCN
                                    TotalwithCA = TotalwithCA + WithCA

                                Catch ex As Exception
                                    ' The entry is logged and skipped for the totals, but it still
                                    ' gets a row in the second pass.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ModuleName(), UiText.ActivityReportMethodName(), ex.Message)
                                End Try
                            Next
                            ' Sizes are summed as raw numbers and formatted only once here, so
                            ' rounding in FormatSize does not build up across entries.
                            strTotalSize = FormatSize(TotalSize)
                            strDestinationTotalSize = FormatSize(DestinationTotalSize)

                            ' The CN/CA wording is chosen from the totals, so the total row shows
                            ' those counts if any single entry had a non-zero value.
                            If TotalwithCN > 0 Or TotalwithCA > 0 Then
                                ' For the compact task type the array has two cells instead of
                                ' three, leaving out the item count/size column.
                                If TaskType <> UiText.CompactTaskType() Then
                                    ' The first column shows count 2 before count 1, while the
                                    ' destination and source pairs show 1 before 2; CN and CA are
                                    ' added with default ToString, not CountFormat.
                                    Me.AddTotalRow(lvwActivityLogReportGenerator, New Object() {UiText.TotalRowLabel(),
                                        DestinationTotalItemsCount2.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationTotalItemsCount1.ToString(UiText.CountFormat()) & UiText.SizeLabel() & strTotalSize,
                                        UiText.DestinationCountLabel() & TotalDestinationItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalDestinationItems2.ToString(UiText.CountFormat()) &
                                        UiText.SourceCountLabel() & TotalSourceItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalSourceItems2.ToString(UiText.CountFormat()) &
                                        UiText.CreatedUpdatedLabel() & TotalCreatedItem.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalUpdatedItem.ToString(UiText.CountFormat()) &
                                        UiText.WithCNLabel() & TotalwithCN & UiText.TotalWithCALabel() & TotalwithCA & UiText.DestinationSizeLabel() & strDestinationTotalSize})
                                Else
                                    ' Compact layout: there is no item count/size column and no
                                    ' destination size, and CompactWithCASuffix closes the text.
                                    Me.AddTotalRow(lvwActivityLogReportGenerator, New Object() {UiText.TotalRowLabel(),
                                        UiText.DestinationCountLabel() & TotalDestinationItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalDestinationItems2.ToString(UiText.CountFormat()) &
                                        UiText.SourceCountLabel() & TotalSourceItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalSourceItems2.ToString(UiText.CountFormat()) &
                                        UiText.CompactCreatedUpdatedLabel() & TotalCreatedItem.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalUpdatedItem.ToString(UiText.CountFormat()) &
                                        UiText.WithCNLabel() & TotalwithCN & UiText.TotalWithCALabel() & TotalwithCA & UiText.CompactWithCASuffix()})
                                End If
                            Else
                                ' Without CN/CA counts the text ends with the destination size,
                                ' using DestinationSizeOnlyLabel instead of the CN/CA labels.
                                If TaskType <> UiText.CompactTaskType() Then
                                    Me.AddTotalRow(lvwActivityLogReportGenerator, New Object() {UiText.TotalRowLabel(),
                                        DestinationTotalItemsCount2.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationTotalItemsCount1.ToString(UiText.CountFormat()) & UiText.SizeLabel() & strTotalSize,
                                        UiText.DestinationCountLabel() & TotalDestinationItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalDestinationItems2.ToString(UiText.CountFormat()) &
                                        UiText.SourceCountLabel() & TotalSourceItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalSourceItems2.ToString(UiText.CountFormat()) &
                                        UiText.CreatedUpdatedLabel() & TotalCreatedItem.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalUpdatedItem.ToString(UiText.CountFormat()) &
                                        UiText.DestinationSizeOnlyLabel() & strDestinationTotalSize})
                                Else
                                    ' Compact layout with no CN/CA counts: only the destination,
                                    ' source and created/updated pairs followed by
                                    ' CompactRowSuffix.
                                    Me.AddTotalRow(lvwActivityLogReportGenerator, New Object() {UiText.TotalRowLabel(),
                                        UiText.DestinationCountLabel() & TotalDestinationItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalDestinationItems2.ToString(UiText.CountFormat()) &
                                        UiText.SourceCountLabel() & TotalSourceItems1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalSourceItems2.ToString(UiText.CountFormat()) &
                                        UiText.CompactCreatedUpdatedLabel() & TotalCreatedItem.ToString(UiText.CountFormat()) & UiText.CountSeparator() & TotalUpdatedItem.ToString(UiText.CountFormat()) &
                                        UiText.CompactRowSuffix()})
                                End If
                            End If

                            ' A three-cell blank row separates the total row from the per-entry
                            ' rows.
                            Me.AddReportRow(lvwActivityLogReportGenerator, New Object() {UiText.BlankCell(), UiText.BlankCell(), UiText.BlankCell()})

                            ' The second pass parses each entry again instead of keeping results
                            ' from the first pass, so both passes must read the same attributes.
                            For Each xe As XElement In x2.ToList()

                                Dim ItemCount1 As Integer = 0
                                Dim ItemCount2 As Integer = 0
                                Dim ItemSize As Double = 0
                                Dim strSize As String = String.Empty

                                Dim WithCWa As Integer = 0
                                Dim WithCWb As Integer = 0

                                Dim SourceItemsCount1 As Integer = 0
                                Dim SourceItemsCount2 As Integer = 0
                                Dim DestinationItemsCount1 As Integer = 0

                                Dim WithCN As Integer = 0
                                Dim WithCA As Integer = 0

                                Dim DestinationItemsCount2 As Integer = 0
                                Dim DestinationItemSize As Double = 0
                                Dim strDestinationSize As String = String.Empty

                                Dim TaskName As String = String.Empty

                                ' If parsing fails partway, the values read so far are kept and
                                ' the rest stay zero, and the row below is still added.
                                Try
                                    TaskName = xe.Attribute(UiText.TaskNameAttribute()).Value
                                    ItemCount1 = xe.Attribute(UiText.ItemCount1Attribute()).Value
                                    ItemCount2 = xe.Attribute(UiText.ItemCount2Attribute()).Value
                                    ItemSize = xe.Attribute(UiText.ItemSizeAttribute()).Value
                                    ' Here CN and CA are read before the created/updated and
                                    ' source/destination values, so a later failure still shows
                                    ' this entry's CN/CA counts.
                                    WithCN = xe.Attribute(UiText.WithCNAttribute()).Value
                                    WithCA = xe.Attribute(UiText.WithCAAttribute()).Value
                                    strSize = FormatSize(ItemSize)
                                    WithCWa = If(String.IsNullOrEmpty(xe.Attribute(UiText.CreatedItemsAttribute()).Value), 0, Convert.ToInt32(xe.Attribute(UiText.CreatedItemsAttribute()).Value))
                                    WithCWb = If(String.IsNullOrEmpty(xe.Attribute(UiText.UpdatedItemsAttribute()).Value), 0, Convert.ToInt32(xe.Attribute(UiText.UpdatedItemsAttribute()).Value))
                                    SourceItemsCount1 = xe.Attribute(UiText.SourceCount1Attribute()).Value
                                    DestinationItemsCount1 = xe.Attribute(UiText.DestinationCount1Attribute()).Value
                                    DestinationItemSize = xe.Attribute(UiText.DestinationSizeAttribute()).Value
                                    SourceItemsCount2 = xe.Attribute(UiText.SourceCount2Attribute()).Value
                                    DestinationItemsCount2 = xe.Attribute(UiText.DestinationCount2Attribute()).Value
                                    strDestinationSize = FormatSize(DestinationItemSize)

                                Catch ex As Exception
                                    ' Logged only; the row for this entry is still written after
                                    ' this Try.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ModuleName(), UiText.ActivityReportMethodName(), ex.Message)
                                End Try

                                ' Incremented before the row is added, so the first entry is
                                ' numbered 1.
                                index = index + 1

                                ' Unlike the total row, each entry picks its layout from its own
                                ' CN/CA values, so rows in one report can use different layouts.
                                If WithCN > 0 Or WithCA > 0 Then
                                    If TaskType <> UiText.CompactTaskType() Then
                                        ' The per-entry label is the index in CountFormat, then
                                        ' TaskNameSeparator, then the task name (empty if parsing
                                        ' failed before it was read).
                                        Me.AddReportRow(lvwActivityLogReportGenerator, New Object() {index.ToString(UiText.CountFormat()) + UiText.TaskNameSeparator() + TaskName,
                                            ItemCount2.ToString(UiText.CountFormat()) & UiText.CountSeparator() & ItemCount1.ToString(UiText.CountFormat()) & UiText.SizeLabel() & strSize,
                                            UiText.DestinationCountLabel() & DestinationItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.SourceCountLabel() & SourceItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & SourceItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.CreatedUpdatedLabel() & WithCWa.ToString(UiText.CountFormat()) & UiText.CountSeparator() & WithCWb.ToString(UiText.CountFormat()) &
                                            UiText.WithCNLabel() & WithCN & UiText.WithCALabel() & WithCA & UiText.DestinationSizeLabel() & strDestinationSize})
                                    Else
                                        ' The compact per-entry row mirrors the compact total row
                                        ' but uses WithCALabel in place of TotalWithCALabel.
                                        Me.AddReportRow(lvwActivityLogReportGenerator, New Object() {index.ToString(UiText.CountFormat()) + UiText.TaskNameSeparator() + TaskName,
                                            UiText.DestinationCountLabel() & DestinationItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.SourceCountLabel() & SourceItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & SourceItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.CompactCreatedUpdatedLabel() & WithCWa.ToString(UiText.CountFormat()) & UiText.CountSeparator() & WithCWb.ToString(UiText.CountFormat()) &
                                            UiText.WithCNLabel() & WithCN & UiText.WithCALabel() & WithCA & UiText.CompactWithCASuffix()})
                                    End If
                                Else
                                    If TaskType <> UiText.CompactTaskType() Then
                                        ' The non-compact row without CN/CA keeps the item
                                        ' count/size column and ends with the destination size.
                                        Me.AddReportRow(lvwActivityLogReportGenerator, New Object() {index.ToString(UiText.CountFormat()) + UiText.TaskNameSeparator() + TaskName,
                                            ItemCount2.ToString(UiText.CountFormat()) & UiText.CountSeparator() & ItemCount1.ToString(UiText.CountFormat()) & UiText.SizeLabel() & strSize,
                                            UiText.DestinationCountLabel() & DestinationItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.SourceCountLabel() & SourceItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & SourceItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.CreatedUpdatedLabel() & WithCWa.ToString(UiText.CountFormat()) & UiText.CountSeparator() & WithCWb.ToString(UiText.CountFormat()) &
                                            UiText.DestinationSizeOnlyLabel() & strDestinationSize})
                                    Else
                                        Me.AddReportRow(lvwActivityLogReportGenerator, New Object() {index.ToString(UiText.CountFormat()) + UiText.TaskNameSeparator() + TaskName,
                                            UiText.DestinationCountLabel() & DestinationItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & DestinationItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.SourceCountLabel() & SourceItemsCount1.ToString(UiText.CountFormat()) & UiText.CountSeparator() & SourceItemsCount2.ToString(UiText.CountFormat()) &
                                            UiText.CompactCreatedUpdatedLabel() & WithCWa.ToString(UiText.CountFormat()) & UiText.CountSeparator() & WithCWb.ToString(UiText.CountFormat()) &
                                            UiText.CompactRowSuffix()})
                                    End If
                                End If

                                ' VB "/" is floating-point division and CInt rounds, e.g. index 1
                                ' of 3 gives 33.33 → 33 and index 2 of 3 gives 66.67 → 67; the
                                ' last entry always gives 100.
                                ProgressForm.OnProcessStatusUpdate(UiText.ProgressStatusText(), CInt(index / count * 100))
                            Next
                        Else
                            ' Reached when the file exists but the query matched no elements.
                            Me.AddMessageRow(lvwActivityLogReportGenerator, New Object() {UiText.NoActivityFoundText()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
                        End If
                    Else
                        ' Reached when the log file does not exist at the built path.
                        Me.AddMessageRow(lvwActivityLogReportGenerator, New Object() {UiText.NoActivityFoundText()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
                    End If
                Catch ex As Exception
                    ' Failures outside the per-entry Try, such as malformed XML from
                    ' XElement.Load, are logged and their message is shown as a row in the grid.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ModuleName(), UiText.ActivityReportMethodName(), ex.Message)
                    Me.AddMessageRow(lvwActivityLogReportGenerator, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
                End Try

                ' Progress is forced to 100 after the inner Try, so it completes for an empty log,
                ' a missing file or an error as well.
                ProgressForm.OnProcessStatusUpdate(UiText.ProgressStatusText(), 100)

            Catch ex As Exception
                ' Errors reaching here, such as a failed grid cast or a failure in column setup,
                ' are only logged and no message row is shown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ModuleName(), UiText.ActivityReportMethodName(), ex.Message)

            Finally
                ' These calls run on every path; when the cast failed, EndGridUpdate receives
                ' Nothing, and LockWindowUpdate is always passed a zero handle.
                AppEnvironmentHost.GridNativeHelper.EndGridUpdate(lvwActivityLogReportGenerator)
                AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(System.IntPtr.Zero)
            End Try

        End Sub

    End Class
End Namespace
