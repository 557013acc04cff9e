' Fills an activity-log report from an OleDb database. PopulateReport opens a connection and reads
' five scalar counts, then fills the four count labels with them. It builds a query from the four
' level flags, opens a data reader on it, and streams the rows into the ReportWriter while
' updating ReportHost's progress display. The writer is given the first count, prepared, fed rows
' (page by page between OnBeginPage and OnEndPage when it is an IPageAwareSink) and ended with
' OnEnd. CreateInfoIcon draws a small-icon-sized copy of the system information icon, and
' DestroyIcon frees the native handle that copy was taken from.
Imports System.Data.OleDb
Imports Contracts
Imports Logging
Imports ExportTemplateWizard

Namespace ActivityLogReports
Partial Public Class ActivityLogReport
    Inherits ReportBase

    ''' <summary>
    ''' Runs in two phases. Any exception during setup is only logged, so connected stays False. The
    ''' second phase then writes one placeholder row instead of data, so the writer still gets
    ''' OnPrepare, TotalRowCount and OnEnd. The reader and connection outlive the first Try and are
    ''' closed only in the final Finally.
    ''' </summary>
    Private Sub PopulateReport(ByVal e As ReportWriter, Optional ByVal isErrorLog As Boolean = True, Optional ByVal isWarningLog As Boolean = True, Optional ByVal isinformationLog As Boolean = True, Optional ByVal isDebugLog As Boolean = True)

        Dim conn As OleDbConnection = Nothing
        Dim reader As OleDbDataReader = Nothing
        Dim cmd As OleDbCommand = Nothing
        ' Stays 0 if the count query fails, which sends the second phase to the placeholder row
        ' and sets TotalRowCount to 0.
        Dim noOfRecords As Long = 0
        Dim command As OleDbCommand = Nothing

        Dim connected As Boolean = False

        Dim connectionKey As String = ReportStrings.gsy()
        Dim logpath As String = ""

        Try
            'Open the Database connection.
            Dim builder As New System.Text.StringBuilder(ConnectionStringBuilder.Build(ActivityLogPath & ReportStrings.grx(), connectionKey))
            conn = New OleDbConnection(builder.ToString())
            conn.Open()

            noOfRecords = 0

            'Get the Record count.
            command = New OleDbCommand
            command.Connection = conn
            command.CommandText = ReportStrings.gsz()
            noOfRecords = Convert.ToInt64(command.ExecuteScalar)

            command.CommandText = ReportStrings.gta()
            Dim InfoLogsCounts As Int64 = Convert.ToInt64(command.ExecuteScalar)
            command.CommandText = ReportStrings.gtb()
            Dim WarningLogsCounts As Int64 = Convert.ToInt64(command.ExecuteScalar)
            command.CommandText = ReportStrings.hjd()
            Dim ErrorLogsCounts As Int64 = Convert.ToInt64(command.ExecuteScalar)
            command.CommandText = ReportStrings.gtd()
            Dim DebugLogsCount As Int64 = Convert.ToInt64(command.ExecuteScalar)

            ' Each label shows its count followed by a suffix string, e.g. 12 plus the suffix.
            lblinfoCount.Text = InfoLogsCounts & ReportStrings.gsq()
            lblErrorCount.Text = ErrorLogsCounts & ReportStrings.gte()
            lblWarningCount.Text = WarningLogsCounts & ReportStrings.gsr()
            lblDebugCount.Text = DebugLogsCount & ReportStrings.gtf()

            Dim warningChk As String = String.Empty
            Dim errorChk As String = String.Empty
            Dim infoChk As String = String.Empty
            Dim debugChk As String = String.Empty

            ' An unchecked level leaves its clause empty, which the IsNullOrEmpty tests below
            ' skip. With only isErrorLog and isDebugLog True, the query is the base text,
            ' separator, error clause, separator, debug clause; with all four False it is the base
            ' text alone.
            If isWarningLog Then
                warningChk = ReportStrings.gtg()
            Else
                warningChk = ""
            End If
            If isErrorLog Then
                errorChk = ReportStrings.gth()
            Else
                errorChk = ""
            End If
            If isinformationLog Then
                infoChk = ReportStrings.hje()
            Else
                infoChk = ""
            End If
            If isDebugLog Then
                debugChk = ReportStrings.gtj()
            Else
                debugChk = ""
            End If

            logpath = ReportStrings.gtk()
            If Not String.IsNullOrEmpty(warningChk) Then
                logpath = logpath & ReportStrings.gtl() & warningChk
            End If
            If Not String.IsNullOrEmpty(errorChk) Then
                logpath = logpath & ReportStrings.gtl() & errorChk
            End If
            If Not String.IsNullOrEmpty(infoChk) Then
                logpath = logpath & ReportStrings.gtl() & infoChk
            End If
            If Not String.IsNullOrEmpty(debugChk) Then
                logpath = logpath & ReportStrings.gtl() & debugChk
            End If

            ' The reader is opened last, so connected becomes True only when every step above
            ' succeeded. Both command objects are disposed in the Finally below, but the reader
            ' stays open for the second phase.
            cmd = New OleDbCommand(logpath, conn)
            reader = cmd.ExecuteReader()
            connected = True
        Catch ex As Exception
            ' The error is logged and not rethrown; execution continues with connected still
            ' False.
            LogService.GetLog().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), New Object() {ReportStrings.gsb(), ex.Message})
        Finally
            If command IsNot Nothing Then
                command.Dispose()
                command = Nothing
            End If
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

        ' The panel is only ever shown here, never hidden, so an unchecked box leaves its current
        ' visibility unchanged.
        If LogPreviewChkBox.Checked Then
            pnlLogs.Visible = True
        End If

        Dim rowIndex As Long = 0
        Dim totalRows As Long = noOfRecords

        Try
            ' TotalRowCount must be set before OnPrepare so the writer is prepared with the final
            ' count.
            e.TotalRowCount = noOfRecords

            e.OnPrepare()

            ReportHost.ShowProgress(True)

            If connected And totalRows > 0 And Not reader Is Nothing Then
                Dim activityLevel As Integer = 0
                ' Page-aware writers get rows in pages of PageRowCount, each wrapped in
                ' OnBeginPage and OnEndPage.
                If TypeOf e Is IPageAwareSink Then
                    ' The outer loop stops when the writer's TotalRowCount is not above 0, when an
                    ' exception clears connected, or when ShouldEndProgress returns True. This
                    ' method sets TotalRowCount only once, before the loop.
                    While e.TotalRowCount > 0 And connected
                        Try
                            e.OnBeginPage()
                            rowIndex = 0
                            ' totalRows is reset to the page size, so the row limit and the
                            ' progress percentage apply per page. With PageRowCount 50, after 25
                            ' rows progress is CInt(25 / 50 * 100) = 50.
                            totalRows = e.PageRowCount
                            ' AndAlso keeps Read from being called once the page is full, so no
                            ' row is consumed and dropped between pages.
                            While rowIndex < totalRows AndAlso reader.Read()
                                Dim firstValue As Double = 0
                                Dim secondValue As Double = 0
                                Dim thirdValue As Double = 0
                                ' Each DBNull check comes before CStr, since CStr throws on
                                ' DBNull. TryParse leaves 0 in the variable when the text is not a
                                ' number.
                                If reader.Item(ReportStrings.gsc()) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(reader.Item(ReportStrings.gsc())), firstValue)
                                End If
                                If reader.Item(ReportStrings.gsd()) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(reader.Item(ReportStrings.gsd())), secondValue)
                                End If
                                If reader.Item(ReportStrings.fbb()) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(reader.Item(ReportStrings.fbb())), thirdValue)
                                End If
                                ' Null cells become an empty string, except the gsc column, which
                                ' falls back to ReportStrings.fhx(). The icon cell is
                                ' InformationIcon when the hip column has a value and Nothing
                                ' otherwise, and the hip text also goes in the last argument. IIf
                                ' evaluates both branches, so each non-null cell is read twice.
                                e.AddRow(New Object() { _
                                    IIf(reader.Item(ReportStrings.Е()) Is DBNull.Value, "", reader.Item(ReportStrings.Е())), _
                                    IIf(reader.Item(ReportStrings.grp()) Is DBNull.Value, "", reader.Item(ReportStrings.grp())), _
                                    IIf(reader.Item(ReportStrings.grq()) Is DBNull.Value, "", reader.Item(ReportStrings.grq())), _
                                    IIf(reader.Item(ReportStrings.ы()) Is DBNull.Value, "", reader.Item(ReportStrings.ы())), _
                                    IIf(reader.Item(ReportStrings.grr()) Is DBNull.Value, "", reader.Item(ReportStrings.grr())), _
                                    IIf(reader.Item(ReportStrings.grs()) Is DBNull.Value, "", reader.Item(ReportStrings.grs())), _
                                    IIf(reader.Item(ReportStrings.gsc()) Is DBNull.Value, ReportStrings.fhx(), reader.Item(ReportStrings.gsc())), _
                                    IIf(reader.Item(ReportStrings.gsd()) Is DBNull.Value, "", reader.Item(ReportStrings.gsd())), _
                                    thirdValue, _
                                    IIf(reader.Item(ReportStrings.fap()) Is DBNull.Value, "", reader.Item(ReportStrings.fap())), _
                                    IIf(reader.Item(ReportStrings.fat()) Is DBNull.Value, "", reader.Item(ReportStrings.fat())), _
                                    IIf(reader.Item(ReportStrings.hip()) Is DBNull.Value, Nothing, InformationIcon), _
                                    IIf(reader.Item(ReportStrings.gpi()) Is DBNull.Value, "", reader.Item(ReportStrings.gpi()))}, _
                                    False, False, False, CStr(IIf(reader.Item(ReportStrings.hip()) Is DBNull.Value, "", reader.Item(ReportStrings.hip()))))

                                rowIndex += 1
                                ' CInt rounds to the nearest integer, so after 1 row of 3 the
                                ' value is CInt(33.33) = 33.
                                ReportHost.UpdateProgress(e.ProcessText, CInt(rowIndex / totalRows * 100))
                                If ReportHost.ShouldEndProgress() Then
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ' Clearing connected ends the outer page loop after this page. The
                            ' error is logged and shown in a message box owned by
                            ' ReportHost.WinOwner(), and the Finally still calls OnEndPage to
                            ' close the page.
                            connected = False
                            LogService.GetLog().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), New Object() {ReportStrings.gtn(), ex.Message})
                            MessageBox.Show(ReportHost.WinOwner(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            e.OnEndPage()
                        End Try

                        If ReportHost.ShouldEndProgress() Then
                            Exit While
                        End If
                    End While
                Else

                    ' Reads stop at the first scalar count, even if the reader returns more rows.
                    While rowIndex < totalRows AndAlso reader.Read()
                        Dim firstValue As Double = 0
                        Dim secondValue As Double = 0
                        Dim thirdValue As Double = 0
                        If reader.Item(ReportStrings.gsc()) IsNot DBNull.Value Then
                            Double.TryParse(CStr(reader.Item(ReportStrings.gsc())), firstValue)
                        End If
                        If reader.Item(ReportStrings.gsd()) IsNot DBNull.Value Then
                            Double.TryParse(CStr(reader.Item(ReportStrings.gsd())), secondValue)
                        End If
                        If reader.Item(ReportStrings.fbb()) IsNot DBNull.Value Then
                            Double.TryParse(CStr(reader.Item(ReportStrings.fbb())), thirdValue)
                        End If
                        ' Reset on every row so a previous row's level never carries over to a row
                        ' whose level cell is null.
                        activityLevel = 0
                        If reader.Item(ReportStrings.gto()) IsNot DBNull.Value Then
                            Integer.TryParse(CStr(reader.Item(ReportStrings.gto())), activityLevel)
                        End If
                        ' These rows have one more leading cell than the page-aware rows, and the
                        ' fourth argument is True only when the parsed level equals -5.
                        e.AddRow(New Object() { _
                            IIf(reader.Item(ReportStrings.ы()) Is DBNull.Value, "", reader.Item(ReportStrings.ы())), _
                            IIf(reader.Item(ReportStrings.Е()) Is DBNull.Value, "", reader.Item(ReportStrings.Е())), _
                            IIf(reader.Item(ReportStrings.grp()) Is DBNull.Value, "", reader.Item(ReportStrings.grp())), _
                            IIf(reader.Item(ReportStrings.grq()) Is DBNull.Value, "", reader.Item(ReportStrings.grq())), _
                            IIf(reader.Item(ReportStrings.ы()) Is DBNull.Value, "", reader.Item(ReportStrings.ы())), _
                            IIf(reader.Item(ReportStrings.grr()) Is DBNull.Value, "", reader.Item(ReportStrings.grr())), _
                            IIf(reader.Item(ReportStrings.grs()) Is DBNull.Value, "", reader.Item(ReportStrings.grs())), _
                            IIf(reader.Item(ReportStrings.gsc()) Is DBNull.Value, ReportStrings.fhx(), reader.Item(ReportStrings.gsc())), _
                            IIf(reader.Item(ReportStrings.gsd()) Is DBNull.Value, "", reader.Item(ReportStrings.gsd())), _
                            thirdValue, _
                            IIf(reader.Item(ReportStrings.fap()) Is DBNull.Value, "", reader.Item(ReportStrings.fap())), _
                            IIf(reader.Item(ReportStrings.fat()) Is DBNull.Value, "", reader.Item(ReportStrings.fat())), _
                            IIf(reader.Item(ReportStrings.hip()) Is DBNull.Value, Nothing, InformationIcon), _
                            IIf(reader.Item(ReportStrings.gpi()) Is DBNull.Value, "", reader.Item(ReportStrings.gpi()))}, _
                            False, False, activityLevel = -5, CStr(IIf(reader.Item(ReportStrings.hip()) Is DBNull.Value, "", reader.Item(ReportStrings.hip()))))
                        rowIndex += 1
                        ReportHost.UpdateProgress(e.ProcessText, CInt(rowIndex / totalRows * 100))

                        If ReportHost.ShouldEndProgress() Then
                            Exit While
                        End If
                    End While

                End If
            Else
                ' Reached when setup failed, the first count was 0 or less, or the reader is
                ' Nothing; a single two-cell row is written instead of data.
                e.AddRow(New Object() {"", ReportStrings.gtp()}, False, False, False, "")
            End If

            ' Forces the display to 100 even when the user ended the run early.
            ReportHost.UpdateProgress(e.ProcessText, 100)

            e.OnEnd()
        Catch ex As Exception
            ' An exception here skips OnEnd, and it is only logged.
            LogService.GetLog().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), New Object() {ReportStrings.gtq(), ReportStrings.gse(), ex.Message})
        Finally
            'We've completed processing the source. We'll move the cursor back to default.
            ComInterop.SetCursor(IntPtr.Zero)
            ' The reader is closed before the connection it reads from, and both references are
            ' cleared.
            If Not reader Is Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
                reader = Nothing
            End If
            If conn Is Nothing = False Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Draws the system information icon scaled to SmallIconSize with bicubic interpolation into a
    ''' bitmap. The bitmap is turned into a native icon handle, the Icon wrapping that handle is
    ''' cloned, and the clone is returned.
    ''' </summary>
    Private Function CreateInfoIcon() As Icon
        Dim informationIconSize As Size = SystemInformation.SmallIconSize
        Using informationBmp As Bitmap = New Bitmap(informationIconSize.Width, informationIconSize.Height)

            Using iconGraphics As Graphics = Graphics.FromImage(informationBmp)
                iconGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                Using systemBmp As Bitmap = SystemIcons.Information.ToBitmap()
                    iconGraphics.DrawImage(systemBmp, New Rectangle(Point.Empty, informationIconSize))
                End Using
            End Using
            ' GetHicon creates a native icon handle that is not released with the bitmap, hence
            ' the DestroyIcon call below.
            Dim hIcon As IntPtr = informationBmp.GetHicon()
            ' Icon.FromHandle does not take ownership of hIcon, so disposing tempIcon leaves the
            ' handle open.
            Using tempIcon As Icon = Icon.FromHandle(hIcon)
                CreateInfoIcon = CType(tempIcon.Clone(), Icon)
            End Using
            ' Both exceptions are swallowed, so the icon is returned even where the user32 call
            ' cannot be made.
            Try
                DestroyIcon(hIcon)
            Catch ex As DllNotFoundException
                ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
            Catch ex As EntryPointNotFoundException
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Declared for CreateInfoIcon to release the handle made by GetHicon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean
End Class
End Namespace
