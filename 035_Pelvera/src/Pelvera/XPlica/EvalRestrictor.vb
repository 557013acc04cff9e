' Gates file exports in the evaluation edition using a per-task-type allowance stored in the
' Options table of XPlicaGlobalSettings.mdb. CanAllowFileExport asks GetAllowedFilesCount whether
' the stored count is above zero. IncrementExportedFilesCount first caps the stored count with
' GetMaxAllowedFilesCount, then lowers it by one. Each database method opens and closes its own
' connection and recordset, so no state is shared between calls.
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Data

Namespace Pelvera.XPlica
  Public Class EvalRestrictor
    ''' <summary>
    ''' Only the two library export types have a cap of 250; any other type falls through and
    ''' returns the Integer default of 0.
    ''' </summary>
    Shared Function GetMaxAllowedFilesCount(ByVal type As TaskType) As Integer
      If type = TaskType.LibraryExportToFileSystem Then
        Return 250
      ElseIf type = TaskType.LibraryExportToSharePoint Then
        Return 250
      End If
    End Function

    ''' <summary>
    ''' With a stored count of 1 this returns True; after one decrement the count is 0 and it
    ''' returns False.
    ''' </summary>
    Public Shared ReadOnly Property CanAllowFileExport(ByVal type As TaskType) As Boolean
      'Restrict number
      '.12   230   26/12/2003    Fix/change - SPT4_001 - Restrict the license
      Get
        Return GetAllowedFilesCount(type) > 0
      End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the connection or query fails to open, when no row matches, or when a
    ''' recordset or connection exception is logged; other exceptions still propagate after the
    ''' Finally cleanup.
    ''' </summary>
    Shared Function GetAllowedFilesCount(ByVal type As TaskType) As Integer
      Dim connection As AdoConnection
      Dim recordset As AdoRecordset
      Dim count As Integer
      If Common.Product.EvalType = EvalTypeEnum.Eval Then
        connection = Nothing
        recordset = Nothing
        Try
          connection = New AdoConnection("XPlicaGlobalSettings.mdb")
          If connection.Open() Then
            recordset = New AdoRecordset(connection)
            If recordset.Open("SELECT Value FROM Options WHERE Property = 'Allowed Files Count' AND [Task Type] = " & type) Then
              If recordset.EOF = False Then
                'record found
                count = CInt(recordset.Fields("Value"))
              Else
                'record not found
                count = 0
              End If
            End If
          End If
        Catch ex As AdoRecordsetException
          ErrorLogger.ActiveErrorLogWriter.WriteToLog("EvalRestrictor", "GetAllowedFilesCount", type, ex.Message)
        Catch ex As AdoConnectionException
          ErrorLogger.ActiveErrorLogWriter.WriteToLog("EvalRestrictor", "GetAllowedFilesCount", type, ex.Message)
        Finally
          ' Cleanup runs on success and on error, and the open-state checks skip objects that
          ' never opened.
          If recordset IsNot Nothing Then
            If recordset.IsRecordsetStateOpened Then
              recordset.Close()
            End If
            recordset = Nothing
          End If
          If connection IsNot Nothing Then
            If connection.IsConnectionStateOpened Then
              connection.Close()
            End If
            connection = Nothing
          End If
        End Try
        Return count
      Else
        ' Any result above zero lets CanAllowFileExport pass, so non-evaluation products are never
        ' limited.
        Return 1
      End If
    End Function

    Shared Sub IncrementExportedFilesCount(ByVal type As TaskType)
      '-------------------------------------------------------------------------
      'Decrements the remaining count of files allowed for export
      'in Evaluation mode
      '0.12   230   26/12/2003    
      '-------------------------------------------------------------------------
      Dim connection As AdoConnection
      Dim recordset As AdoRecordset
      Dim count As Integer

      If Common.Product.EvalType = EvalTypeEnum.Eval Then
        connection = Nothing
        recordset = Nothing
        Try
          connection = New AdoConnection("XPlicaGlobalSettings.mdb")
          If connection.Open() Then
            recordset = New AdoRecordset(connection)
            If recordset.Open("SELECT Value FROM Options WHERE Property = 'Allowed Files Count' AND [Task Type] = " & type) Then
              If recordset.EOF = False Then
                'record found
                count = CInt(recordset.Fields("Value"))
                ' A stored value above the cap is pulled down first, so 300 becomes 250 and is
                ' written back as 249.
                If count > GetMaxAllowedFilesCount(type) Then
                  count = GetMaxAllowedFilesCount(type)
                End If
                count -= 1
                ' The read recordset is closed before the UPDATE runs on the same connection.
                recordset.Close()
                ' The new count is written as quoted text; when no row exists nothing is inserted,
                ' and reads keep returning 0.
                connection.Execute("UPDATE Options SET [Value] = '" & count.ToString & "' WHERE Property = 'Allowed Files Count' AND [Task Type] = " & type)
              End If
            End If
          End If
        Catch ex As AdoRecordsetException
          ErrorLogger.ActiveErrorLogWriter.WriteToLog("EvalRestrictor", "IncrementExportedFilesCount", type, ex.Message)
        Catch ex As AdoConnectionException
          ErrorLogger.ActiveErrorLogWriter.WriteToLog("EvalRestrictor", "IncrementExportedFilesCount", type, ex.Message)
        Catch ex As Exception
          ' Unlike GetAllowedFilesCount, this method logs and swallows any exception, so its
          ' caller never sees a failure from it.
          ErrorLogger.ActiveErrorLogWriter.WriteToLog("EvalRestrictor", "IncrementExportedFilesCount", type, ex.Message)
        Finally
          If recordset IsNot Nothing Then
            If recordset.IsRecordsetStateOpened Then
              recordset.Close()
            End If
            recordset = Nothing
          End If
          If connection IsNot Nothing Then
            If connection.IsConnectionStateOpened Then
              connection.Close()
            End If
            connection = Nothing
          End If
        End Try
      End If
    End Sub
  End Class
End Namespace
