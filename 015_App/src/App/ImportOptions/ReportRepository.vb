' Reads import-run records and per-status counts for one saves library over OLE DB, building every
' SQL statement by joining StringTable fragments with the library name. The two-argument
' constructor fills four status counters once. The public record methods pick a list query and
' pass it to a private reader loop, which turns each row into a string array through one of two
' row mappers. The richer mapper runs four more queries for each parent row (two counts and two
' sums), each on a new connection while the reader's connection is still open. Every method
' catches and logs its own exceptions and returns what it gathered, so callers get empty lists or
' zeros instead of errors.
Imports System.Data.OleDb
Imports App.Strings
Imports Logging

Namespace App.ImportOptions
Public Class ReportRepository
    ''' <summary>
    ''' Only the constructors set these, and every query reads them; the library name is joined into
    ''' each SQL string.
    ''' </summary>
    Private connectionString As String
    Private savesReportsLibraryName As String
    ''' <summary>
    ''' These status values feed both the counters and the three filtered record lists, so a count
    ''' and its matching list use the same status text.
    ''' </summary>
    Private warningModeOfAction As String = StringTable.WarningStatus()
    Private errorModeOfAction As String = StringTable.ErrorStatus()
    Private ignoredModeOfAction As String = StringTable.IgnoredStatus()
    Private successModeOfAction As String = StringTable.SuccessStatus()

    ''' <summary>
    ''' Only the two-argument constructor fills the counters. After the parameterless constructor,
    ''' or when a count query fails, they stay 0.
    ''' </summary>
    Public ReadOnly Property SuccessCount() As Integer
        Get
            Return _successCount
        End Get
    End Property
    Public ReadOnly Property IgnoredCount() As Integer
        Get
            Return _ignoredCount
        End Get
    End Property
    Public ReadOnly Property WarningCount() As Integer
        Get
            Return _warningCount
        End Get
    End Property
    Public ReadOnly Property ErrorCount() As Integer
        Get
            Return _errorCount
        End Get
    End Property
    Private _successCount As Integer
    Private _ignoredCount As Integer
    Private _warningCount As Integer
    Private _errorCount As Integer

    ''' <summary>
    ''' Leaves the connection settings empty and loads no counts, so all four counters read 0.
    ''' </summary>
    Public Sub New()
        connectionString = String.Empty
        savesReportsLibraryName = String.Empty
    End Sub
    Public Sub New(ByVal connectionString As String, ByVal savesLibraryName As String)
        Me.connectionString = connectionString
        savesReportsLibraryName = savesLibraryName
        ' Counts are loaded once, here. Nothing in the class refreshes them later.
        LoadRunHistoryCounts()
    End Sub
    ''' <summary>
    ''' Runs one scalar count per status on a single open connection and reuses one command. The
    ''' order matters when a query fails: if the warning query throws, the error count is already
    ''' set, but the warning, ignored and success counts stay 0.
    ''' </summary>
    Private Sub LoadRunHistoryCounts()
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim command As OleDbCommand = New OleDbCommand()
                Dim listUrl As String = StringTable.CountQueryStart() & savesReportsLibraryName & StringTable.RunHistoryListPath()
                conn.Open()
                command.Connection = conn
                ' StatusCountQuery is used as a format string, with the list path and a status
                ' value as its two arguments.
                command.CommandText = String.Format(StringTable.StatusCountQuery(), listUrl, errorModeOfAction)
                _errorCount = Convert.ToInt32(command.ExecuteScalar())
                command.CommandText = String.Format(StringTable.StatusCountQuery(), listUrl, warningModeOfAction)
                _warningCount = Convert.ToInt32(command.ExecuteScalar())

                command.CommandText = String.Format(StringTable.StatusCountQuery(), listUrl, ignoredModeOfAction)
                _ignoredCount = Convert.ToInt32(command.ExecuteScalar())

                command.CommandText = String.Format(StringTable.StatusCountQuery(), listUrl, successModeOfAction)
                Dim success = command.ExecuteScalar.ToString()
                _successCount = Convert.ToInt32(success)
                command.Dispose()
                conn.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.LoadCountsMethodName(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the rows whose title field matches the given value, using the counting mapper. Each
    ''' type-1 row therefore costs four extra queries.
    ''' </summary>
    Public Function GetRecordsByFilter(ByVal saveFieldForTitleName As String) As List(Of String())
        Dim reportInformation As New List(Of String())
        Try
            Using con As OleDbConnection = New OleDbConnection(connectionString)
                ' Single quotes are doubled so the value stays inside the SQL string literal; a
                ' title such as Q1's totals becomes Q1''s totals.
                Dim selectCommand As String = String.Concat(StringTable.FilterQueryStart(), savesReportsLibraryName, StringTable.FilterQueryMiddle(), saveFieldForTitleName.Replace("'", "''"), StringTable.FilterQueryEnd())
                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.CommandText = selectCommand
                cmd.Connection = con
                con.Open()
                ' The reader stays open while the mapper opens its own connections for the per-row
                ' child queries.
                Dim dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read
                    reportInformation.Add(GetItemPropertiesOfReportOrRunHistory(dr).ToArray())
                End While
                dr.Close()
                cmd.Dispose()
                con.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetRecordsByFilterMethodName(), ex.Message)
        End Try
        Return reportInformation
    End Function
    ''' <summary>
    ''' The source list depends on IsServerOnline. With at least one scheduled task, the result is
    ''' the other-jobs rows followed by the advanced-jobs rows; otherwise it is the run-history
    ''' rows. IsServerOnline returns False on any error, so a failed check falls back to run
    ''' history.
    ''' </summary>
    Public Function GetRecords() As List(Of String())
        Dim listItems = New List(Of String())
        Try
            If IsServerOnline() Then
                Dim selectCommand As String = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.OtherJobsListPath()
                listItems = GetListUrlOfRunHistoryOrScheduledJob(selectCommand)
                selectCommand = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.AdvancedJobsListPath()
                Dim advancedReport = GetListUrlOfRunHistoryOrScheduledJob(selectCommand)
                ' The count check only skips an empty AddRange; the combined list is the same
                ' either way.
                If advancedReport.Count > 0 Then
                    listItems.AddRange(advancedReport)
                End If
            Else
                Dim selectCommand As String = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.RunHistoryListPath()
                listItems = GetListUrlOfRunHistoryOrScheduledJob(selectCommand)
            End If
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function
    ''' <summary>
    ''' Returns the rows whose status equals the ignored value. It uses the mapper that issues no
    ''' per-row queries, so those rows carry no child counts or sums.
    ''' </summary>
    Public Function GetIgnoredRecords() As List(Of String())
        Dim listItems = New List(Of String())
        Try
            ' The trailing empty string adds nothing; the query is StatusFilter followed directly
            ' by the status value.
            Dim selectCommand As Object = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.StatusFilter() & ignoredModeOfAction & ""
            listItems = GetRecordsWithoutCounts(CStr(selectCommand))
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetIgnoredRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function
    ''' <summary>
    ''' Shared reader loop for the three status lists. It matches
    ''' GetListUrlOfRunHistoryOrScheduledJob, except that rows go through the mapper that makes no
    ''' database calls. A failure part-way returns the rows read so far.
    ''' </summary>
    Private Function GetRecordsWithoutCounts(ByVal Sqlstring As String) As List(Of String())
        Dim listItems = New List(Of String())
        Try
            Using con As OleDbConnection = New OleDbConnection(connectionString)
                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = con
                cmd.CommandText = Sqlstring
                con.Open()
                Dim dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read
                    listItems.Add(GetItemPropertiesWithoutCounts(dr).ToArray())
                End While
                dr.Close()
                cmd.Dispose()
                con.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.QueryRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function
    ''' <summary>
    ''' Same as GetIgnoredRecords, with the warning status.
    ''' </summary>
    Public Function GetWarningRecords() As List(Of String())
        Dim listItems = New List(Of String())
        Try
            Dim selectCommand As Object = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.StatusFilter() & warningModeOfAction & ""
            listItems = GetRecordsWithoutCounts(CStr(selectCommand))
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetWarningRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function
    ''' <summary>
    ''' Same as GetIgnoredRecords, with the error status.
    ''' </summary>
    Public Function GetErrorRecords() As List(Of String())
        Dim listItems = New List(Of String())
        Try
            Dim selectCommand As Object = StringTable.SelectQueryStart() & savesReportsLibraryName & StringTable.StatusFilter() & errorModeOfAction & ""
            listItems = GetRecordsWithoutCounts(CStr(selectCommand))
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetErrorRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function

    ''' <summary>
    ''' Reader loop behind GetRecords. It logs under the GetRecords method name, and a failure
    ''' part-way returns the rows already mapped.
    ''' </summary>
    Private Function GetListUrlOfRunHistoryOrScheduledJob(ByVal Sqlstring As String) As List(Of String())
        Dim listItems = New List(Of String())
        Try
            Using con As OleDbConnection = New OleDbConnection(connectionString)
                Dim selectCommand As String = Sqlstring
                Dim cmd As OleDbCommand = New OleDbCommand
                cmd.Connection = con
                cmd.CommandText = selectCommand
                con.Open()
                Dim dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read

                    listItems.Add(GetItemPropertiesOfReportOrRunHistory(dr).ToArray())
                End While
                dr.Close()
                cmd.Dispose()

                con.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetRecordsMethodName(), ex.Message)
        End Try
        Return listItems
    End Function
    ''' <summary>
    ''' Counts the rows linked to the given id. The id is inserted twice, once after
    ''' ChildQueryCondition and once after ChildQueryAlternative, so both conditions test the same
    ''' value. Returns 0 on any failure.
    ''' </summary>
    Private Function GetCountOfReportHavingIDEqualToParentList(ByVal parentListId As String) As Integer
        Dim count As Integer = 0
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim selectQuery As String = String.Concat(StringTable.ChildCountQueryStart(), savesReportsLibraryName, StringTable.ChildQueryCondition(),
                                                          parentListId, StringTable.ChildQueryAlternative(),
                                                          parentListId, StringTable.ChildQueryEnd())
                Dim command As OleDbCommand = New OleDbCommand()
                command.CommandText = selectQuery
                command.Connection = conn
                conn.Open()
                count = Convert.ToInt32(command.ExecuteScalar())
                command.Dispose()
                conn.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.CountMethodName(), ex.Message)
        End Try
        Return count
    End Function
    ''' <summary>
    ''' Reports the library as online when the scheduled-task count is above zero. A zero count, a
    ''' connection failure and a query error all give False, because count keeps its starting 0.
    ''' </summary>
    Private Function IsServerOnline() As Boolean
        Dim count As Integer = 0
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim sqlQueryCountForScheduledTask As String
                sqlQueryCountForScheduledTask = StringTable.CountQueryStart() & savesReportsLibraryName & StringTable.ScheduledTaskCountPath()
                Dim command1 As OleDbCommand = New OleDbCommand()
                command1.Connection = conn
                command1.CommandText = sqlQueryCountForScheduledTask
                conn.Open()
                count = Convert.ToInt32(command1.ExecuteScalar())
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.CountMethodName(), ex.Message)
        End Try
        Return (count > 0)
    End Function
    ''' <summary>
    ''' Works like the parent-list count, but with the single condition built from ChildIdCondition
    ''' and the value. Returns 0 on failure.
    ''' </summary>
    Private Function GetCountIDEqualToZero(ByVal value As String) As Integer
        Dim count As Integer = 0
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim selectQuery As String = String.Concat(StringTable.ChildCountQueryStart(), savesReportsLibraryName, StringTable.ChildIdCondition(), value, StringTable.ChildQueryEnd())
                Dim command As OleDbCommand = New OleDbCommand()
                command.CommandText = selectQuery
                command.Connection = conn
                conn.Open()
                count = Convert.ToInt32(command.ExecuteScalar())
                command.Dispose()
                conn.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.CountMethodName(), ex.Message)
        End Try
        Return count
    End Function
    ''' <summary>
    ''' Sums one value over the same row set that GetCountOfReportHavingIDEqualToParentList counts,
    ''' since it uses the same condition fragments. Returns 0 on failure.
    ''' </summary>
    Private Function GetFirstSum(ByVal parentListId As String) As Double
        Dim total As Double = 0
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim selectQuery As String = String.Concat(StringTable.FirstSumQueryStart(), savesReportsLibraryName, StringTable.ChildQueryCondition(),
                                                          parentListId, StringTable.ChildQueryAlternative(),
                                                          parentListId, StringTable.ChildQueryEnd())
                Dim command As OleDbCommand = New OleDbCommand()
                command.CommandText = selectQuery
                command.Connection = conn
                conn.Open()
                ' IIf always evaluates both arguments, so ExecuteScalar runs twice. The first
                ' result decides whether a DBNull sum maps to DefaultNumber, and the second result
                ' is the value used otherwise.
                total = Convert.ToDouble(IIf(command.ExecuteScalar() Is DBNull.Value, StringTable.DefaultNumber(), command.ExecuteScalar()))
                command.Dispose()
                conn.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.SumMethodName(), ex.Message)
        End Try
        Return total
    End Function
    ''' <summary>
    ''' Same as GetFirstSum, but with the second-sum query start.
    ''' </summary>
    Private Function GetSecondSum(ByVal parentListId As String) As Double
        Dim total As Double = 0
        Try
            Using conn As OleDbConnection = New OleDbConnection(connectionString)
                Dim selectQuery As String = String.Concat(StringTable.SecondSumQueryStart(), savesReportsLibraryName, StringTable.ChildQueryCondition(),
                                                          parentListId, StringTable.ChildQueryAlternative(),
                                                          parentListId, StringTable.ChildQueryEnd())
                Dim command As OleDbCommand = New OleDbCommand()
                command.CommandText = selectQuery
                command.Connection = conn
                conn.Open()
                total = Convert.ToDouble(IIf(command.ExecuteScalar() Is DBNull.Value, StringTable.DefaultNumber(), command.ExecuteScalar()))
                command.Dispose()
                conn.Close()
            End Using
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.SumMethodName(), ex.Message)
        End Try
        Return total
    End Function
    ''' <summary>
    ''' Maps the current row to 14 strings in a fixed order that callers index by position: url,
    ''' title, counts text, second value, detail, extra, two status-dependent slots, status,
    ''' preferred-or-fallback, last, item type, id and the has-children flag. An exception at any
    ''' step is logged and the partial list is returned, so an array can be shorter than 14.
    ''' </summary>
    Private Function GetItemPropertiesOfReportOrRunHistory(ByVal dr As OleDbDataReader) As List(Of String)
        Dim properties As New List(Of String)
        Try
            ' A DBNull item type is replaced by DefaultNumber before conversion. IIf still
            ' evaluates the ToString branch, which yields an empty string for DBNull.
            Dim itemType As Integer = Convert.ToInt32(IIf(dr(StringTable.ItemTypeColumn()) Is DBNull.Value, StringTable.DefaultNumber(), dr(StringTable.ItemTypeColumn()).ToString()))
            Dim hasChildren As Boolean = False
            Dim firstValue As String = String.Empty
            Dim secondValue As String = String.Empty
            Dim itemId As String = String.Empty
            Dim countsText As String = String.Empty
            itemId = dr(StringTable.IdColumn()).ToString()
            ' Type-1 rows are parents, so their counts and sums come from child queries instead of
            ' the row itself. For example, 3 rows by id and 0 by parent list give hasChildren True
            ' and a counts text formatted with 3 and 0.
            If itemType = 1 Then
                Dim childCount As Integer = GetCountIDEqualToZero(itemId)
                Dim otherCount As Integer = GetCountOfReportHavingIDEqualToParentList(itemId)
                firstValue = GetFirstSum(itemId).ToString(StringTable.NumberFormat())
                secondValue = GetSecondSum(itemId).ToString(StringTable.NumberFormat())
                hasChildren = (childCount > 0 OrElse otherCount > 0)
                countsText = String.Format(StringTable.CountsFormat(), childCount, otherCount)
            Else
                secondValue = Convert.ToDouble(dr(StringTable.SecondValueColumn())).ToString(StringTable.NumberFormat())
                firstValue = Convert.ToDouble(dr(StringTable.FirstValueColumn())).ToString(StringTable.NumberFormat())
                countsText = StringTable.NoCountsText()
                hasChildren = False
            End If
            Dim url As String = dr(StringTable.UrlColumn()).ToString()
            ' A URL ending in UrlSuffix, in any letter case, is cut back to the text before its
            ' last '/'. A URL with no '/' gives Substring a length of -1, which throws and ends
            ' the row at the catch.
            If url.EndsWith(StringTable.UrlSuffix(), StringComparison.InvariantCultureIgnoreCase) Then
                url = url.Substring(0, url.LastIndexOf("/"c))
            End If
            properties.Add(url)
            properties.Add(dr(StringTable.TitleColumn()).ToString())
            properties.Add(countsText)
            properties.Add(secondValue)
            properties.Add(dr(StringTable.DetailColumn()).ToString())
            properties.Add(dr(StringTable.ExtraColumn()).ToString())
            ' When the status starts with StatusPrefix, slots 7 and 8 get DefaultNumber instead of
            ' the counts text and the first value.
            If dr(StringTable.StatusColumn()).ToString().StartsWith(StringTable.StatusPrefix()) Then
                properties.Add(StringTable.DefaultNumber())
                properties.Add(StringTable.DefaultNumber())
            Else
                properties.Add(countsText)
                properties.Add(firstValue)
            End If
            properties.Add(dr(StringTable.StatusColumn()).ToString())
            ' An empty preferred column falls back to FallbackColumn. DBNull counts as empty,
            ' because its ToString is empty.
            If Not String.IsNullOrEmpty(dr(StringTable.PreferredColumn()).ToString()) Then
                properties.Add(dr(StringTable.PreferredColumn()).ToString())
            Else
                properties.Add(dr(StringTable.FallbackColumn()).ToString())
            End If
            properties.Add(dr(StringTable.LastColumn()).ToString())
            properties.Add(itemType.ToString())
            properties.Add(itemId)
            ' CStr on a Boolean gives "True" or "False", which is the text callers see in the last
            ' slot.
            properties.Add(CStr(hasChildren))
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetItemPropertiesMethodName(), ex.Message)
        End Try
        Return properties
    End Function
    ''' <summary>
    ''' Uses the same 14-slot layout as GetItemPropertiesOfReportOrRunHistory but makes no database
    ''' calls. Type-1 rows get zero counts, DefaultNumber values and hasChildren False, and slots 7
    ''' and 8 are always DefaultNumber whatever the status.
    ''' </summary>
    Private Function GetItemPropertiesWithoutCounts(ByVal dr As OleDbDataReader) As List(Of String)
        Dim properties As New List(Of String)
        Try
            Dim itemType As Integer = Convert.ToInt32(IIf(dr(StringTable.ItemTypeColumn()) Is DBNull.Value, StringTable.DefaultNumber(), dr(StringTable.ItemTypeColumn()).ToString()))
            Dim hasChildren As Boolean = False
            Dim firstValue As String = String.Empty
            Dim secondValue As String = String.Empty
            Dim itemId As String = String.Empty
            Dim countsText As String = String.Empty
            itemId = dr(StringTable.IdColumn()).ToString()
            If itemType = 1 Then
                Dim childCount As Integer = 0
                Dim otherCount As Integer = 0
                firstValue = StringTable.DefaultNumber()
                secondValue = StringTable.DefaultNumber()
                ' Both counts are fixed at 0 here, so this is always False.
                hasChildren = (childCount > 0 OrElse otherCount > 0)
                countsText = String.Format(StringTable.CountsFormat(), childCount, otherCount)
            Else
                secondValue = Convert.ToDouble(dr(StringTable.SecondValueColumn())).ToString(StringTable.NumberFormat())
                firstValue = dr(StringTable.FirstValueColumn()).ToString()
                countsText = StringTable.NoCountsText()
                hasChildren = False
            End If
            ' Same URL trimming as in the counting mapper, including the exception on a URL with
            ' no '/'.
            Dim url As String = dr(StringTable.UrlColumn()).ToString()
            If url.EndsWith(StringTable.UrlSuffix(), StringComparison.InvariantCultureIgnoreCase) Then
                url = url.Substring(0, url.LastIndexOf("/"c))
            End If
            properties.Add(url)
            properties.Add(dr(StringTable.TitleColumn()).ToString())
            properties.Add(countsText)
            properties.Add(secondValue)
            properties.Add(dr(StringTable.DetailColumn()).ToString())
            properties.Add(dr(StringTable.ExtraColumn()).ToString())
            properties.Add(StringTable.DefaultNumber())
            properties.Add(StringTable.DefaultNumber())
            properties.Add(dr(StringTable.StatusColumn()).ToString())
            If Not String.IsNullOrEmpty(dr(StringTable.PreferredColumn()).ToString()) Then
                properties.Add(dr(StringTable.PreferredColumn()).ToString())
            Else
                properties.Add(dr(StringTable.FallbackColumn()).ToString())
            End If
            properties.Add(dr(StringTable.LastColumn()).ToString())
            properties.Add(itemType.ToString())
            properties.Add(itemId)
            properties.Add(CStr(hasChildren))
        Catch ex As Exception
            ErrorLogger.log().WriteToLog(StringTable.RepositoryClassName(), StringTable.GetItemPropertiesMethodName(), ex.Message)
        End Try
        Return properties
    End Function
End Class
End Namespace
