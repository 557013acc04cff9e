Imports System.IO
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.Windows.Application.Data
Public Class TextReader
    ''' <summary>
    ''' GetFileLine and the instance GetCSVMetadataTable share this one _reader, so each call
    ''' resumes where the previous call by either method stopped.
    ''' </summary>
    Private _stream As FileStream = Nothing
    Private _reader As StreamReader = Nothing
#Region "Delimited methods"
    ''' <summary>
    ''' Shared by all callers: the latest GetFileLinesCount sets it, for whatever file it counted,
    ''' and the ranged GetCSVMetadataTable reads it to cap endIndex; it is 0 until GetFileLinesCount
    ''' has run.
    ''' </summary>
    Private Shared _rowCount As Long = 0

    ''' <summary>
    ''' Built up across calls to the instance GetCSVMetadataTable: the header call adds columns,
    ''' each later call adds one row, and the same object is returned every time.
    ''' </summary>
    Private ExtractedMetadataTable As New DataTable

    ''' <summary>
    ''' Lines the instance GetCSVMetadataTable has consumed from _reader; a call reads only when its
    ''' startIndex equals this value.
    ''' </summary>
    Private _count As Integer


    ''' <summary>
    ''' Splits one record at the single character in textDelimiter, with the double quote as a fixed
    ''' text qualifier: inside quotes the delimiter is kept as text, the quote characters are
    ''' dropped, and a doubled quote yields one quote. With a comma, "x,y",z gives x,y and z, and
    ''' "a""b" gives a"b. A textDelimiter longer than one character never equals a single character,
    ''' so the whole line becomes one field.
    ''' </summary>
    Private Shared Function GetEntityValues(ByVal line As String, ByVal textDelimiter As String) As String()
        Dim values As String() = Nothing
        Try
            ' When NewLine is CR LF, the record text handed in by the file readers still ends with
            ' the CR, because their split fires on the LF; this trim removes it along with outer
            ' spaces.
            Dim currentline As String = line.Trim(" "c, ControlChars.Cr, ControlChars.Lf)
            Dim textDelimiterStarted As Boolean = False
            Dim fieldCompleted As Boolean = False
            Dim previousChar As Char = ChrW(0)
            Dim quotePairStarted As Boolean = False
            Dim fields As New List(Of String)
            Dim currentChar As Char
            Dim fieldBuilder As New StringBuilder()
            Dim length As Integer = currentline.Length
            Dim index As Integer = 0
            For i As Integer = 0 To length - 1
                index += 1
                currentChar = currentline(i)
                If currentChar = """"c Then
                    ' Second quote of a doubled pair: appended as a literal quote, and the pair
                    ' state is cleared so the next quote is read normally.
                    If quotePairStarted Then
                        fieldBuilder.Append(currentChar)
                        quotePairStarted = False
                    ElseIf textDelimiterStarted AndAlso i < length - 1 AndAlso currentline(i + 1) = currentChar Then
                        ' Validate that the index is less then the length. Only then will we be able
                        ' to read the next char
                        ' Two text delimiters side by side. The next loop reads the second one.
                        quotePairStarted = True
                    Else
                        ' Opens or closes a quoted section without adding the quote; a quote in
                        ' the middle of a field also opens one, so a"b,c gives the single field
                        ' ab,c.
                        textDelimiterStarted = Not textDelimiterStarted
                    End If
                ElseIf currentChar.ToString() = textDelimiter Then
                    If textDelimiterStarted = False Then
                        'Here either there is no text delimiter following the field. Or the user hasn't correctly mentioned the delmiter.
                        'Simply treat it like a new field begins. Setting fieldCompleted to true will
                        'ensure that the field will be added.
                        fieldCompleted = True
                    Else
                        '' Current character is delimiter within text delimiters
                        '' It should be added to the fieldBuilder
                        fieldBuilder.Append(currentChar)
                    End If
                    '' This is the easiest way to put an else here. Since anyase we will
                    '' always be appending the char to the fieldbuilder. I don't want to
                    '' continue further since we are defining conditional fieldCompleted = true
                    '' That's why put append here as else condition
                Else
                    fieldBuilder.Append(currentChar)
                End If

                ' A field is emitted at each unquoted delimiter and at the last character; when
                ' both hold at once only one field is added, so a,b, gives a and b with no
                ' trailing empty field. A leading delimiter gives a leading empty field, and an
                ' empty line gives an empty array.
                If fieldCompleted OrElse index = length Then
                    fields.Add(fieldBuilder.ToString())
                    fieldBuilder.Clear()
                    fieldCompleted = False
                End If
                previousChar = currentChar
            Next
            values = fields.ToArray()
        Catch ex As Exception
            ' Any failure, such as a line of Nothing failing at Trim, is logged and Nothing is
            ' returned instead of an array.
            logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ErrorMessages.errNameDatabaseUtilityModule, My.ErrorMessages.errCodeGetEntityValues, ex.Message)
        End Try
        Return values
    End Function

    ''' <summary>
    ''' Reads the header, then the data lines numbered startIndex through startIndex + count - 1,
    ''' with the first line after the header as 1, and returns as soon as the range is passed. A
    ''' startIndex of 0 gives the same rows as 1.
    ''' </summary>
    Public Shared Function GetCSVMetadataTable(path As String, textDelimiter As String, startIndex As Integer, count As Integer, ByRef errorMessage As String) As DataTable
        Dim extractedTable As New DataTable()
        Dim noOfExtractedRows As Integer = 0
        Dim endIndex As Integer = startIndex + count - 1
        Dim currentRowIndex As Integer = startIndex
        Dim columnCount As Integer = 1
        Dim currentLineCount As Integer = 0
        Dim currentLine As String = String.Empty
        Dim recordDelimiter As String = String.Empty
        Dim lineByLineTextReaderStream As FileStream = Nothing
        errorMessage = String.Empty
        Try
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            Dim Count1 As Integer
            ' endIndex is capped at _rowCount + 1 when it passes the counted total and count is
            ' above 1: _rowCount 20, startIndex 1 and count 50 give endIndex 21. If
            ' GetFileLinesCount has not run, _rowCount is 0 and any count above 1 caps endIndex at
            ' 1.
            If (endIndex <= _rowCount OrElse count <= 1) Then
                Count1 = 0
            Else
                Count1 = 1
            End If
            endIndex = CInt(IIf(Count1 <> 0, _rowCount + 1, endIndex))
            lineByLineTextReaderStream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using sr As New StreamReader(lineByLineTextReaderStream)
                Dim fileReader As New StringBuilder()
                Dim notepadLine As New StringBuilder()
                ' Record boundaries ignore quotes, so a quoted field containing a line break is
                ' split into two records.
                While sr.Peek() >= 0
                    Dim c As Char = ChrW(sr.Read())
                    notepadLine.Append(c)

                    If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then
                        Dim fieldValues = GetEntityValues(fileReader.ToString(), textDelimiter)
                        If currentLineCount = 0 Then
                            'header file
                            For Each header As String In fieldValues
                                Dim columnName As String = header
                                If String.IsNullOrEmpty(columnName) Then
                                    ' Blank header cells get defaultNamePrefix plus a number that
                                    ' advances only on blank cells, so blanks in positions 2 and 5
                                    ' get 1 and 2.
                                    columnName = My.ErrorMessages.defaultNamePrefix & columnCount.ToString()
                                    columnCount += 1
                                End If
                                ' The suffix is repeated until the name is unique.
                                If extractedTable.Columns.Contains(columnName) Then
                                    ' The suffix is appended as often as needed: a header A,A,A
                                    ' gives A, A plus the suffix, and A plus the suffix twice.
                                    Dim suffixedName As String = columnName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                    While extractedTable.Columns.Contains(suffixedName)
                                        suffixedName = suffixedName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                    End While
                                    extractedTable.Columns.Add(suffixedName)
                                Else
                                    extractedTable.Columns.Add(columnName)
                                End If

                            Next
                        ElseIf currentLineCount >= startIndex AndAlso currentRowIndex <= endIndex Then
                            '' if the currentLineCount is greater than or equal to startIndex then we are iterating over the lines we need to
                            '' extract

                            ' brute force approach
                            extractedTable.Rows.Add(fieldValues)

                            ' Rows.Add places the fields in column order; a line with more fields
                            ' than columns throws, and the catch returns the rows added so far.
                            currentRowIndex += 1
                        ElseIf currentLineCount >= startIndex Then
                            '' this is the case where currentRowIndex > endIndex

                            Return extractedTable

                        End If
                        ' currentLineCount advances on every line, skipped ones included, so it is
                        ' the line's position with the header at 0.
                        fileReader.Clear()
                        currentLineCount += 1
                    Else
                        fileReader.Append(c)
                    End If
                    ' notepadLine is cut to its last NewLine.Length - 1 characters before the next
                    ' read. With CR LF: after a and b it holds b; reading CR gives b CR, cut to
                    ' CR; reading LF gives CR LF, a match, while fileReader holds ab plus the CR.
                    ' A lone LF therefore does not end a line when NewLine is CR LF.
                    If notepadLine.Length = noOfExtractedRows Then
                        notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                    End If
                End While
                ' A final line with no line break is added as a row when it lies within
                ' startIndex/endIndex.
                If fileReader.Length <> 0 AndAlso sr.Peek() = -1 AndAlso currentLineCount >= startIndex AndAlso currentRowIndex <= endIndex Then
                    'last line extraction
                    'last line of file
                    Dim remainingFields = GetEntityValues(fileReader.ToString(), textDelimiter)

                    extractedTable.Rows.Add(remainingFields)
                    fileReader.Clear()
                End If
            End Using
        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameFileLine, My.ErrorMessages.errCodeGetCSVMetadataTablePath, My.ErrorMessages.msgGetCSVMetadataTable, ex.Message)
            errorMessage = ex.Message
        Finally
            If lineByLineTextReaderStream IsNot Nothing Then
                lineByLineTextReaderStream.Close()
                lineByLineTextReaderStream.Dispose()
            End If
        End Try
        Return extractedTable
    End Function

    ''' <summary>
    ''' Reads the whole file into the caller's table with no range. Columns come from the header
    ''' only when the table has none, so a table that already has columns keeps them and the header
    ''' is not added as a row. Passing Nothing makes the first Columns access throw, which ends in
    ''' errorMessage.
    ''' </summary>
    Public Shared Sub GetCSVMetadataTable(path As String, textDelimiter As String, ByRef ExtractedMetadataTable As DataTable, ByRef errorMessage As String)
        Dim noOfExtractedRows As Integer = 0
        Dim currentLineCount As Integer = 0
        Dim columnCount As Integer = 1
        Dim currentLine As String = String.Empty
        Dim recordDelimiter As String = String.Empty
        Dim lineByLineTextReaderStream As FileStream = Nothing
        errorMessage = String.Empty
        Try
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            lineByLineTextReaderStream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using sr As New StreamReader(lineByLineTextReaderStream)
                Dim fileReader As New StringBuilder()
                Dim notepadLine As New StringBuilder()
                While sr.Peek() >= 0
                    Dim c As Char = ChrW(sr.Read())
                    notepadLine.Append(c)

                    If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then
                        Dim fieldValues = GetEntityValues(fileReader.ToString(), textDelimiter)
                        If currentLineCount = 0 Then
                            'header file

                            If ExtractedMetadataTable.Columns.Count = 0 Then

                                For Each header As String In fieldValues
                                    Dim columnName As String = header
                                    If String.IsNullOrEmpty(columnName) Then
                                        columnName = My.ErrorMessages.defaultNamePrefix & columnCount.ToString()
                                        columnCount += 1
                                    End If
                                    If ExtractedMetadataTable.Columns.Contains(columnName) Then
                                        Dim suffixedName As String = columnName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                        While ExtractedMetadataTable.Columns.Contains(suffixedName)
                                            suffixedName = suffixedName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                        End While
                                        ExtractedMetadataTable.Columns.Add(suffixedName)
                                    Else
                                        ExtractedMetadataTable.Columns.Add(columnName)
                                    End If

                                Next
                            End If
                        Else
                            If ExtractedMetadataTable.Columns.Count = fieldValues.Count() Then
                                ExtractedMetadataTable.Rows.Add(fieldValues)
                            Else
                                ' Cells are filled from index 1, leaving column 0 empty: 4 columns
                                ' and a line a,b,c fill columns 1 to 3, and an empty line adds an
                                ' all-empty row. A line with more fields than columns throws once
                                ' cellCounter passes the last column, which ends the read through
                                ' the catch.
                                Dim cellCounter As Integer = 1
                                Dim extractedTableRow As DataRow = ExtractedMetadataTable.NewRow()

                                For Each header As String In fieldValues
                                    extractedTableRow(cellCounter) = header
                                    cellCounter += 1
                                Next
                                ExtractedMetadataTable.Rows.Add(extractedTableRow)
                            End If

                        End If
                        fileReader.Clear()
                        currentLineCount += 1
                    Else
                        fileReader.Append(c)
                    End If
                    If notepadLine.Length = noOfExtractedRows Then
                        notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                    End If
                End While
                If fileReader.Length <> 0 AndAlso sr.Peek() = -1 Then
                    'last line extraction
                    'last line of file
                    Dim remainingFields = GetEntityValues(fileReader.ToString(), textDelimiter)
                    If ExtractedMetadataTable.Columns.Count = remainingFields.Count() Then
                        ExtractedMetadataTable.Rows.Add(remainingFields)
                    Else
                        Dim cellCounter As Integer = 1
                        Dim extractedTableRow As DataRow = ExtractedMetadataTable.NewRow()

                        For Each header As String In remainingFields
                            extractedTableRow(cellCounter) = header
                            cellCounter += 1
                        Next
                        ExtractedMetadataTable.Rows.Add(extractedTableRow)
                    End If

                    fileReader.Clear()
                End If
            End Using
        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameFileLine, My.ErrorMessages.errCodeGetCSVMetadataTablePath, My.ErrorMessages.msgGetCSVMetadataTable, ex.Message)
            errorMessage = ex.Message
        Finally
            If lineByLineTextReaderStream IsNot Nothing Then
                lineByLineTextReaderStream.Close()
                lineByLineTextReaderStream.Dispose()
            End If
        End Try

    End Sub


    Public Shared Function GetFileLines(path As String, textDelimiter As String, ByRef errorMessage As String) As IEnumerable(Of String)
        Dim noOfExtractedRows As Integer = 0
        Dim currentLineCount As Integer = 0
        Dim columnCount As Integer = 1
        Dim currentLine As String = String.Empty
        Dim recordDelimiter As String = String.Empty
        Dim lines As New List(Of String)()
        Dim lineByLineTextReaderStream As FileStream = Nothing
        errorMessage = String.Empty
        Try
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            lineByLineTextReaderStream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using sr As New StreamReader(lineByLineTextReaderStream)
                Dim fileReader As New StringBuilder()
                Dim notepadLine As New StringBuilder()
                While sr.Peek() >= 0
                    Dim c As Char = ChrW(sr.Read())
                    notepadLine.Append(c)

                    If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then
                        If currentLineCount <> 1 Then
                            lines.Add(fileReader.ToString())
                        End If
                        fileReader.Clear()
                        currentLineCount += 1
                    Else
                        fileReader.Append(c)
                    End If
                    If notepadLine.Length = noOfExtractedRows Then
                        notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                    End If
                End While
                If fileReader.Length <> 0 AndAlso sr.Peek() = -1 AndAlso currentLineCount <> 1 Then
                    'last line extraction
                    'last line of file
                    lines.Add(fileReader.ToString())
                    fileReader.Clear()
                End If
            End Using
        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameFileLine, My.ErrorMessages.errCodeGetDelimitedFileLines, My.ErrorMessages.msgGetCSVMetadataTable, ex.Message)
            errorMessage = ex.Message
        Finally
            If lineByLineTextReaderStream IsNot Nothing Then
                lineByLineTextReaderStream.Close()
                lineByLineTextReaderStream.Dispose()
            End If
        End Try
        Return lines
    End Function
    ''' <summary>
    ''' Must run before GetFileLine or the instance GetCSVMetadataTable; FileShare.ReadWrite lets
    ''' other handles keep the file open, even for writing.
    ''' </summary>
    Public Sub InitializeReader(fileName As String)
        _stream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        _reader = New StreamReader(_stream)
    End Sub
    ''' <summary>
    ''' Closing the StreamReader also closes the stream it wraps, so the second Close has nothing
    ''' left to do. The fields keep their references, so a later read through them throws and is
    ''' caught.
    ''' </summary>
    Public Sub CloseReader()
        If _reader IsNot Nothing Then
            _reader.Close()

        End If
        If _stream IsNot Nothing Then
            _stream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Counts lines, then subtracts one for the header and stores the result in _rowCount. A final
    ''' line with no break counts: h, a and b separated by CR LF give 3 lines and a result of 2,
    ''' whether or not b ends with a break. An empty file gives -1.
    ''' </summary>
    Public Shared Function GetFileLinesCount(path As String, ByRef errorMessage As String) As Integer
        Dim noOfExtractedRows As Integer = 0
        Dim currentLineCount As Integer = 0
        Dim currentLine As String = String.Empty
        Dim recordDelimiter As String = String.Empty
        Dim lineByLineTextReaderStream As FileStream = Nothing
        errorMessage = String.Empty
        Try
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            lineByLineTextReaderStream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using sr As New StreamReader(lineByLineTextReaderStream)
                Dim fileReader As New StringBuilder()
                Dim notepadLine As New StringBuilder()
                While sr.Peek() >= 0
                    Dim c As Char = ChrW(sr.Read())
                    notepadLine.Append(c)

                    If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then
                        currentLineCount += 1
                        fileReader.Clear()
                    Else
                        fileReader.Append(c)
                    End If
                    If notepadLine.Length = noOfExtractedRows Then
                        notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                    End If
                End While
                If fileReader.Length <> 0 AndAlso sr.Peek() = -1 Then
                    'last line extraction
                    'last line of file
                    currentLineCount += 1
                    fileReader.Clear()
                End If

            End Using

            ' The header is subtracted only after a complete scan; a failure part-way returns the
            ' raw count, and a failed open returns 0.
            currentLineCount = currentLineCount - 1

        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameFileLine, My.ErrorMessages.errCodeGetCSVFileLinesCountPath, My.ErrorMessages.msgGetCSVFileLinesCount, ex.Message)
            errorMessage = ex.Message
        Finally
            If lineByLineTextReaderStream IsNot Nothing Then
                lineByLineTextReaderStream.Close()
                lineByLineTextReaderStream.Dispose()
                lineByLineTextReaderStream = Nothing
            End If
        End Try
        _rowCount = CLng(currentLineCount)

        Return currentLineCount

    End Function

    ''' <summary>
    ''' Returns the next line from _reader as a one-item sequence, or Nothing when no line was
    ''' gathered, at end of file or after a failure. index matters only when it is 1: the first line
    ''' reached is then read and skipped, and the one after it is returned.
    ''' </summary>
    Public Function GetFileLine(index As Integer, ByRef errorMessage As String) As IEnumerable(Of String)

        Dim currentLineCount As Integer = 0
        Dim noOfExtractedRows As Integer = 0
        Dim recordDelimiter As String = String.Empty
        Dim lines As List(Of String) = Nothing
        errorMessage = String.Empty
        Try
            currentLineCount = index
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            lines = New List(Of String)()
            Dim fileReader As New StringBuilder()
            Dim notepadLine As New StringBuilder()
            ' Stops after one stored line or at end of file; _reader keeps its position, so the
            ' next call starts on the following line.
            While lines.Count < 1 AndAlso _reader.Peek() <> -1
                Dim c As Char = ChrW(_reader.Read())
                notepadLine.Append(c)

                If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then


                    If currentLineCount <> 1 Then
                        lines.Add(fileReader.ToString())
                    End If

                    currentLineCount += 1
                    fileReader.Clear()
                Else
                    fileReader.Append(c)
                End If
                If notepadLine.Length = noOfExtractedRows Then
                    notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                End If
            End While
            If fileReader.Length <> 0 AndAlso _reader.Peek() = -1 AndAlso currentLineCount <> 1 Then
                'last line of file
                'last line extraction
                lines.Add(fileReader.ToString())
                fileReader.Clear()
            End If

        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameDatabaseUtilityModule, My.ErrorMessages.errCodeGetDelimitedFileLines, My.ErrorMessages.msgGetCSVMetadataTable, ex.Message)
            errorMessage = ex.Message
        End Try

        If lines.Count > 0 Then
            Return lines.AsEnumerable()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one line from _reader per call, only when startIndex equals _count: the call with 0
    ''' turns the header into columns, and each later call adds one row. Any other startIndex reads
    ''' nothing and returns the table unchanged, so callers step startIndex through 0, 1, 2 and so
    ''' on. The lines come from the file opened by InitializeReader.
    ''' </summary>
    Public Function GetCSVMetadataTable(path As String, textDelimiter As String, startIndex As Integer, ByRef errorMessage As String) As DataTable
        Dim noOfExtractedRows As Integer = 0
        Dim columnCount As Integer = 1
        Dim currentLine As String = String.Empty
        Dim recordDelimiter As String = String.Empty
        errorMessage = String.Empty
        Try
            recordDelimiter = Environment.NewLine
            noOfExtractedRows = recordDelimiter.Length
            Dim fileReader As New StringBuilder()
            Dim notepadLine As New StringBuilder()

            While _reader.Peek() >= 0
                If startIndex = _count Then
                    Dim c As Char = ChrW(_reader.Read())
                    notepadLine.Append(c)

                    If notepadLine.ToString() = recordDelimiter OrElse c.ToString() = recordDelimiter Then
                        Dim fieldValues = GetEntityValues(fileReader.ToString(), textDelimiter)
                        If _count = 0 Then
                            'header file
                            For Each header As String In fieldValues
                                Dim columnName As String = header
                                If String.IsNullOrEmpty(columnName) Then
                                    columnName = My.ErrorMessages.defaultNamePrefix & columnCount.ToString()
                                    columnCount += 1
                                End If
                                If ExtractedMetadataTable.Columns.Contains(columnName) Then
                                    Dim suffixedName As String = columnName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                    While ExtractedMetadataTable.Columns.Contains(suffixedName)
                                        suffixedName = suffixedName + My.ErrorMessages.duplicateColumnNamingConventionContext
                                    End While
                                    ExtractedMetadataTable.Columns.Add(suffixedName)
                                Else
                                    ExtractedMetadataTable.Columns.Add(columnName)
                                End If

                            Next
                            _count += 1
                            ' Returning right after the break leaves _reader at the start of the
                            ' next line.
                            Return ExtractedMetadataTable
                        Else
                            ' If Rows.Add throws on a line with more fields than columns, _count
                            ' is not advanced, so the same startIndex then reads the following
                            ' line.
                            ExtractedMetadataTable.Rows.Add(fieldValues)
                            _count += 1
                            Return ExtractedMetadataTable
                        End If

                    Else
                        fileReader.Append(c)
                    End If
                    If notepadLine.Length = noOfExtractedRows Then
                        notepadLine = notepadLine.Remove(0, noOfExtractedRows - 1)
                    End If
                Else
                    Exit While
                End If

            End While
            ' A final line without a break is added but _count is not advanced; the next call
            ' finds end of file and returns the table unchanged.
            If fileReader.Length <> 0 AndAlso _reader.Peek() = -1 Then
                'last line extraction
                'last line of file
                Dim remainingFields = GetEntityValues(fileReader.ToString(), textDelimiter)

                ExtractedMetadataTable.Rows.Add(remainingFields)
                fileReader.Clear()
            End If
        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameFileLine, My.ErrorMessages.errCodeGetCSVMetadataTablePath, My.ErrorMessages.msgGetCSVMetadataTable, ex.Message)
            errorMessage = ex.Message
        End Try
        Return ExtractedMetadataTable
    End Function


#End Region
End Class
End Namespace
