' Copies activity-log rows from the database at ActivityLogPath into a destination database in
' slices, and handles several grid and option controls on the form. Both sync methods open one
' source reader, count its rows, then loop over slices of at most 65535 rows. For each slice they
' open a destination connection, fill a data adapter to get the table schema, and build a
' positional insert command. They then copy rows from the shared reader into the table and call
' da.Update to write them. The reader stays open across slices, so each slice resumes where the
' previous one stopped. Progress goes through ProgressReporter, the _pstop field ends copying
' early, and the event handlers toggle grid columns and sorting or forward checkbox states to
' reload and validation methods.
Imports System.Data.OleDb
Imports System.Text
Imports App.Wizard
Imports LoggerProvider

Namespace ActivityExport
Partial Public Class ActivityLogView
    Inherits ApplicationHost.BaseGridForm

#Region "   CompactDB  "
    ''' <summary>
    ''' Copies every row returned by the Strings2.fmc query into the destination, including the
    ''' Strings2.dai Double column, using GenerateExchangeDBPath to name each slice's target.
    ''' </summary>
    Private Sub SyncActivityLog(ByVal destination As String)
        ' Every disposable starts as Nothing so the Finally blocks can tell which objects were
        ' actually created before a failure.
        Dim da As OleDbDataAdapter = Nothing
        Dim ds As DataSet = Nothing
        Dim tbl As DataTable = Nothing
        Dim src As OleDbConnection = Nothing
        Dim reader As OleDbDataReader = Nothing
        Dim command As OleDbCommand = Nothing
        Dim sourcecommand As OleDbCommand = Nothing
        Dim dest As OleDbConnection = Nothing
        Dim template As StringBuilder

        Try
            ProgressReporter.UpdateProgressBar(Strings2.fma, 0)

            ' The source connection string is built by placing ActivityLogPath plus Strings2.dlg
            ' between two fixed pieces.
            template = New StringBuilder(Strings2.ªΕ)
            template.Append(ActivityLogPath & Strings2.dlg)
            template.Append(Strings2.ªΖ)

            src = New OleDbConnection(template.ToString)
            src.Open()

            Dim sourcerowcount As Long = 0
            sourcecommand = New OleDbCommand
            sourcecommand.Connection = src
            sourcecommand.CommandText = Strings2.fmb
            ' The scalar count decides how many slices are made. Convert.ToInt64 accepts whichever
            ' integer type the provider boxes.
            sourcerowcount = Convert.ToInt64(sourcecommand.ExecuteScalar)

            command = New OleDbCommand(Strings2.fmc, src)

            ' One reader is used for all slices. Each slice reads its share forward from the
            ' current position, so the count and the reader query must return the same rows for
            ' the slice sizes to match.
            reader = command.ExecuteReader()

            Dim rowOffset As Integer = 0
            ' This starting value is replaced on the first pass of the loop. It only matters for
            ' conversion, since CInt throws if the count exceeds Integer range.
            Dim rowCount As Integer = CInt(sourcerowcount)

            Try
                ' Splits the total into slices of at most 65535 rows. For example, 150000 rows
                ' gives slices of 65535, 65535 and 18930, with rowOffset 0, 1 and 2.
                Do Until sourcerowcount <= 0
                    If sourcerowcount >= 65535 Then
                        rowCount = 65535
                        sourcerowcount = (sourcerowcount - 65535)
                    Else
                        rowCount = CInt(sourcerowcount)
                        sourcerowcount = 0
                    End If

                    ' rowOffset is passed before it is incremented, so the first slice gets 0 and
                    ' each later slice gets the next number.
                    Dim generatedDBPath As String = GenerateExchangeDBPath(destination, rowOffset)
                    rowOffset += 1

                    ' Each slice opens a fresh connection on the destination string. The per-slice
                    ' path only appears inside the SQL text.
                    dest = New OleDbConnection(destination)
                    dest.Open()

                    ' The select text is made by placing the generated path between Strings2.flg
                    ' and Strings2.flh.
                    Dim tableName As String = Strings2.flg & generatedDBPath & Strings2.flh
                    da = New OleDbDataAdapter(tableName, dest)
                    ds = New DataSet()

                    ' Fill loads any existing target rows and the schema into the table. Rows
                    ' added later are in the Added state, so Update inserts only those.
                    da.Fill(ds, Strings2.fmd)
                    tbl = ds.Tables(0)

                    ' For TaskType Strings2.cwm, both the insert text and the parameters leave out
                    ' the Strings2.Ф column that the other branch includes.
                    If TaskType = Strings2.cwm Then
                        da.InsertCommand = New OleDbCommand(Strings2.hml & generatedDBPath & Strings2.fme, dest)
                        ' OleDb binds parameters by position, so the order of these Add calls must
                        ' match the placeholder order in the insert text. The source column tells
                        ' Update which row value feeds each parameter.
                        da.InsertCommand.Parameters.Add(Strings2.flk, OleDbType.VarChar, 1024, Strings2.љ)
                        da.InsertCommand.Parameters.Add(Strings2.fll, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxb
                        da.InsertCommand.Parameters.Add(Strings2.fmf, OleDbType.Double).SourceColumn = Strings2.dai
                        da.InsertCommand.Parameters.Add(Strings2.flm, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxd
                        da.InsertCommand.Parameters.Add(Strings2.fln, OleDbType.VarChar, 1024).SourceColumn = Strings2.cwt
                        da.InsertCommand.Parameters.Add(Strings2.flo, OleDbType.Date).SourceColumn = Strings2.ªΑ
                    Else
                        da.InsertCommand = New OleDbCommand(Strings2.hml & generatedDBPath & Strings2.fmg, dest)
                        da.InsertCommand.Parameters.Add(Strings2.flq, OleDbType.VarChar, 1024, Strings2.Ф)
                        da.InsertCommand.Parameters.Add(Strings2.flk, OleDbType.VarChar, 1024, Strings2.љ)
                        da.InsertCommand.Parameters.Add(Strings2.fll, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxb
                        da.InsertCommand.Parameters.Add(Strings2.fmf, OleDbType.Double).SourceColumn = Strings2.dai
                        da.InsertCommand.Parameters.Add(Strings2.flm, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxd
                        da.InsertCommand.Parameters.Add(Strings2.fln, OleDbType.VarChar, 1024).SourceColumn = Strings2.cwt
                        da.InsertCommand.Parameters.Add(Strings2.flo, OleDbType.Date).SourceColumn = Strings2.ªΑ
                    End If

                    Dim currentrow As Long = 0
                    Dim totalrows As Long = rowCount

                    Try

                        ProgressReporter.ShowProgressBar(True)

                        ' If a slice has no rows to copy, the copy and Update are skipped, but the
                        ' progress timer is still stopped and the bar set to 100.
                        If totalrows > 0 And Not reader Is Nothing Then

                            If TaskType = Strings2.cwm Then
                                ' currentrow is tested before Read, so when a slice fills up no
                                ' extra row is pulled from the reader and lost. The next slice
                                ' picks up at that row.
                                Do While (currentrow < totalrows AndAlso reader.Read())
                                    ' The stop flag is checked after Read, so the row just read is
                                    ' not added. Rows added before the stop are still written by
                                    ' the Update below.
                                    If _pstop Then
                                        Exit Do
                                    End If
                                    Dim dr As DataRow = tbl.NewRow()
                                    ' A null path value is replaced with Strings2.dtp before it is
                                    ' stored.
                                    Dim updatedpath As String = Strings2.dtp
                                    If reader.Item(Strings2.cxb) IsNot DBNull.Value Then
                                        updatedpath = CStr(reader.Item(Strings2.cxb))
                                    End If
                                    dr.Item(Strings2.љ) = reader.Item(Strings2.љ)
                                    dr.Item(Strings2.cxb) = updatedpath
                                    dr.Item(Strings2.dai) = reader.Item(Strings2.dai)
                                    dr.Item(Strings2.cxd) = reader.Item(Strings2.cxd)
                                    dr.Item(Strings2.cwt) = reader.Item(Strings2.cwt)
                                    dr.Item(Strings2.ªΑ) = reader.Item(Strings2.ªΑ)
                                    tbl.Rows.Add(dr)
                                    currentrow = currentrow + 1
                                    ' The percentage is rounded by CInt and reported only on
                                    ' multiples of 5. For example, 10 of 200 rows gives 5, and 11
                                    ' of 200 gives 5.5, which rounds to 6 and is not reported.
                                    Dim l_cnt As Integer = CInt(currentrow / totalrows * 100)
                                    If l_cnt Mod 5 = 0 Then
                                        ProgressReporter.UpdateProgressBar(Strings2.fma, l_cnt)
                                    End If


                                Loop
                            Else
                                ' Here Read runs before _pstop is tested, so on a stop one row is
                                ' read and left uncopied, just as in the branch above.
                                Do While (currentrow < totalrows AndAlso (reader.Read() AndAlso Not _pstop))
                                    Dim dr As DataRow = tbl.NewRow()
                                    Dim updatedpath As String = Strings2.dtp
                                    If reader.Item(Strings2.cxb) IsNot DBNull.Value Then
                                        updatedpath = CStr(reader.Item(Strings2.cxb))
                                    End If
                                    dr.Item(Strings2.Ф) = reader.Item(Strings2.Ф)
                                    dr.Item(Strings2.љ) = reader.Item(Strings2.љ)
                                    dr.Item(Strings2.cxb) = updatedpath
                                    dr.Item(Strings2.dai) = reader.Item(Strings2.dai)
                                    dr.Item(Strings2.cxd) = reader.Item(Strings2.cxd)
                                    dr.Item(Strings2.cwt) = reader.Item(Strings2.cwt)
                                    dr.Item(Strings2.ªΑ) = reader.Item(Strings2.ªΑ)
                                    tbl.Rows.Add(dr)
                                    currentrow = currentrow + 1

                                    Dim l_cnt As Integer = CInt(currentrow / totalrows * 100)
                                    If l_cnt Mod 5 = 0 Then
                                        ProgressReporter.UpdateProgressBar(Strings2.fma, (CInt((currentrow / totalrows) * 100)))
                                    End If
                                Loop
                            End If

                            'update progress bar
                            ProgressReporter.UpdateProgressBar(Strings2.fls, 100)
                            ' The progress timer runs while Update performs one insert per added
                            ' row, which can take a while for 65535 rows.
                            ProgressReporter.StartProgressBarTimer(True)
                            da.Update(ds, Strings2.fmd)

                        End If

                        ' The timer is stopped whether or not rows were written, so the bar does
                        ' not keep animating after an empty slice.
                        ProgressReporter.StartProgressBarTimer(False)

                        ProgressReporter.UpdateProgressBar(Strings2.fle, 100)

                    Catch ex As Exception
                        ' A failure in one slice is logged and shown, and then the outer loop goes
                        ' on to the next slice with the reader wherever it stopped.
                        LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.fmh, New Object() {Strings2.flu, ex.Message})
                        MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.fmi, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    ' The destination connection is closed at the end of each slice, so the next
                    ' pass can open a new one.
                    If Not dest Is Nothing Then
                        If dest.State <> ConnectionState.Closed Then
                            dest.Close()
                        End If
                        dest.Dispose()
                        dest = Nothing
                    End If

                Loop

            Catch ex As Exception
                ' This catches failures outside the per-slice block, such as opening the
                ' destination or filling the adapter. It stops all remaining slices.
                LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.fmh, New Object() {Strings2.flw, ex.Message})
                MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.flx, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Only the adapter, table and dataset from the last slice are still referenced
                ' here. The connection is closed again in case a failure skipped the per-slice
                ' close.
                If Not da Is Nothing Then
                    da.Dispose()
                    da = Nothing
                End If

                If Not tbl Is Nothing Then
                    tbl.Dispose()
                    tbl = Nothing
                End If

                If Not ds Is Nothing Then
                    ds.Dispose()
                    ds = Nothing
                End If

                If Not dest Is Nothing Then
                    If dest.State <> ConnectionState.Closed Then
                        dest.Close()
                    End If
                    dest.Dispose()
                    dest = Nothing
                End If

            End Try

        Catch ex As Exception
            ' This catches failures before slicing starts, such as opening the source or running
            ' the count query.
            LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.fmh, New Object() {Strings2.fly, ex.Message})
            MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.fmj, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            template = Nothing

            If Not sourcecommand Is Nothing Then
                sourcecommand.Dispose()
                sourcecommand = Nothing
            End If

            If Not command Is Nothing Then
                command.Dispose()
                command = Nothing
            End If

            ' The reader is closed before its connection, since an open reader holds that
            ' connection busy.
            If Not reader Is Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
                reader = Nothing
            End If

            If Not src Is Nothing Then
                If src.State <> ConnectionState.Closed Then
                    src.Close()
                End If
                src.Dispose()
                src = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Works like SyncActivityLog, but takes its count and rows from the Strings2.flf and
    ''' Strings2.ªγ queries, names targets with GenerateDBPath, and never copies the Strings2.dai
    ''' Double column.
    ''' </summary>
    Private Sub SyncActivityLogFiltered(ByVal destination As String)
        Dim da As OleDbDataAdapter = Nothing
        Dim ds As DataSet = Nothing
        Dim tbl As DataTable = Nothing
        Dim src As OleDbConnection = Nothing
        Dim template As StringBuilder
        Dim reader As OleDbDataReader = Nothing
        Dim command As OleDbCommand = Nothing
        Dim sourcerowcount As Long
        Dim sourcecommand As OleDbCommand = Nothing
        Dim dest As OleDbConnection = Nothing

        Try
            ' The bar is reset with the Strings2.fle label, which this method also uses for
            ' progress in the Strings2.cwm branch.
            ProgressReporter.UpdateProgressBar(Strings2.fle, 0)

            template = New StringBuilder(Strings2.ªΕ)
            template.Append(ActivityLogPath & Strings2.dlg)
            template.Append(Strings2.ªΖ)

            src = New OleDbConnection(template.ToString)
            src.Open()
            sourcerowcount = 0
            sourcecommand = New OleDbCommand()
            sourcecommand.Connection = src
            sourcecommand.CommandText = Strings2.flf
            ' The filtered count must match the rows the Strings2.ªγ reader returns, because slice
            ' sizes are taken from it.
            sourcerowcount = Convert.ToInt64(sourcecommand.ExecuteScalar)
            command = New OleDbCommand(Strings2.ªγ, src)

            reader = command.ExecuteReader()


            Dim rowOffset As Integer = 0
            Dim rowCount As Integer = CInt(sourcerowcount)
            Try
                ' Slices are split exactly as in SyncActivityLog: for example, 70000 rows gives
                ' 65535 and then 4465.
                Do Until sourcerowcount <= 0
                    If sourcerowcount >= 65535 Then
                        rowCount = 65535
                        sourcerowcount = (sourcerowcount - 65535)
                    Else
                        rowCount = CInt(sourcerowcount)
                        sourcerowcount = 0
                    End If
                    Dim generatedDBPath As String = GenerateDBPath(destination, rowOffset)
                    rowOffset += 1
                    dest = New OleDbConnection(destination)
                    dest.Open()
                    Dim tableName As String = Strings2.flg & generatedDBPath & Strings2.flh
                    da = New OleDbDataAdapter(tableName, dest)
                    ds = New DataSet()
                    ' The table is named Strings2.fli here, and the Update call below must use the
                    ' same name.
                    da.Fill(ds, Strings2.fli)
                    tbl = ds.Tables(0)

                    ' Both insert layouts leave out the Strings2.dai column. The Strings2.cwm
                    ' layout also leaves out Strings2.Ф, so parameter order must still match each
                    ' insert text's placeholders.
                    If TaskType = Strings2.cwm Then
                        da.InsertCommand = New OleDbCommand(Strings2.hml & generatedDBPath & Strings2.flj, dest)
                        da.InsertCommand.Parameters.Add(Strings2.flk, OleDbType.VarChar, 1024, Strings2.љ)
                        da.InsertCommand.Parameters.Add(Strings2.fll, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxb
                        da.InsertCommand.Parameters.Add(Strings2.flm, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxd
                        da.InsertCommand.Parameters.Add(Strings2.fln, OleDbType.VarChar, 1024).SourceColumn = Strings2.cwt
                        da.InsertCommand.Parameters.Add(Strings2.flo, OleDbType.Date).SourceColumn = Strings2.ªΑ
                    Else
                        da.InsertCommand = New OleDbCommand(Strings2.hml & generatedDBPath & Strings2.flp, dest)
                        da.InsertCommand.Parameters.Add(Strings2.flq, OleDbType.VarChar, 1024, Strings2.Ф)
                        da.InsertCommand.Parameters.Add(Strings2.flk, OleDbType.VarChar, 1024, Strings2.љ)
                        da.InsertCommand.Parameters.Add(Strings2.fll, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxb
                        da.InsertCommand.Parameters.Add(Strings2.flm, OleDbType.VarChar, 1024).SourceColumn = Strings2.cxd
                        da.InsertCommand.Parameters.Add(Strings2.fln, OleDbType.VarChar, 1024).SourceColumn = Strings2.cwt
                        da.InsertCommand.Parameters.Add(Strings2.flo, OleDbType.Date).SourceColumn = Strings2.ªΑ
                    End If

                    Dim currentrow As Long = 0
                    Dim totalrows As Long = rowCount

                    Try

                        ProgressReporter.ShowProgressBar(True)

                        ' The And operator evaluates both tests, which makes no difference here
                        ' because neither test has side effects.
                        If totalrows > 0 And Not reader Is Nothing Then

                            If TaskType = Strings2.cwm Then
                                Dim updatedpath As String = Strings2.dtp
                                ' Here the stop flag is tested after Read, so a stop drops the row
                                ' just read, as in the unfiltered method.
                                Do While (currentrow < totalrows AndAlso reader.Read() AndAlso Not _pstop)
                                    Dim dr As DataRow = tbl.NewRow()
                                    ' updatedpath is declared outside the loop, so it is reset on
                                    ' every row to keep one row's path from carrying into the
                                    ' next.
                                    updatedpath = Strings2.dtp
                                    If reader.Item(Strings2.cxb) IsNot DBNull.Value Then
                                        updatedpath = CStr(reader.Item(Strings2.cxb))
                                    End If
                                    dr.Item(Strings2.љ) = reader.Item(Strings2.љ)
                                    dr.Item(Strings2.cxb) = updatedpath
                                    dr.Item(Strings2.cxd) = reader.Item(Strings2.cxd)
                                    dr.Item(Strings2.cwt) = reader.Item(Strings2.cwt)
                                    dr.Item(Strings2.ªΑ) = reader.Item(Strings2.ªΑ)
                                    tbl.Rows.Add(dr)
                                    currentrow = currentrow + 1
                                    'update progress bar
                                    Dim l_cnt As Integer = CInt(currentrow / totalrows * 100)
                                    If l_cnt Mod 5 = 0 Then
                                        ProgressReporter.UpdateProgressBar(Strings2.fle, l_cnt)
                                    End If

                                Loop

                            Else
                                Dim updatedpath As String = Strings2.dtp
                                Do While (currentrow < totalrows AndAlso (reader.Read() AndAlso Not _pstop))
                                    Dim dr As DataRow = tbl.NewRow()
                                    updatedpath = Strings2.dtp
                                    If reader.Item(Strings2.cxb) IsNot DBNull.Value Then
                                        updatedpath = CStr(reader.Item(Strings2.cxb))
                                    End If
                                    dr.Item(Strings2.Ф) = reader.Item(Strings2.Ф)
                                    dr.Item(Strings2.љ) = reader.Item(Strings2.љ)
                                    dr.Item(Strings2.cxb) = updatedpath
                                    dr.Item(Strings2.cxd) = reader.Item(Strings2.cxd)
                                    dr.Item(Strings2.cwt) = reader.Item(Strings2.cwt)
                                    dr.Item(Strings2.ªΑ) = reader.Item(Strings2.ªΑ)
                                    tbl.Rows.Add(dr)
                                    currentrow = currentrow + 1
                                    'update progress bar
                                    Dim l_cnt As Integer = CInt(currentrow / totalrows * 100)
                                    If l_cnt Mod 5 = 0 Then
                                        ' This branch reports progress under the Strings2.flr
                                        ' label, which is also used for the final 100 below.
                                        ProgressReporter.UpdateProgressBar(Strings2.flr, (CInt((currentrow / totalrows) * 100)))
                                    End If
                                Loop
                            End If
                            ProgressReporter.UpdateProgressBar(Strings2.fls, 100)
                            ProgressReporter.StartProgressBarTimer(True)
                            ' Update writes only the rows added in this slice, using the insert
                            ' command chosen above.
                            da.Update(ds, Strings2.fli)


                        End If


                        ProgressReporter.StartProgressBarTimer(False)

                        ProgressReporter.UpdateProgressBar(Strings2.flr, 100)

                    Catch ex As Exception
                        ' A slice failure is logged under Strings2.flt and shown, and the next
                        ' slice still runs.
                        LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.flt, New Object() {Strings2.flu, ex.Message})
                        MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.flv, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                    If Not dest Is Nothing Then
                        If dest.State <> ConnectionState.Closed Then
                            dest.Close()
                        End If
                        dest.Dispose()
                        dest = Nothing
                    End If
                Loop
            Catch ex As Exception
                ' A failure outside the per-slice block ends all remaining slices.
                LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.flt, New Object() {Strings2.flw, ex.Message})
                MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.flx, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If Not da Is Nothing Then
                    da.Dispose()
                    da = Nothing
                End If

                If Not tbl Is Nothing Then
                    tbl.Dispose()
                    tbl = Nothing
                End If

                If Not ds Is Nothing Then
                    ds.Dispose()
                    ds = Nothing
                End If

                If Not dest Is Nothing Then
                    If dest.State <> ConnectionState.Closed Then
                        dest.Close()
                    End If
                    dest.Dispose()
                    dest = Nothing
                End If
            End Try
        Catch ex As Exception
            ' Failures while opening the source, counting, or starting the reader land here.
            ' Cleanup still runs in the Finally.
            LogManager.GetLogger().WriteToLog(Strings2.fkp, Strings2.flt, New Object() {Strings2.fly, ex.Message})
            MessageBox.Show(CType(ProgressReporter.GetOwnerWindow(), IWin32Window), ex.Message, Strings2.flz, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            template = Nothing

            If Not sourcecommand Is Nothing Then
                sourcecommand.Dispose()
                sourcecommand = Nothing
            End If

            If Not command Is Nothing Then
                command.Dispose()
                command = Nothing
            End If

            If Not reader Is Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
                reader = Nothing
            End If

            If Not src Is Nothing Then
                If src.State <> ConnectionState.Closed Then
                    src.Close()
                End If
                src.Dispose()
                src = Nothing
            End If

        End Try
    End Sub
#End Region

#Region "  Events  "
    ''' <summary>
    ''' For TaskTypes other than Strings2.cwm and Strings2.cwn, shows one of two alternative columns
    ''' in the first grid and sorts by it. The choice depends on whether cmbColumnsOne has index 1
    ''' selected.
    ''' </summary>
    Private Sub ApplyGridSortOnSelection(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' The grid is reached through the host control's ContentView. The casts throw if the
            ' control or its content has a different type, and that error is caught below.
            Dim dg As System.Windows.Forms.DataGridView = CType(CType(Me.m_activitygrid, ReportData.GridHostControl).ContentView, DataGridView)
            If TaskType <> Strings2.cwm And TaskType <> Strings2.cwn Then

                ' Index 1 shows Strings2.flb and sorts by Strings2.Ф. Any other index shows
                ' Strings2.fla and sorts by it.
                Dim showTitleInReport As Boolean = (Me.cmbColumnsOne.SelectedIndex = 1)
                ' Columns are looked up by name only when the grid has columns, so an unbound grid
                ' is left alone.
                If dg.Columns.Count > 0 Then
                    If showTitleInReport Then

                        dg.Columns(Strings2.fla).Visible = False
                        dg.Columns(Strings2.flb).Visible = True
                        dg.Sort(dg.Columns(Strings2.Ф), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        dg.Columns(Strings2.fla).Visible = True
                        dg.Columns(Strings2.flb).Visible = False
                        dg.Sort(dg.Columns(Strings2.fla), System.ComponentModel.ListSortDirection.Ascending)

                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors such as a missing named column are only logged and the grid is left as it
            ' was.
            LogManager.GetLogger().WriteToLog(Strings2.ebu, Strings2.fld, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors ApplyGridSortOnSelection for ActivityGridTwo, driven by cmbColumnsTwo. The
    ''' column-count check sits inside each branch, which gives the same effect.
    ''' </summary>
    Private Sub ApplyGridSortOnCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim dg As System.Windows.Forms.DataGridView = CType(CType(Me.ActivityGridTwo, ReportData.GridHostControl).ContentView, DataGridView)

            ' When TaskType is Strings2.cwm or Strings2.cwn, the grid is not changed.
            If TaskType <> Strings2.cwm And TaskType <> Strings2.cwn Then

                Dim showTitleInReport As Boolean = (Me.cmbColumnsTwo.SelectedIndex = 1)
                If showTitleInReport Then
                    If dg.Columns.Count > 0 Then

                        dg.Columns(Strings2.fla).Visible = False
                        dg.Columns(Strings2.flb).Visible = True
                        dg.Sort(dg.Columns(Strings2.Ф), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                Else
                    If dg.Columns.Count > 0 Then
                        dg.Columns(Strings2.fla).Visible = True
                        dg.Columns(Strings2.flb).Visible = False
                        dg.Sort(dg.Columns(Strings2.fla), System.ComponentModel.ListSortDirection.Ascending)

                    End If
                End If

            End If

        Catch ex As Exception
            ' Failures are logged under Strings2.flc, separately from the first grid's handler.
            LogManager.GetLogger().WriteToLog(Strings2.ebu, Strings2.flc, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the second grid with the inverse of chkAllColumnsTwo as the first argument and True
    ''' as the second.
    ''' </summary>
    Private Sub OnFilterOneChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadAllColumnsForActivityGridTwo(Not Me.chkAllColumnsTwo.Checked, True)
    End Sub

    ''' <summary>
    ''' Does exactly the same as OnFilterOneChanged, so both filter controls refresh the second grid
    ''' the same way.
    ''' </summary>
    Private Sub OnFilterTwoChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadAllColumnsForActivityGridTwo(Not Me.chkAllColumnsTwo.Checked, True)
    End Sub

    ''' <summary>
    ''' Passes the current states of the column-header, append and two option controls to
    ''' ValidateUserActivity in that order.
    ''' </summary>
    Private Sub OnOptionsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateUserActivity(Me.chkincludecolumnheader.Checked, Me.chkAppend.Checked, Me.optTotalDocFree.Checked, Me.optTotalDocOcclusion.Checked)
    End Sub

    ''' <summary>
    ''' Reloads the second grid using the header and footer checkbox states as its two arguments.
    ''' </summary>
    Private Sub OnSortOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadAllColumnsForActivityGridTwo(Me.chkheader.Checked, Me.chkfooter.Checked)
    End Sub
#End Region
End Class
End Namespace
