' Builds an audit listing from an activity log database over OleDb and streams its rows into a
' report writer, with four optional flags that each add one fragment to the main query. FillReport
' opens one connection for a total count and the main audit reader, then calls OpenReader for a
' second connection that supplies a row count, a secondary reader and a command it reuses for four
' summary counts shown in labels. It then loads an XML file kept beside the log and writes rows
' page by page for a PagedReportWriter, or as tree-grid rows for any other writer. Each stage logs
' its own exception and carries on, so later stages test for Nothing or the isReaderOpen flag
' instead of assuming earlier success. Readers and both connections are closed only in the last
' Finally block, after writer.OnEnd.
Imports System.Data.OleDb
Imports System.Text
Imports App.Export.Forms

Namespace ActivityReports

    Partial Public Class ActivityLogReport
        Inherits AppEnvironment.ReportBase

#Region "Audit Listing"

        ''' <summary>
        ''' Audit listing function
        ''' </summary>
        ''' <param name="writer">Report writer that receives the rows</param>
        ''' <remarks></remarks>
        Private Sub FillReport(ByVal writer As ReportWriter, Optional ByVal UserAccount As Boolean = True, Optional ByVal AdminAccount As Boolean = True, Optional ByVal ListAction As Boolean = True, Optional ByVal LibraryAction As Boolean = True)
            ' Each flag defaults to True; a False flag leaves its fragment out of the query, so
            ' with all four False the query is ReportStrings.cyg alone and every activity type is
            ' dropped from the filter.
            Dim dr As OleDbDataReader
            Dim cn As OleDbConnection
            Dim cm As OleDbCommand
            Dim dr1 As OleDbDataReader
            Dim cn1 As OleDbConnection
            Dim qrTotalRecords As Int64
            Dim cmTotalRecords As OleDbCommand
            Dim totalROwCount As Long
            Dim strDate As String
            Dim strTime As String
            Dim totalMilliseconds As Double
            Dim n As Double
            Dim sizeValue As Double
            Dim countValue As Double
            Dim sbConn As System.Text.StringBuilder
            Dim totalRecords As Int64
            Dim ListRecords As Long, LibraryRecords As Long, totalLogRecords As Long
            Dim QueryStr As String, DataStr As String
            Dim ErrDataStr As String
            Dim RowTotal As Long
            Dim strSQL As String

            Dim TitleAD As String
            Dim UsernameAD As String

            Dim isReaderOpen As Boolean = False
            Dim dbc As OleDbCommand, errmsg As String

            Dim itemCountLog As Long

            DataStr = ReportStrings.cxw
            QueryStr = ""
            ErrDataStr = ""
            TitleAD = ""
            UsernameAD = ""
            ' currentLevel belongs to the partial class rather than this method, and is reset to
            ' -1 before each fill.
            currentLevel = -1

            Try
                'make connection
                sbConn = New System.Text.StringBuilder(ReportStrings.csf)
                ' The connection string is three pieces with ActivityLogPath in the middle;
                ' OpenReader builds the same string, so both connections open the same source.
                sbConn.Append(ActivityLogPath & ReportStrings.csg)
                sbConn.Append(ReportStrings.csh)
                cn = New OleDbConnection(sbConn.ToString)
                'Connection Open
                cn.Open()
                qrTotalRecords = 0
                cmTotalRecords = New OleDbCommand
                cmTotalRecords.Connection = cn
                cmTotalRecords.CommandText = ReportStrings.cxx
                ' This count becomes RowTotal. It both caps the non-paged loop and decides,
                ' through the RowTotal > 0 guard, whether any data row is written at all.
                qrTotalRecords = Convert.ToInt64(cmTotalRecords.ExecuteScalar())
                'running Query
                Dim UserAuditQuery As String = String.Empty
                Dim AdminAuditQuery As String = String.Empty
                Dim ListAuditQuery As String = String.Empty
                Dim LibraryAuditQuery As String = String.Empty
                ' A fragment is an empty string when its flag is off, and the IsNullOrEmpty tests
                ' below use that to skip it.
                If AdminAccount Then
                    AdminAuditQuery = ReportStrings.π
                Else
                    AdminAuditQuery = ""
                End If
                If UserAccount Then
                    UserAuditQuery = ReportStrings.cye
                Else
                    UserAuditQuery = ""
                End If

                If ListAction Then
                    ListAuditQuery = ReportStrings.ς
                Else
                    ListAuditQuery = ""
                End If
                If LibraryAction Then
                    LibraryAuditQuery = ReportStrings.cyf
                Else
                    LibraryAuditQuery = ""
                End If


                ' Fragments are appended in a fixed order: admin, user, list, then library, each
                ' prefixed by ReportStrings.cyh. For example, UserAccount and LibraryAction alone
                ' give cyg & cyh & cye & cyh & cyf.
                QueryStr = ReportStrings.cyg

                If Not String.IsNullOrEmpty(AdminAuditQuery) Then
                    QueryStr = QueryStr & ReportStrings.cyh & AdminAuditQuery
                End If

                If Not String.IsNullOrEmpty(UserAuditQuery) Then
                    QueryStr = QueryStr & ReportStrings.cyh & UserAuditQuery
                End If

                If Not String.IsNullOrEmpty(ListAuditQuery) Then
                    QueryStr = QueryStr & ReportStrings.cyh & ListAuditQuery
                End If
                If Not String.IsNullOrEmpty(LibraryAuditQuery) Then
                    QueryStr = QueryStr & ReportStrings.cyh & LibraryAuditQuery
                End If

                cm = New OleDbCommand(QueryStr, cn)
                dr = cm.ExecuteReader()
                ' Set only after ExecuteReader returns, so any earlier failure leaves it False and
                ' the row loops below are skipped.
                isReaderOpen = True
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cyi, ReportStrings.cwx, ex.Message)
            Finally
                ' Only the commands are disposed here; dr still needs cn, so both stay open until
                ' the last Finally block.
                If cmTotalRecords IsNot Nothing Then
                    cmTotalRecords.Dispose()
                    cmTotalRecords = Nothing
                End If
                If cm IsNot Nothing Then
                    cm.Dispose()
                    cm = Nothing
                End If
            End Try

            ' OpenReader takes dbc ByRef and replaces it with a command bound to cn1, so the four
            ' scalar counts below run on the second connection.
            dbc = New OleDbCommand()
            Try
                errmsg = ReportStrings.csi
                strSQL = ReportStrings.czt

                ' ReportStrings.csi goes in the errmsg argument, and OpenReader runs it as the
                ' count query that fills totalROwCount.
                dr1 = OpenReader(ActivityLogPath & ReportStrings.cwt, dbc, strSQL, errmsg, cn1, totalROwCount)

                dbc.CommandText = ReportStrings.csj
                totalRecords = Convert.ToInt64(dbc.ExecuteScalar())

                dbc.CommandText = ReportStrings.cyo
                ListRecords = Convert.ToInt64(dbc.ExecuteScalar())

                dbc.CommandText = ReportStrings.cyp
                LibraryRecords = Convert.ToInt64(dbc.ExecuteScalar())

                dbc.CommandText = ReportStrings.cyq
                totalLogRecords = Convert.ToInt64(dbc.ExecuteScalar())

                ' Each label shows its count followed by a fixed suffix string; if any count query
                ' throws, the labels after it keep their old text.
                TotalRecordsLabel.Text = totalRecords & ReportStrings.cxp

                LibraryRecordsLabel.Text = LibraryRecords & ReportStrings.cyc

                ListRecordsLabel.Text = ListRecords & ReportStrings.cxq

                TotalLogRecordsLabel.Text = totalLogRecords & ReportStrings.cyd
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cyi, ReportStrings.cyy, ReportStrings.cwx, ex.Message)
            Finally
                If dbc IsNot Nothing Then
                    dbc.Dispose()
                    dbc = Nothing
                End If

            End Try
            Try
                ' xmlDocument is a class member loaded from a file next to the log.
                ' BuildReportFromDatabase runs only when the Dlrqs box is checked.
                xmlDocument = New System.Xml.XmlDocument()
                xmlDocument.Load(ActivityLogPath & ReportStrings.cwh)
                If Dlrqs.Checked = True Then
                    reportBrowser.Visible = True
                    BuildReportFromDatabase()
                End If
                ' The secondary reader is advanced one row only when no physical file is being
                ' exported.
                If ExportOptions.FileOptions.ExportPhysicalFile = False And dr1 IsNot Nothing Then
                    dr1.Read()
                End If

                itemCountLog = 0
                RowTotal = qrTotalRecords

                ' The writer's total comes from OpenReader's count, while RowTotal comes from the
                ' first connection's count; the two can differ.
                writer.TotalRowCount = totalROwCount

                writer.OnPrepareTreeView()
                ProgressHelper.__nf0af8cc65dc0498c2851cd99(True)

                ' All three conditions must hold for data rows. Otherwise the writer gets one
                ' placeholder row with ReportStrings.cyl.
                If isReaderOpen = True And RowTotal > 0 And dr IsNot Nothing Then

                    Dim aclcnt As Integer = 0
                    Dim aclcnt1 As Integer = 0
                    Dim excpstring As String = String.Empty
                    Dim excpstring1 As String = String.Empty
                    Dim sharedTo As String = ""
                    Dim listItemText As String = String.Empty
                    Dim pos As Integer
                    If TypeOf writer Is PagedReportWriter Then
                        ' Paged output: each pass of the outer loop is one page. Cancel or an
                        ' exception clears isReaderOpen, which ends the loop after the current
                        ' page.
                        While (writer.TotalRowCount > 0 And isReaderOpen = True)

                            Try
                                ' OnBeginPage is paired with OnEndPage in the Finally block, so
                                ' every page that starts is also closed, even when a row throws.
                                writer.OnBeginPage()

                                itemCountLog = 0
                                ' Within a page, RowTotal becomes the page size and the counter
                                ' restarts, so the inner loop stops at a full page or at the end
                                ' of the reader.
                                RowTotal = writer.PageRowCount
                                While (itemCountLog < RowTotal AndAlso dr.Read())

                                    totalMilliseconds = 0
                                    n = 0
                                    ' TryParse leaves 0 when the text does not parse, so a null or
                                    ' malformed column counts as 0.
                                    If dr(ReportStrings.Κ) IsNot DBNull.Value Then
                                        Double.TryParse(CStr(dr(ReportStrings.Κ)), totalMilliseconds)
                                    End If
                                    If dr(ReportStrings.cxa) IsNot DBNull.Value Then
                                        Double.TryParse(CStr(dr(ReportStrings.cxa)), n)
                                    End If

                                    ' Physical-file rows carry nine values, including column Λ
                                    ' between Ι and Κ. On-screen rows leave Λ out and carry eight.
                                    ' A DBNull cell is written as an empty string, but n is always
                                    ' written as a number.
                                    If ExportOptions.FileOptions.ExportPhysicalFile Then
                                        writer.AddRow(New Object() {IIf(dr(ReportStrings.cwo) Is DBNull.Value, "", dr(ReportStrings.cwo)), IIf(dr(ReportStrings.Ι) Is DBNull.Value, "", dr(ReportStrings.Ι)), IIf(dr(ReportStrings.Λ) Is DBNull.Value, "", dr(ReportStrings.Λ)), IIf(dr(ReportStrings.Κ) Is DBNull.Value, "", dr(ReportStrings.Κ)), n, IIf(dr(ReportStrings.Μ) Is DBNull.Value, "", dr(ReportStrings.Μ)), IIf(dr(ReportStrings.Ο) Is DBNull.Value, "", dr(ReportStrings.Ο)), IIf(dr(ReportStrings.csb) Is DBNull.Value, "", dr(ReportStrings.csb)), IIf(dr(ReportStrings.Π) Is DBNull.Value, "", dr(ReportStrings.Π))}, False, False, False, 2, False)
                                    Else
                                        writer.AddRow(New Object() {IIf(dr(ReportStrings.cwo) Is DBNull.Value, "", dr(ReportStrings.cwo)), IIf(dr(ReportStrings.Ι) Is DBNull.Value, "", dr(ReportStrings.Ι)), IIf(dr(ReportStrings.Κ) Is DBNull.Value, "", dr(ReportStrings.Κ)), n, IIf(dr(ReportStrings.Μ) Is DBNull.Value, "", dr(ReportStrings.Μ)), IIf(dr(ReportStrings.Ο) Is DBNull.Value, "", dr(ReportStrings.Ο)), IIf(dr(ReportStrings.csb) Is DBNull.Value, "", dr(ReportStrings.csb)), IIf(dr(ReportStrings.Π) Is DBNull.Value, "", dr(ReportStrings.Π))}, False, False, False, 2, False)
                                    End If

                                    itemCountLog = itemCountLog + 1
                                    ' The percent is for the current page. For example, 25 of 200
                                    ' rows is 12.5, and CInt rounds half to even, giving 12.
                                    ProgressHelper.ShowStatusText(writer.ProcessText, CInt(itemCountLog / RowTotal * 100))

                                    ' Stops the current page as soon as this returns True; the
                                    ' outer loop then ends after this page.
                                    If (ProgressHelper.CancelRequested()) Then isReaderOpen = False : Exit While
                                End While

                            Catch ex As Exception
                                ' Clearing the flag stops the outer page loop, so one failing row
                                ' ends the whole paged listing after the error is logged and
                                ' shown.
                                isReaderOpen = False
                                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cyi, ReportStrings.cwz, ex.Message)
                                System.Windows.Forms.MessageBox.Show(ProgressHelper.StatusWindow, ex.Message, writer.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                            Finally
                                writer.OnEndPage()
                            End Try

                        End While
                    Else

                        ' Non-paged output: the loop runs over the whole reader, capped by the
                        ' first connection's count.
                        While (itemCountLog < RowTotal AndAlso dr.Read())

                            ' Per-row values are cleared here so nothing leaks from the previous
                            ' row; aclcnt1, TitleAD, UsernameAD, sizeValue and countValue are not
                            ' in this list.
                            totalMilliseconds = 0
                            n = 0
                            aclcnt = 0
                            strTime = String.Empty
                            strDate = String.Empty
                            excpstring1 = String.Empty
                            excpstring = String.Empty
                            listItemText = String.Empty
                            If dr(ReportStrings.Κ) IsNot DBNull.Value Then
                                Double.TryParse(CStr(dr(ReportStrings.Κ)), totalMilliseconds)
                            End If
                            ' This branch takes n from column cyj, while the paged branch reads
                            ' cxa.
                            If dr(ReportStrings.cyj) IsNot DBNull.Value Then
                                Double.TryParse(CStr(dr(ReportStrings.cyj)), n)
                            End If
                            ' aclcnt1 is not reset per row, so a DBNull column keeps
                            ' the previous row's value, while an unparsable one yields 0.
                            If dr(ReportStrings.csa) IsNot DBNull.Value Then
                                Integer.TryParse(CStr(dr(ReportStrings.csa)), aclcnt)
                            End If

                            If dr(ReportStrings.czu) IsNot DBNull.Value Then
                                Integer.TryParse(CStr(dr(ReportStrings.czu)), aclcnt1)
                            End If
                            ' If the item text ends with ReportStrings.Θ, everything from the last
                            ' ReportStrings.cvo onward is cut off. Trailing slashes are then
                            ' trimmed, so a/b// becomes a/b.
                            listItemText = CStr(IIf(dr(ReportStrings.Η) Is DBNull.Value, "", dr(ReportStrings.Η)))

                            If Not String.IsNullOrEmpty(listItemText) Then
                                If listItemText.EndsWith(ReportStrings.Θ) Then

                                    pos = listItemText.LastIndexOf(ReportStrings.cvo)
                                    If pos > -1 Then
                                        listItemText = listItemText.Substring(0, pos)
                                    End If
                                End If

                                listItemText = listItemText.TrimEnd("/"c)
                            End If

                            excpstring1 = CStr(IIf(dr(ReportStrings.cyk) Is DBNull.Value, "", dr(ReportStrings.cyk)))

                            ' TitleAD, UsernameAD, sizeValue and countValue go into the row
                            ' written below right after this call. CInt on a DBNull Ώ column
                            ' throws, and the outer Catch then ends the whole listing, though
                            ' OnEnd still runs.
                            ImportRowCounted(dr, listItemText, TitleAD, UsernameAD, sizeValue, countValue, n, totalROwCount, aclcnt1, excpstring1, CInt(dr(ReportStrings.Ώ)))

                            If totalMilliseconds <> 0 Then
                                strTime = totalMilliseconds.ToString()
                            End If

                            ' A zero n gives an empty date cell in on-screen rows rather than 0.
                            If (n <> 0) Then
                                strDate = n.ToString()

                            End If

                            If ExportOptions.FileOptions.ExportPhysicalFile Then

                                Dim txt1 As String
                                txt1 = CStr(IIf(dr(ReportStrings.Λ) Is DBNull.Value, "", dr(ReportStrings.Λ)))
                                Dim bool1 As Boolean = False

                                ' Texts longer than 247 characters set the sixth AddTreeGridRow
                                ' argument to True; shorter ones leave it False.
                                If txt1.Length > 247 Then
                                    bool1 = True
                                End If

                                ' Physical-file rows carry eleven values and pass 3, while
                                ' on-screen rows carry eight and pass 2. In both, the fourth
                                ' argument is True only when aclcnt is exactly -4, and Ώ and
                                ' excpstring1 go along as well.
                                writer.AddTreeGridRow(New Object() {listItemText, IIf(dr(ReportStrings.Ι) Is DBNull.Value, "", dr(ReportStrings.Ι)), TitleAD, sizeValue, IIf(dr(ReportStrings.Κ) Is DBNull.Value, "", dr(ReportStrings.Κ)), IIf(dr(ReportStrings.Λ) Is DBNull.Value, "", txt1), UsernameAD, countValue, IIf(dr(ReportStrings.Μ) Is DBNull.Value, "", dr(ReportStrings.Μ)), IIf(dr(ReportStrings.Ο) Is DBNull.Value, "", dr(ReportStrings.Ο)), IIf(dr(ReportStrings.Π) Is DBNull.Value, "", dr(ReportStrings.Π))}, False, True, aclcnt = -4, 3, bool1, CInt(dr(ReportStrings.Ώ)), excpstring1)
                            Else
                                writer.AddTreeGridRow(New Object() {listItemText, IIf(dr(ReportStrings.Ι) Is DBNull.Value, "", dr(ReportStrings.Ι)), TitleAD, IIf(dr(ReportStrings.Κ) Is DBNull.Value, "", dr(ReportStrings.Κ)), strDate, IIf(dr(ReportStrings.Μ) Is DBNull.Value, "", dr(ReportStrings.Μ)), IIf(dr(ReportStrings.Ο) Is DBNull.Value, "", dr(ReportStrings.Ο)), IIf(dr(ReportStrings.Π) Is DBNull.Value, "", dr(ReportStrings.Π))}, False, False, aclcnt = -4, 2, False, CInt(dr(ReportStrings.Ώ)), excpstring1)
                            End If

                            itemCountLog = itemCountLog + 1
                            ProgressHelper.ShowStatusText(writer.ProcessText, CInt(itemCountLog / RowTotal * 100))

                            ' Unlike the paged branch, cancel just leaves the loop. No outer loop
                            ' exists here, so isReaderOpen is left alone.
                            If (ProgressHelper.CancelRequested()) Then Exit While
                        End While

                    End If


                Else
                    ' For physical files the message goes in the second column with an empty first
                    ' cell; on screen it fills a single column.
                    If ExportOptions.FileOptions.ExportPhysicalFile = False Then
                        writer.AddRow(New Object() {ReportStrings.cyl}, False, False, False, 2, False)
                    Else
                        writer.AddRow(New Object() {"", ReportStrings.cyl}, False, False, False, 2, False)
                    End If
                End If

                ProgressHelper.ShowStatusText(ReportStrings.cwg, 100)
            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cyi, ReportStrings.cwz, ex.Message)
            Finally
                ' OnEnd runs even after a failure, and before any reader or connection is closed.
                ' Each reader is closed before the connection it depends on.
                writer.OnEnd()
                If dr IsNot Nothing Then
                    If Not dr.IsClosed Then
                        dr.Close()
                    End If
                    dr = Nothing
                End If
                If dr1 IsNot Nothing Then
                    If Not dr1.IsClosed Then
                        dr1.Close()
                    End If
                    dr1 = Nothing
                End If
                If cn IsNot Nothing Then
                    If Not cn.State = ConnectionState.Closed Then
                        cn.Close()
                    End If
                    cn.Dispose()
                    cn = Nothing
                End If

                'close the xml document
                If xmlDocument IsNot Nothing Then xmlDocument = Nothing

                If cn1 IsNot Nothing Then
                    If Not cn1.State = ConnectionState.Closed Then
                        cn1.Close()
                    End If
                    cn1.Dispose()
                    cn1 = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Opens a second connection the same way FillReport does, runs errmsg as a scalar count
        ''' into totalROwCount, then runs strSQL and returns its reader. The connection cn1 and the
        ''' command dbc come back through ByRef, so the caller can run more queries on them and must
        ''' close cn1 itself. On any failure the error is logged and Nothing is returned, but cn1
        ''' may already be open.
        ''' </summary>
        Private Function OpenReader(ByVal FilePath As String, ByRef dbc As OleDbCommand,
                       ByVal strSQL As String, ByVal errmsg As String, ByRef cn1 As OleDbConnection, ByRef totalROwCount As Long) As OleDbDataReader

            Dim errtext As String

            Dim dbr As OleDbDataReader

            Dim isReaderOpen As Boolean = False


            Dim cm As OleDbCommand

            Dim ConStr As System.Text.StringBuilder
            Dim queryStr As String, dataStr As String

            errtext = String.Empty

            'db connection
            dataStr = ReportStrings.cxw
            queryStr = ""

            Try
                'make connection
                ConStr = New System.Text.StringBuilder(ReportStrings.csf)
                ConStr.Append(ActivityLogPath & ReportStrings.csg)
                ConStr.Append(ReportStrings.csh)

                cn1 = New OleDbConnection(ConStr.ToString)
                'Connection Open
                cn1.Open()

                ' This replaces whatever command the caller passed in; the caller's later scalar
                ' queries run on this new command.
                dbc = New OleDbCommand
                dbc.Connection = cn1
                dbc.CommandText = errmsg
                totalROwCount = Convert.ToInt64(dbc.ExecuteScalar())

                'running Query
                queryStr = strSQL
                cm = New OleDbCommand(queryStr, cn1)
                dbr = cm.ExecuteReader
                isReaderOpen = True

            Catch ex As Exception
                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.czs, ReportStrings.cwx, ex.Message)
            Finally
                ' Only the statement command is disposed; the reader and cn1 stay open for the
                ' caller, which closes both in its own Finally block.
                If cm IsNot Nothing Then
                    cm.Dispose()
                    cm = Nothing
                End If
            End Try

            ' dbr is still Nothing here if anything before ExecuteReader threw, and the caller
            ' checks for that before reading.
            Return dbr
        End Function

#End Region

    End Class

End Namespace
