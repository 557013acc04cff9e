' Reads activity-log records from an OleDb database under ActivityLogPath and feeds them, row by
' row, into a ReportBuilder, and also builds a small information icon. PopulateReport works in two
' phases. The first opens the connection, runs scalar count queries for the on-form labels, and
' assembles one reader query from the enabled source fragments. The second calls OnPrepare,
' streams the open reader into args.AddRow either page by page (PageWriter) or as one run, reports
' progress, and finally calls OnEnd and closes the reader and connection. The reader and
' connection are shared across both phases and released only at the end.
Imports System.Text
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports AppHost
Imports Logging
Imports ResourceStrings


Namespace ActivityLogExport

Partial Public Class ActivityLogReport
    Inherits ExportTaskBase

#Region " Add Logs Methods "

    ''' <summary>
    ''' Reading the logs from Access Database and adding the logs to export to PDF or Excel formate.
    ''' </summary>
    ''' <param name="args">Pass the Base Export object.</param>
    Private Sub PopulateReport(ByVal args As ReportBuilder, Optional ByVal SharePoint As Boolean = True, Optional ByVal FileSystem As Boolean = True, Optional ByVal ActiveDir As Boolean = True, Optional ByVal Exchange As Boolean = True)
        ' Kept outside the Try blocks because the reader and connection opened in the first phase
        ' are consumed in the second and closed only in the last Finally.
        Dim Connection As OleDbConnection = Nothing
        Dim DataReader As OleDbDataReader = Nothing
        Dim Command As OleDbCommand = Nothing
        Dim Count As Long
        Dim RowCount As Long
        Dim CommandTimeCount As OleDbCommand = Nothing
        ' PFD becomes True only after every step of the first phase succeeds, so any failure there
        ' leads to the single placeholder row instead of reading from a reader that may not exist.
        Dim PFD As Boolean
        Dim Firstrecord As Long
        Dim OldRecordCount As Long
        Dim ConnectionOptions As String

        ConnectionOptions = Strings2.hha()
        PFD = False
        Dim QueryValue As String = ""

        Dim SharePointCount As Long
        Dim FileSystemCount As Long
        Dim ExchangeCount As Long

        Dim FileSystemQuery As String
        Dim SharePointQuery As String
        Dim ActiveDirQuery As String
        Dim ExchangeQuery As String

        Try


            Dim builder As New StringBuilder(ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.hfz(), ConnectionOptions))
            Connection = New OleDbConnection(builder.ToString())
            Connection.Open()
            Count = 0

            CommandTimeCount = New OleDbCommand()
            CommandTimeCount.Connection = Connection
            CommandTimeCount.CommandText = Strings2.hhb()
            ' The first scalar is the total row count; it later becomes args.TotalRowCount and the
            ' row limit of the non-paged branch.
            Count = Convert.ToInt64(CommandTimeCount.ExecuteScalar())

            CommandTimeCount.CommandText = Strings2.hhc()
            SharePointCount = Convert.ToInt64(CommandTimeCount.ExecuteScalar())

            CommandTimeCount.CommandText = Strings2.hhd()

            FileSystemCount = Convert.ToInt64(CommandTimeCount.ExecuteScalar())
            CommandTimeCount.CommandText = Strings2.µί()

            ExchangeCount = Convert.ToInt64(CommandTimeCount.ExecuteScalar())

            CommandTimeCount.CommandText = Strings2.hhf()

            Firstrecord = Convert.ToInt64(CommandTimeCount.ExecuteScalar())

            ' Each label shows a scalar result followed by its own suffix string.
            lbSPSiteCount.Text = SharePointCount & Strings2.hgs()
            lbADCount.Text = ExchangeCount & Strings2.hhg()
            lblEx2kCount.Text = FileSystemCount & Strings2.hgt()
            lblFSCount.Text = Firstrecord & Strings2.hhh()


            FileSystemQuery = String.Empty
            SharePointQuery = String.Empty
            ActiveDirQuery = String.Empty
            ExchangeQuery = String.Empty


            If FileSystem = True Then
                FileSystemQuery = Strings2.hhi()
            Else
                FileSystemQuery = ""
            End If

            If SharePoint = True Then
                SharePointQuery = Strings2.hhj()
            Else
                SharePointQuery = ""
            End If

            If ActiveDir = True Then
                ActiveDirQuery = Strings2.µΰ()
            Else
                ActiveDirQuery = ""
            End If

            If Exchange = True Then
                ExchangeQuery = Strings2.hhl()
            Else
                ExchangeQuery = ""
            End If

            ' The query is the base string with the separator from Strings2.hhn() and a fragment
            ' appended for each enabled source, in a fixed order. With only FileSystem and
            ' Exchange enabled it is base & sep & fileSystemFragment & sep & exchangeFragment;
            ' with all four disabled it is just the base string.
            QueryValue = Strings2.hhm()

            If Not String.IsNullOrEmpty(FileSystemQuery) Then
                QueryValue = QueryValue & Strings2.hhn() & FileSystemQuery
            End If
            If Not String.IsNullOrEmpty(SharePointQuery) Then
                QueryValue = QueryValue & Strings2.hhn() & SharePointQuery
            End If
            If Not String.IsNullOrEmpty(ActiveDirQuery) Then
                QueryValue = QueryValue & Strings2.hhn() & ActiveDirQuery
            End If
            If Not String.IsNullOrEmpty(ExchangeQuery) Then
                QueryValue = QueryValue & Strings2.hhn() & ExchangeQuery
            End If

            Command = New OleDbCommand(QueryValue, Connection)
            DataReader = Command.ExecuteReader()
            PFD = True

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hho(), New Object() {Strings2.hgd(), ex.Message})

        Finally
            ' Only the commands are released here; the reader stays open because the second phase
            ' still reads from it.
            If CommandTimeCount IsNot Nothing Then
                CommandTimeCount.Dispose()
                CommandTimeCount = Nothing
            End If
            If Command IsNot Nothing Then
                Command.Dispose()
                Command = Nothing
            End If
        End Try
        ' A checked box makes the link visible; this method never hides it again.
        If chkShowDuplicates.Checked = True Then
            lnkDublicateEvents.Visible = True

        End If
        RowCount = 0
        OldRecordCount = Count


        Try
            args.TotalRowCount = Count
            args.OnPrepare()

            ProgressReporter.SetTaskbarProgressState(True)
            ' If the first phase failed, the total count was zero, or there is no reader, the
            ' report receives one placeholder row instead of data.
            If PFD = True And OldRecordCount > 0 And Not (DataReader Is Nothing) Then

                Dim ReturnCode As Integer = 0
                If TypeOf (args) Is PageWriter Then


                    ' Each pass writes one page. The loop ends when cancellation is pending, when
                    ' a row error sets PFD to False, or when args.TotalRowCount is no longer
                    ' positive.
                    While args.TotalRowCount > 0 And PFD = True

                        Try

                            args.OnBeginPage()
                            RowCount = 0
                            'Doing this to maintain the pagewise exporting
                            OldRecordCount = args.PageRowCount


                            ' AndAlso stops the page without calling Read once the limit is
                            ' reached, so no record is consumed and then lost between pages.
                            Do While RowCount < OldRecordCount AndAlso DataReader.Read()
                                Dim EvenTimeValue As Double = 0
                                Dim DateValue As Double = 0
                                Dim Value As Double = 0



                                ' The three numeric fields default to 0 when the field is null;
                                ' TryParse also yields 0 when the text does not parse. Only Value
                                ' reaches the row, formatted with Strings2.drb().
                                If DataReader(Strings2.hge()) IsNot DBNull.Value Then
                                    Double.TryParse(DataReader(Strings2.hge()), EvenTimeValue)
                                End If

                                If DataReader(Strings2.hgf()) IsNot DBNull.Value Then
                                    Double.TryParse(DataReader(Strings2.hgf()), DateValue)
                                End If

                                If DataReader(Strings2.fme()) IsNot DBNull.Value Then
                                    Double.TryParse(DataReader(Strings2.fme()), Value)
                                End If


                                ' Builds 13 cells. Null fields become "", except one, which uses
                                ' Strings2.ªЬ(). The µΠ cell holds AllUsers when that field is
                                ' present and Nothing when it is null, while the field's own
                                ' value, or "", goes in as the last argument.
                                args.AddRow(New Object() {IIf(DataReader(Strings2.К()) Is DBNull.Value, "", DataReader(Strings2.К())), IIf(DataReader(Strings2.hfr()) Is DBNull.Value, "", DataReader(Strings2.hfr())), IIf(DataReader(Strings2.hfs()) Is DBNull.Value, "", DataReader(Strings2.hfs())), IIf(DataReader(Strings2.ё()) Is DBNull.Value, "", DataReader(Strings2.ё())), IIf(DataReader(Strings2.hft()) Is DBNull.Value, "", DataReader(Strings2.hft())), IIf(DataReader(Strings2.hfu()) Is DBNull.Value, "", DataReader(Strings2.hfu())), IIf(DataReader(Strings2.hge()) Is DBNull.Value, Strings2.ªЬ(), DataReader(Strings2.hge())), IIf(DataReader(Strings2.hgf()) Is DBNull.Value, "", DataReader(Strings2.hgf())), Value.ToString(Strings2.drb()), IIf(DataReader(Strings2.fkt()) Is DBNull.Value, "", DataReader(Strings2.fkt())), IIf(DataReader(Strings2.fkx()) Is DBNull.Value, "", DataReader(Strings2.fkx())), IIf(DataReader(Strings2.µΠ()) Is DBNull.Value, Nothing, AllUsers), IIf(DataReader(Strings2.hdl()) Is DBNull.Value, "", DataReader(Strings2.hdl()))}, False, False, False, IIf(DataReader(Strings2.µΠ()) Is DBNull.Value, "", DataReader(Strings2.µΠ())))
                                RowCount += 1
                                ProgressReporter.SetProgress(args.ProcessText, CInt(RowCount / OldRecordCount * 100))

                                If ProgressReporter.IsCancellationPending() Then
                                    Exit Do
                                End If
                            Loop

                        Catch ex As Exception
                            ' Clearing PFD ends the page loop after this page, and the error is
                            ' logged and shown to the user.
                            PFD = False
                            LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hho(), New Object() {Strings2.hhp(), ex.Message})
                            MessageBox.Show(ProgressReporter.ActiveWindow(), ex.Message, args.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally

                            ' OnEndPage is in Finally, so every OnBeginPage is matched even when a
                            ' row throws.
                            args.OnEndPage()
                        End Try
                        If ProgressReporter.IsCancellationPending() Then
                            Exit While
                        End If
                    End While
                Else

                    ' In the non-paged branch the limit is the total count from the first phase.
                    ' With Count 200, the 50th row reports CInt(50 / 200 * 100) = 25.
                    While RowCount < OldRecordCount AndAlso DataReader.Read

                        Dim EvenTimeValue As Double = 0
                        Dim DateValue As Double = 0
                        Dim Value As Double = 0

                        If DataReader(Strings2.hge()) IsNot DBNull.Value Then
                            Double.TryParse(DataReader(Strings2.hge()), EvenTimeValue)
                        End If

                        If DataReader(Strings2.hgf()) IsNot DBNull.Value Then
                            Double.TryParse(DataReader(Strings2.hgf()), DateValue)
                        End If

                        If DataReader(Strings2.fme()) IsNot DBNull.Value Then
                            Double.TryParse(DataReader(Strings2.fme()), Value)
                        End If

                        ' ReturnCode is reset for every row so that one row's code never carries
                        ' over to the next row when the field is null or does not parse.
                        ReturnCode = 0
                        If DataReader(Strings2.hhq()) IsNot DBNull.Value Then
                            Integer.TryParse(DataReader(Strings2.hhq()), ReturnCode)
                        End If

                        ' Same cells as the paged row but with one extra leading column, 14 in
                        ' all. The fourth argument is True only for rows whose return code parses
                        ' to -5.
                        args.AddRow(New Object() {IIf(DataReader(Strings2.ё()) Is DBNull.Value, "", DataReader(Strings2.ё())), IIf(DataReader(Strings2.К()) Is DBNull.Value, "", DataReader(Strings2.К())), IIf(DataReader(Strings2.hfr()) Is DBNull.Value, "", DataReader(Strings2.hfr())), IIf(DataReader(Strings2.hfs()) Is DBNull.Value, "", DataReader(Strings2.hfs())), IIf(DataReader(Strings2.ё()) Is DBNull.Value, "", DataReader(Strings2.ё())), IIf(DataReader(Strings2.hft()) Is DBNull.Value, "", DataReader(Strings2.hft())), IIf(DataReader(Strings2.hfu()) Is DBNull.Value, "", DataReader(Strings2.hfu())), IIf(DataReader(Strings2.hge()) Is DBNull.Value, Strings2.ªЬ(), DataReader(Strings2.hge())), IIf(DataReader(Strings2.hgf()) Is DBNull.Value, "", DataReader(Strings2.hgf())), Value.ToString(Strings2.drb()), IIf(DataReader(Strings2.fkt()) Is DBNull.Value, "", DataReader(Strings2.fkt())), IIf(DataReader(Strings2.fkx()) Is DBNull.Value, "", DataReader(Strings2.fkx())), IIf(DataReader(Strings2.µΠ()) Is DBNull.Value, Nothing, AllUsers), IIf(DataReader(Strings2.hdl()) Is DBNull.Value, "", DataReader(Strings2.hdl()))}, False, False, ReturnCode = -5, IIf(DataReader(Strings2.µΠ()) Is DBNull.Value, "", DataReader(Strings2.µΠ())))
                        RowCount += 1
                        ProgressReporter.SetProgress(args.ProcessText, CInt(RowCount / OldRecordCount * 100))
                        If ProgressReporter.IsCancellationPending() Then
                            Exit While
                        End If
                    End While
                End If
            Else
                ' A two-cell placeholder row tells the reader of the report that there was nothing
                ' to export.
                args.AddRow(New Object() {"", Strings2.hhr()}, False, False, False, "")
            End If
            ' Progress goes to 100 on every path, including after cancellation.
            ProgressReporter.SetProgress(args.ProcessText, 100)

        Catch ex As Exception
            ' Errors from OnPrepare, the row loops or the placeholder row are only logged here;
            ' the cleanup below still runs.
            LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hho(), New Object() {Strings2.hhs(), Strings2.hgg(), ex.Message})
        Finally
            ' OnEnd sits in Finally, so it runs even when an exception reached the Catch above.
            args.OnEnd()

            ' Cleanup runs after OnEnd. The reader is closed before the connection that it reads
            ' through.
            GridHelper.ResetProgress(IntPtr.Zero)
            'Closing data reader
            If Not (DataReader) Is Nothing Then
                If Not (DataReader.IsClosed) Then
                    DataReader.Close()
                End If
                DataReader = Nothing
            End If
            'Closing and disposing database connection
            If Connection IsNot Nothing Then
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                End If
                Connection.Dispose()
                Connection = Nothing
            End If

        End Try

    End Sub

#Region "Create Icon"
    ''' <summary>
    ''' Creating the Icon
    ''' </summary>
    Private Function CreateIcon() As Icon
        Dim b As System.Drawing.Bitmap
        ' The bitmap uses the system small-icon size, so the result matches other small icons on
        ' the current display settings.
        Dim iconSize As System.Drawing.Size = System.Windows.Forms.SystemInformation.SmallIconSize
        b = New System.Drawing.Bitmap(iconSize.Width, iconSize.Height)
        Dim newIcon As System.Drawing.Icon

        ' Both the Graphics and the copy of the system Information icon are disposed when drawing
        ' finishes.
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(b), sourceBitmap As System.Drawing.Bitmap = SystemIcons.Information.ToBitmap()
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            ' The source icon is scaled into the whole bitmap; bicubic interpolation keeps the
            ' downscaled image smooth.
            g.DrawImage(sourceBitmap, New Rectangle(System.Drawing.Point.Empty, iconSize))
        End Using
        ' Icon.FromHandle does not own the handle from GetHicon, so the icon is cloned before the
        ' handle is destroyed.
        Dim iconHandle As IntPtr = b.GetHicon()
        newIcon = CType(System.Drawing.Icon.FromHandle(iconHandle).Clone(), System.Drawing.Icon)
        ' The bitmap is no longer needed once GetHicon has produced the handle and the icon has
        ' been cloned from it.
        b.Dispose()
        Try
            ' Releases the unmanaged handle from GetHicon; leaving it would use up a GDI handle on
            ' each call.
            DestroyIcon(iconHandle)
        Catch ex As DllNotFoundException
            ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
        Catch ex As EntryPointNotFoundException
        End Try
        Return newIcon
    End Function

    ''' <summary>
    ''' Declares the user32 function that frees an icon handle; the call inside CreateIcon is
    ''' guarded so that platforms without it still work.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
#End Region

#End Region
End Class
End Namespace
