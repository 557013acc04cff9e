' Exports activity log records from an OLE DB data source into worksheets of a spreadsheet file,
' splitting them into sheets of at most 65535 data rows each. Both export methods open a
' connection, run a count query and a reader query, then build a DataTable whose first row holds
' column labels and fill it from the reader one chunk at a time. WriteActivitySheet flushes a full
' chunk to the file through OpenXmlManager and restores the label row, and the rows still held
' after the loop go out in one last write. ExportActivityLog also shows two category counts in two
' controls and picks its reader query from two flags.
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Management.Handlers.Manager
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.Windows.Application.Scripting

#Disable Warning IDE1006 ' Naming Styles
Namespace ActivityLogExport
Partial Public Class ActivityLogExporter
    Inherits AppUtilities.ExportJobBase

    ''' <summary>
    ''' Exports the activity log stored at ActivityLogPath plus a fixed suffix into eachXMLFile.
    ''' LoadADM and LoadLast choose one of four reader queries. Setup failures are only logged, and
    ''' the method then writes nothing. Errors while filling a chunk are logged and shown in a
    ''' message box, and the loop moves on to the next chunk.
    ''' </summary>
    Private Sub ExportActivityLog(ByVal eachXMLFile As String _
    , Optional ByVal LoadLast As Boolean = True _
    , Optional ByVal LoadADM As Boolean = True _
    , Optional ByVal LoadAPU As Boolean = True _
    , Optional ByVal LoadAU As Boolean = True)
        Dim CompName As String = ResourceStrings.cqw()
        Dim StrBuilder As System.Text.StringBuilder
        Dim ActivityConn As OleDbConnection
        Dim ActivityCmd As OleDbCommand
        Dim ActivityReader As OleDbDataReader
        Dim actdtb As DataTable
        Dim actdrw As DataRow
        Dim RecordsCount As Long = 0
        Dim commandcountrecord As OleDbCommand
        Dim fetchrecord As Integer = 0
        Dim worksheetnameval As String = ""
        Dim WorksheetName As String
        Dim ASCActivity As Long
        Dim APUActivity As Long
        ' Set True only after the count queries and the reader all succeed; it gates the export
        ' loop below.
        Dim IsCommandExecute As Boolean = False
        Try
            StrBuilder = New System.Text.StringBuilder(AppUtilities.ConnectionStrings.GenerateConnectionString(ActivityLogPath & ResourceStrings.crg(), CompName))
            ActivityConn = New OleDbConnection(StrBuilder.ToString())
            ActivityConn.Open()
            RecordsCount = 0
            ActivityCmd = New OleDbCommand
            ActivityCmd.Connection = ActivityConn
            ActivityCmd.CommandText = ResourceStrings.crh()
            ' RecordsCount from the first scalar query decides how many rows each pass reads and
            ' how the sheets are split. The reader query must return at least that many rows, or
            ' passes end early.
            RecordsCount = Convert.ToInt64(ActivityCmd.ExecuteScalar())
            ActivityCmd.CommandText = ResourceStrings.cri()
            ' The two category counts are only shown in the two controls below; they do not change
            ' what is exported.
            ASCActivity = Convert.ToInt64(ActivityCmd.ExecuteScalar())
            ActivityCmd.CommandText = ResourceStrings.crj()
            APUActivity = Convert.ToInt64(ActivityCmd.ExecuteScalar())
            KguCrZ.Text = CStr(ASCActivity) & ResourceStrings.cqa()
            cP0dxZ.Text = CStr(APUActivity) & ResourceStrings.cqb()
            ' Each of the four flag combinations picks a different reader query; with both
            ' optional flags left at their default of True the first one is used.
            If (LoadADM And LoadLast) Then
                worksheetnameval = ResourceStrings.crk()
            ElseIf (LoadADM And Not LoadLast) Then
                worksheetnameval = ResourceStrings.crl()
            ElseIf (Not LoadADM And LoadLast) Then
                worksheetnameval = ResourceStrings.crm()
            ElseIf (Not LoadADM And Not LoadLast) Then
                worksheetnameval = ResourceStrings.crn()
            End If
            commandcountrecord = New OleDbCommand(worksheetnameval, ActivityConn)
            ActivityReader = commandcountrecord.ExecuteReader()
            IsCommandExecute = True

        Catch exActive As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.cro(), _
                    ResourceStrings.crp(), _
                    ResourceStrings.cql(), exActive.Message)
        Finally
            ' ActivityReader is not handled here; it is closed in the method's last Finally,
            ' together with the connection.
            If Not ActivityCmd Is Nothing Then
                ActivityCmd.Dispose()
                ActivityCmd = Nothing
            End If
            If Not commandcountrecord Is Nothing Then
                commandcountrecord.Dispose()
                commandcountrecord = Nothing
            End If
        End Try
        ' The table's first row holds column labels rather than data. WriteActivitySheet and the
        ' Rows.Count > 1 check below both rely on row 0 being this label row.
        actdtb = New DataTable
        actdtb.Columns.Add(ResourceStrings.cqm())
        actdtb.Columns.Add(ResourceStrings.coi())
        actdtb.Columns.Add(ResourceStrings.cqn())
        actdtb.Columns.Add(ResourceStrings.com())
        actdtb.Columns.Add(ResourceStrings.coo())
        actdtb.Columns.Add(ResourceStrings.cqo())
        actdtb.Columns.Add(ResourceStrings.cos())

        actdrw = actdtb.NewRow()
        ' Four columns use their own name as label; the other three take a separate resource
        ' string as their label.
        actdrw(ResourceStrings.cqm()) = ResourceStrings.cge()
        actdrw(ResourceStrings.coi()) = ResourceStrings.coi()
        actdrw(ResourceStrings.cqn()) = ResourceStrings.cok()
        actdrw(ResourceStrings.coo()) = ResourceStrings.coo()
        actdrw(ResourceStrings.com()) = ResourceStrings.com()
        actdrw(ResourceStrings.cqo()) = ResourceStrings.coq()
        actdrw(ResourceStrings.cos()) = ResourceStrings.cos()

        actdtb.Rows.Add(actdrw)

        fetchrecord = 0
        Dim IntRecordsCount As Integer

        IntRecordsCount = CInt(RecordsCount)

        UpdateHost.CanCancel = True
        Try
        ' With RecordsCount = 150000 the passes take 65535, 65535 and 18930 rows into sheets
        ' suffixed 1, 2 and 3. With 1000, a single pass fills the sheet with no suffix. Exactly
        ' 65535 still takes the first branch, so its only sheet gets suffix 1. A zero count or
        ' failed setup skips the loop, leaving only the label row, so nothing is written.
        Do While (RecordsCount > 0 And IsCommandExecute)
            ' 65535 is the data-row limit per sheet; with the label row on top, a full sheet
            ' written from the table has 65536 rows.
            If (RecordsCount >= 65535) Then
                IntRecordsCount = 65535
                RecordsCount = RecordsCount - 65535
                ' This write runs before the pass reads its rows, so it writes the chunk read by
                ' the previous pass. The header row is put back after the table is cleared.
                If fetchrecord > 0 Then
                    WriteActivitySheet(eachXMLFile, WorksheetName, actdtb)
                End If
                fetchrecord = fetchrecord + 1
            Else
                ' The last, partial chunk bumps fetchrecord only when earlier sheets exist, so a
                ' log under 65535 rows keeps the unsuffixed name.
                IntRecordsCount = CInt(RecordsCount)
                RecordsCount = 0
                If fetchrecord > 0 Then
                    WriteActivitySheet(eachXMLFile, WorksheetName, actdtb)
                    fetchrecord = fetchrecord + 1
                End If
            End If
            ' The name set here is used by the write at the start of the next pass or after the
            ' loop, so each chunk goes to the sheet named in the pass that read it.
            WorksheetName = CStr(ResourceStrings.cot() & IIf(fetchrecord = 0, "", fetchrecord))
            UpdateHost.MarqueeStyle = True

            Dim i As Long = 0
            Dim count As Long = IntRecordsCount
            Try
                UpdateHost.CanCancel = True

                If IsCommandExecute And count > 0 And Not ActivityReader Is Nothing Then
                    ' Ends after count rows or when Read returns False, so a reader with fewer
                    ' rows than the count query reported ends the pass early while the outer loop
                    ' still runs its remaining passes.
                    Do Until i >= count OrElse Not ActivityReader.Read()
                        actdrw = actdtb.NewRow()
                        ' DBNull values become empty strings. IIf evaluates both branches, so each
                        ' column is read from the reader twice.
                        actdrw(ResourceStrings.cqm()) = IIf(ActivityReader(ResourceStrings.cge()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cge()))
                        actdrw(ResourceStrings.coi()) = IIf(ActivityReader(ResourceStrings.clx()) Is DBNull.Value, "", ActivityReader(ResourceStrings.clx()))
                        actdrw(ResourceStrings.cqn()) = IIf(ActivityReader(ResourceStrings.cqp()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cqp()))
                        actdrw(ResourceStrings.coo()) = IIf(ActivityReader(ResourceStrings.coo()) Is DBNull.Value, "", ActivityReader(ResourceStrings.coo()))
                        actdrw(ResourceStrings.com()) = IIf(ActivityReader(ResourceStrings.com()) Is DBNull.Value, "", ActivityReader(ResourceStrings.com()))
                        ' This column does not copy the source value: a non-null value becomes
                        ' _infoIcon and a null one becomes Nothing.
                        actdrw(ResourceStrings.cqo()) = IIf(ActivityReader(ResourceStrings.cqo()) Is DBNull.Value, Nothing, _infoIcon)
                        actdrw(ResourceStrings.cos()) = IIf(ActivityReader(ResourceStrings.cos()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cos()))
                        actdtb.Rows.Add(actdrw)
                        i += 1
                        ' Percentage of the chunk done, rounded by CInt. With count = 200, i = 10
                        ' gives 5 and is reported, while i = 11 gives 5.5, which rounds to even 6
                        ' and is not. In large chunks many consecutive rows round to the same
                        ' multiple of 5, and each of them reports it.
                        Dim currentAmount As Integer = CInt((i / CDbl(count) * 100))
                        If currentAmount Mod 5 = 0 Then
                            UpdateHost.OnProcessStatusUpdate(ResourceStrings.cqq(), CInt((i / CDbl(count) * 100)))
                        End If
                    Loop
                End If
                ' Runs after every pass, so progress ends at 100 even when rounding skipped it or
                ' the reader ran out early.
                UpdateHost.MarqueeStyle = False
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.cqq(), 100)
            Catch exds As Exception
                ' A failure while filling a chunk is logged and shown. The outer loop then goes on
                ' to the next pass, and the rows already added stay in the table.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.cqt(), _
                    ResourceStrings.crb(), _
                    ResourceStrings.crc(), exds.Message)
                MessageBox.Show(UpdateHost.UpdaterUI, exds.Message, ResourceStrings.crd(), _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Loop
        ' Writes the last chunk; more than one row means at least one data row beyond the labels.
        If actdtb.Rows.Count > 1 Then
            OpenXmlManager.Write(eachXMLFile, WorksheetName, actdtb)
        End If
    Catch ex As Exception
        ' Catches failures from the chunk writes and the final write, which sit outside the inner
        ' Try.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.cqt(), _
                ResourceStrings.crb(), _
                ResourceStrings.cre(), ex.Message)
        MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, ResourceStrings.crf(), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
        ' The table goes first, then the reader, and the connection last, because an open data
        ' reader needs its connection.
        If Not actdtb Is Nothing Then
            actdtb.Dispose()
            actdtb = Nothing
        End If
        StrBuilder = Nothing
        If Not ActivityReader Is Nothing Then
            If Not ActivityReader.IsClosed Then
                ActivityReader.Close()
            End If
            ActivityReader = Nothing
        End If
        If Not ActivityConn Is Nothing Then
            If Not ActivityConn.State = ConnectionState.Closed Then
                ActivityConn.Close()
            End If
            ActivityConn.Dispose()
            ActivityConn = Nothing
        End If
    End Try
    End Sub

    ''' <summary>
    ''' Same chunked export as ExportActivityLog, but it reads a different file under
    ''' ActivityLogPath with one count query and one fixed reader query, and it names sheets from
    ''' cra. It shows no category counts.
    ''' </summary>
    Private Sub ExportUnfilteredActivityLog(ByVal eachXMLFile As String _
        , Optional ByVal LoadLast As Boolean = True _
        , Optional ByVal LoadADM As Boolean = True _
        , Optional ByVal LoadAPU As Boolean = True _
        , Optional ByVal LoadAU As Boolean = True)
        Dim CompName As String = ResourceStrings.cqw()
        Dim StrBuilder As System.Text.StringBuilder
        Dim ActivityConn As OleDbConnection
        Dim ActivityCmd As OleDbCommand
        Dim ActivityReader As OleDbDataReader
        Dim actdtb As DataTable
        Dim actdrw As DataRow
        Dim RecordsCount As Long = 0
        Dim commandcountrecord As OleDbCommand
        Dim fetchrecord As Integer = 0
        Dim WorksheetName As String
        Dim IsCommandExecute As Boolean = False
        Try
            StrBuilder = New System.Text.StringBuilder(AppUtilities.ConnectionStrings.GenerateConnectionString(ActivityLogPath & ResourceStrings.cpu(), CompName))
            ActivityConn = New OleDbConnection(StrBuilder.ToString())
            ActivityConn.Open()
            RecordsCount = 0
            ActivityCmd = New OleDbCommand
            ActivityCmd.Connection = ActivityConn
            ActivityCmd.CommandText = ResourceStrings.cqx()
            RecordsCount = Convert.ToInt64(ActivityCmd.ExecuteScalar())
            ' Setup stops at the first failure, leaving IsCommandExecute False so the export loop
            ' is skipped.
            commandcountrecord = New OleDbCommand(ResourceStrings.cqy(), ActivityConn)
            ActivityReader = commandcountrecord.ExecuteReader()
            IsCommandExecute = True
        Catch exActive As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Д(), _
                    ResourceStrings.cqz(), _
                    ResourceStrings.cql(), exActive.Message)
        Finally
            If Not ActivityCmd Is Nothing Then
                ActivityCmd.Dispose()
                ActivityCmd = Nothing
            End If
            If Not commandcountrecord Is Nothing Then
                commandcountrecord.Dispose()
                commandcountrecord = Nothing
            End If
        End Try
        ' Same seven columns and label row as in ExportActivityLog, so both exports produce the
        ' same sheet layout.
        actdtb = New DataTable
        actdtb.Columns.Add(ResourceStrings.cqm())
        actdtb.Columns.Add(ResourceStrings.coi())
        actdtb.Columns.Add(ResourceStrings.cqn())
        actdtb.Columns.Add(ResourceStrings.com())
        actdtb.Columns.Add(ResourceStrings.coo())
        actdtb.Columns.Add(ResourceStrings.cqo())
        actdtb.Columns.Add(ResourceStrings.cos())

        actdrw = actdtb.NewRow()
        actdrw(ResourceStrings.cqm()) = ResourceStrings.cge()
        actdrw(ResourceStrings.coi()) = ResourceStrings.coi()
        actdrw(ResourceStrings.cqn()) = ResourceStrings.cok()
        actdrw(ResourceStrings.coo()) = ResourceStrings.coo()
        actdrw(ResourceStrings.com()) = ResourceStrings.com()
        actdrw(ResourceStrings.cqo()) = ResourceStrings.coq()
        actdrw(ResourceStrings.cos()) = ResourceStrings.cos()

        actdtb.Rows.Add(actdrw)

        fetchrecord = 0
        Dim IntRecordsCount As Integer

        IntRecordsCount = CInt(RecordsCount)

        UpdateHost.CanCancel = True
        Try
        ' With RecordsCount = 70000 the first pass takes 65535 rows for sheet 1. The second pass
        ' writes sheet 1, then takes the remaining 4465 rows for sheet 2, which is written after
        ' the loop.
        Do While (RecordsCount > 0 And IsCommandExecute)
            If (RecordsCount >= 65535) Then
                IntRecordsCount = 65535
                RecordsCount = RecordsCount - 65535
                If fetchrecord > 0 Then
                    WriteActivitySheet(eachXMLFile, WorksheetName, actdtb)
                End If
                fetchrecord = fetchrecord + 1
            Else
                IntRecordsCount = CInt(RecordsCount)
                RecordsCount = 0
                If fetchrecord > 0 Then
                    WriteActivitySheet(eachXMLFile, WorksheetName, actdtb)
                    fetchrecord = fetchrecord + 1
                End If
            End If
            WorksheetName = CStr(ResourceStrings.cra() & IIf(fetchrecord = 0, "", fetchrecord))
            UpdateHost.MarqueeStyle = True

            Dim i As Long = 0
            Dim count As Long = IntRecordsCount
            Try
                UpdateHost.CanCancel = True

                If IsCommandExecute And count > 0 And Not ActivityReader Is Nothing Then
                    ' As above, the pass ends early if the reader runs out of rows before count.
                    Do Until i >= count OrElse Not ActivityReader.Read()
                        actdrw = actdtb.NewRow()
                        actdrw(ResourceStrings.cqm()) = IIf(ActivityReader(ResourceStrings.cge()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cge()))
                        actdrw(ResourceStrings.coi()) = IIf(ActivityReader(ResourceStrings.clx()) Is DBNull.Value, "", ActivityReader(ResourceStrings.clx()))
                        actdrw(ResourceStrings.cqn()) = IIf(ActivityReader(ResourceStrings.cqp()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cqp()))
                        actdrw(ResourceStrings.coo()) = IIf(ActivityReader(ResourceStrings.coo()) Is DBNull.Value, "", ActivityReader(ResourceStrings.coo()))
                        actdrw(ResourceStrings.com()) = IIf(ActivityReader(ResourceStrings.com()) Is DBNull.Value, "", ActivityReader(ResourceStrings.com()))
                        ' A non-null source value becomes _infoIcon and a null one becomes
                        ' Nothing, as in ExportActivityLog.
                        actdrw(ResourceStrings.cqo()) = IIf(ActivityReader(ResourceStrings.cqo()) Is DBNull.Value, Nothing, _infoIcon)
                        actdrw(ResourceStrings.cos()) = IIf(ActivityReader(ResourceStrings.cos()) Is DBNull.Value, "", ActivityReader(ResourceStrings.cos()))
                        actdtb.Rows.Add(actdrw)
                        i += 1
                        Dim currentAmount As Integer = CInt((i / CDbl(count) * 100))
                        If currentAmount Mod 5 = 0 Then
                            UpdateHost.OnProcessStatusUpdate(ResourceStrings.cqq(), CInt((i / CDbl(count) * 100)))
                        End If
                    Loop
                End If
                UpdateHost.MarqueeStyle = False
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.cqq(), 100)
            Catch exds As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.cqt(), _
                    ResourceStrings.crb(), _
                    ResourceStrings.crc(), exds.Message)
                MessageBox.Show(UpdateHost.UpdaterUI, exds.Message, ResourceStrings.crd(), _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Loop
        ' A table holding only the label row means the last chunk read no data, so no sheet is
        ' written.
        If actdtb.Rows.Count > 1 Then
            OpenXmlManager.Write(eachXMLFile, WorksheetName, actdtb)
        End If
    Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.cqt(), _
                ResourceStrings.crb(), _
                ResourceStrings.cre(), ex.Message)
        MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, ResourceStrings.crf(), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
        If Not actdtb Is Nothing Then
            actdtb.Dispose()
            actdtb = Nothing
        End If
        StrBuilder = Nothing
        If Not ActivityReader Is Nothing Then
            If Not ActivityReader.IsClosed Then
                ActivityReader.Close()
            End If
            ActivityReader = Nothing
        End If
        If Not ActivityConn Is Nothing Then
            If Not ActivityConn.State = ConnectionState.Closed Then
                ActivityConn.Close()
            End If
            ActivityConn.Dispose()
            ActivityConn = Nothing
        End If
    End Try
    End Sub

    ''' <summary>
    ''' Writes the current chunk to WorksheetName in eachXMLFile, then empties the table and puts
    ''' the label row back so the next chunk starts with labels. The label values are copied from
    ''' row 0 before the write because Rows.Clear removes that row, so the table must hold at least
    ''' one row.
    ''' </summary>
    Private Sub WriteActivitySheet(ByVal eachXMLFile As String, ByVal WorksheetName As String, ByVal actdtb As DataTable)
        Dim headerValues As Object() = actdtb.Rows(0).ItemArray
        OpenXmlManager.Write(eachXMLFile, WorksheetName, actdtb)
        actdtb.Rows.Clear()
        ' Adding the saved ItemArray rebuilds the label row as the new row 0.
        actdtb.Rows.Add(headerValues)
    End Sub

End Class
End Namespace
#Enable Warning IDE1006 ' Naming Styles
