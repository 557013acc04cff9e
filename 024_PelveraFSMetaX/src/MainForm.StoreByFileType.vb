' Merges each batch of extracted metadata into the per-type list on _metadataExtractor, picks
' files for a scan by extension, turns processed and total counts into a percentage, checks
' candidate property-name strings, rebuilds the custom property names from the details list view,
' and loads the property item sets for the supported types. StoreFilesByType reads and replaces
' the lists on _metadataExtractor and uses _currentList as scratch space. GetProperType and
' GetGeneralType share _allFiles. The first reads the entry at _currentIndex. The second removes
' the GENERAL entry, which shifts the positions the first depends on. Each assignment to
' ProcessIndex recomputes CurrentStatusCode from ProcessedAmount and TotalAmount.
Imports System.IO
Imports Pelvera.FSMetaX.Windows
Imports Pelvera.FSMetaX.Windows.Office
Imports Pelvera.FSMetaX.Windows.OpenDocument
Imports Pelvera.Windows.Application.Logging


Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Merges metadataList into the list that _metadataExtractor holds for fileType, and every
    ''' branch follows the same rule. When the stored list already has entries, only the items for
    ''' which IsNotExcluded returns True are appended. When it is empty, metadataList itself becomes
    ''' the stored list. For example, 3 stored doc entries and a batch of 4 with one excluded leave
    ''' doc with 6 entries. A fileType that matches no Case, or matches GENERAL, changes no list.
    ''' </summary>
    Private Sub StoreFilesByType(fileType As String, metadataList As ArrayList)

        ' fileType is compared with the CStr form of each ExtractType member. Select Case runs
        ' only the first Case that matches, so the order of the Cases decides which branch wins if
        ' two values are equal.
        Select Case fileType

            Case CStr(ExtractType.doc)
                ' Count is read before anything else, so the stored doc list must not be Nothing
                ' when this branch runs.
                If _metadataExtractor.doc.Count > 0 Then
                    ' _currentList receives a copy of the stored entries taken before the append;
                    ' it is cleared again below, so it does not keep them after this call.
                    _currentList = New ArrayList(_metadataExtractor.doc)
                    ' ToArray gives Array.FindAll a snapshot of the batch. FindAll returns a new
                    ' array holding only the items IsNotExcluded accepts, in their original order,
                    ' and AddRange appends them after the existing entries.
                    _metadataExtractor.doc.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    ' The caller's list object is stored as is, so the exclusion filter is not
                    ' applied to this first batch. Later changes through either reference show up
                    ' in both, since they are the same ArrayList.
                    _metadataExtractor.doc = metadataList
                End If
                ' Runs in both branches. In the Else branch _currentList still holds whatever it
                ' held before the call, and that list is emptied, so _currentList must not be
                ' Nothing here.
                _currentList.Clear()

            Case CStr(ExtractType.docx)
                If _metadataExtractor.docx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.docx)
                    _metadataExtractor.docx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.docx = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.xls)
                If _metadataExtractor.xls.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xls)
                    _metadataExtractor.xls.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xls = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.xlsx)
                If _metadataExtractor.xlsx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xlsx)
                    _metadataExtractor.xlsx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xlsx = metadataList
                End If
                _currentList.Clear()
            Case CStr(ExtractType.ppt)
                If _metadataExtractor.ppt.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ppt)
                    _metadataExtractor.ppt.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ppt = metadataList
                End If
                _currentList.Clear()


            Case CStr(ExtractType.pptx)
                If _metadataExtractor.pptx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.pptx)
                    _metadataExtractor.pptx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.pptx = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.emf)
                If _metadataExtractor.emf.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.emf)
                    _metadataExtractor.emf.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.emf = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.wmf)
                If _metadataExtractor.wmf.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.wmf)
                    _metadataExtractor.wmf.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.wmf = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.ico)
                If _metadataExtractor.ico.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ico)
                    _metadataExtractor.ico.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ico = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.wma)
                If _metadataExtractor.wma.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.wma)
                    _metadataExtractor.wma.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.wma = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.wmv)
                If _metadataExtractor.wmv.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.wmv)
                    _metadataExtractor.wmv.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.wmv = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.mp3)
                If _metadataExtractor.mp3.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.mp3)
                    _metadataExtractor.mp3.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.mp3 = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.pdf)
                If _metadataExtractor.pdf.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.pdf)
                    _metadataExtractor.pdf.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.pdf = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.jpg)
                If _metadataExtractor.jpg.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.jpg)
                    _metadataExtractor.jpg.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.jpg = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.tif)
                If _metadataExtractor.tif.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.tif)
                    _metadataExtractor.tif.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.tif = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.png)
                If _metadataExtractor.png.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.png)
                    _metadataExtractor.png.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.png = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.gif)
                If _metadataExtractor.gif.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.gif)
                    _metadataExtractor.gif.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.gif = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.bmp)
                If _metadataExtractor.bmp.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.bmp)
                    _metadataExtractor.bmp.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.bmp = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.eml)
                If _metadataExtractor.eml.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.eml)
                    _metadataExtractor.eml.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.eml = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.msg)
                If _metadataExtractor.msg.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.msg)
                    _metadataExtractor.msg.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.msg = metadataList
                End If
                _currentList.Clear()

            ' The GENERAL case has no statements, so a GENERAL batch leaves every list untouched.
            ' Because the first match wins, it also takes precedence over the pps Case below if
            ' their values are equal.
            Case AppStrings.GENERAL
            Case CStr(ExtractType.pps)
                If _metadataExtractor.pps.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.pps)
                    _metadataExtractor.pps.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.pps = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.oft)
                If _metadataExtractor.oft.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.oft)
                    _metadataExtractor.oft.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.oft = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.psd)
                If _metadataExtractor.psd.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.psd)
                    _metadataExtractor.psd.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.psd = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.ai)
                If _metadataExtractor.ai.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ai)
                    _metadataExtractor.ai.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ai = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.potx)
                If _metadataExtractor.potx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.potx)
                    _metadataExtractor.potx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.potx = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.dotx)
                If _metadataExtractor.dotx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.dotx)
                    _metadataExtractor.dotx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.dotx = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.ppsx)
                If _metadataExtractor.ppsx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ppsx)
                    _metadataExtractor.ppsx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ppsx = metadataList
                End If
                _currentList.Clear()


            Case CStr(ExtractType.xltx)
                If _metadataExtractor.xltx.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xltx)
                    _metadataExtractor.xltx.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xltx = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.pot)
                If _metadataExtractor.pot.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.pot)
                    _metadataExtractor.pot.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.pot = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.dot)
                If _metadataExtractor.dot.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.dot)
                    _metadataExtractor.dot.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.dot = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.dotm)
                If _metadataExtractor.dotm.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.dotm)
                    _metadataExtractor.dotm.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.dotm = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.docm)
                If _metadataExtractor.docm.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.docm)
                    _metadataExtractor.docm.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.docm = metadataList
                End If
                _currentList.Clear()
            Case CStr(ExtractType.xlsm)
                If _metadataExtractor.xlsm.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xlsm)
                    _metadataExtractor.xlsm.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))

                Else
                    _metadataExtractor.xlsm = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.xlsb)
                If _metadataExtractor.xlsb.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xlsb)
                    _metadataExtractor.xlsb.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xlsb = metadataList
                End If
                _currentList.Clear()


            Case CStr(ExtractType.xltm)
                If _metadataExtractor.xltm.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xltm)
                    _metadataExtractor.xltm.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xltm = metadataList
                End If
                _currentList.Clear()


            Case CStr(ExtractType.url)
                If _metadataExtractor.url.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.url)
                    _metadataExtractor.url.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.url = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.mht)
                If _metadataExtractor.mht.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.mht)
                    _metadataExtractor.mht.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.mht = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.zip)
                If _metadataExtractor.zip.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.zip)
                    _metadataExtractor.zip.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.zip = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.xps)
                If _metadataExtractor.xps.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.xps)
                    _metadataExtractor.xps.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.xps = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.odg)
                If _metadataExtractor.odg.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.odg)
                    _metadataExtractor.odg.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.odg = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.odt)
                If _metadataExtractor.odt.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.odt)
                    _metadataExtractor.odt.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.odt = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.odp)
                If _metadataExtractor.odp.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.odp)
                    _metadataExtractor.odp.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.odp = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.ods)
                If _metadataExtractor.ods.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ods)
                    _metadataExtractor.ods.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ods = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.ott)
                If _metadataExtractor.ott.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.ott)
                    _metadataExtractor.ott.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.ott = metadataList
                End If
                _currentList.Clear()

            Case CStr(ExtractType.vsd)
                If _metadataExtractor.vsd.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.vsd)
                    _metadataExtractor.vsd.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.vsd = metadataList
                End If
                _currentList.Clear()

            ' Last Case; any fileType not matched by this or an earlier Case leaves every list and
            ' _currentList as they were.
            Case CStr(ExtractType.fennodex)
                If _metadataExtractor.fennodex.Count > 0 Then
                    _currentList = New ArrayList(_metadataExtractor.fennodex)
                    _metadataExtractor.fennodex.AddRange(Array.FindAll(metadataList.ToArray, AddressOf IsNotExcluded))
                Else
                    _metadataExtractor.fennodex = metadataList
                End If
                _currentList.Clear()


        End Select
    End Sub

    ''' <summary>
    ''' Sets _cancelRequested and always returns True, so it can stand wherever a Boolean result is
    ''' expected; the shown code only sets the flag and stops nothing itself.
    ''' </summary>
    Private Function MarkCancelled() As Boolean
        _cancelRequested = True
        Return True
    End Function

    ''' <summary>
    ''' Get the proper type
    ''' </summary>
    Public Function GetProperType(s As FileInfo) As Boolean

        ' The result tells whether file s has the extension stored at position _currentIndex in
        ' _allFiles. FileInfo.Extension includes the leading dot and the comparison ignores case,
        ' so an entry of ".docx" matches a file named "A.DOCX". Any exception, such as an index
        ' outside _allFiles or s being Nothing, is logged and the method returns False, so a
        ' failure looks the same as a non-match.
        Try
            ' CInt turns _currentIndex into an Integer index and CStr turns the entry into a
            ' string. String.Compare with True as its third argument ignores case and returns 0
            ' when the two are equal.
            If String.Compare(s.Extension, CStr(_allFiles(CInt(_currentIndex))), True) = 0 Then
                Return True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorHeader, My.Resources.AppHeader, New String() {My.Resources.SearchFileFolderErrorLog, ex.Message})
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Get the generaltype
    ''' </summary>
    Public Function GetGeneralType(s As FileInfo) As Boolean

        ' Removes the GENERAL entry from the shared _allFiles, so the first call changes the list
        ' for every later user. Entries after it each move down one position, which changes what
        ' the _currentIndex lookup in GetProperType returns. This step sits outside the Try, so an
        ' error here reaches the caller instead of the log.
        If _allFiles.Contains(AppStrings.GENERAL) Then
            _allFiles.Remove(AppStrings.GENERAL)
        End If

        Try

            ' Returns True for a file whose extension is absent from _allFiles, and False when it
            ' is listed. Unlike GetProperType, no case-insensitive comparison is requested here.
            ' An exception is logged and the result is False.
            If Not _allFiles.Contains(s.Extension) Then
                Return True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorHeader, My.Resources.AppHeader, New String() {My.Resources.SearchFileFolderErrorLog, ex.Message})
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Reading returns ProcessedAmount. Setting it also recomputes CurrentStatusCode as a whole
    ''' percentage of TotalAmount.
    ''' </summary>
    Private Property ProcessIndex As Double
        Get
            Return ProcessedAmount
        End Get
        Set(value As Double)
            ProcessedAmount = value

            Try
                ' The ratio is rounded to two decimals before scaling, so the code moves in whole
                ' percents. For example, 1 of 3 gives 0.3333, rounded to 0.33, times 100 gives 33;
                ' 2 of 3 gives 67. Math.Round without a mode argument rounds a midpoint to the
                ' even digit.
                If ProcessedAmount >= 0 AndAlso ProcessedAmount <= TotalAmount AndAlso TotalAmount > 0 Then
                    CurrentStatusCode = Convert.ToInt32(Math.Round(ProcessedAmount / TotalAmount, 2) * 100)

                Else
                    ' A negative count, a count above the total, or a total of zero or less all
                    ' report 100 without dividing; for example 5 processed with a total of 0 gives
                    ' 100.
                    CurrentStatusCode = 100
                End If
            Catch
                ' Any exception from the division, rounding or conversion sets the status to 0.
                CurrentStatusCode = 0
            End Try

        End Set
    End Property

    Private Sub ReservedHandler()

    End Sub

    ''' <summary>
    ''' Returns True for only two shapes of input; otherwise the Function ends without Return and
    ''' gives the Boolean default, False. First shape: the string contains AT, has no COMMA or
    ''' SEMICOLON, contains Dot and is longer than 2 characters. Second shape: it starts with COMMA,
    ''' and after its first two characters are dropped the rest has no SEMICOLON or COMMA and does
    ''' not start with AT.
    ''' </summary>
    Private Function IsValidPropertyName(strContent As String) As Boolean
        Dim boolFound As Boolean = False

        ' A string that starts with COMMA also contains it, so it always fails this test and can
        ' only pass through the ElseIf branch. A string that passes this test but lacks Dot or is
        ' too short returns False without trying the ElseIf.
        If strContent.Contains(AppStrings.AT) AndAlso _
           Not strContent.Contains(AppStrings.COMMA) AndAlso _
           Not strContent.Contains(AppStrings.SEMICOLON) Then

            If strContent.Contains(Dot) AndAlso strContent.Length > 2 Then
                boolFound = True
                Return boolFound
            End If
        ElseIf strContent.StartsWith(AppStrings.COMMA) Then
            ' Substring(2) drops exactly two characters whatever the length of COMMA, so the
            ' string needs at least two characters here or Substring throws.
            strContent = strContent.Substring(2)
            If Not strContent.Contains(AppStrings.SEMICOLON) AndAlso _
               Not strContent.Contains(AppStrings.COMMA) AndAlso _
               Not strContent.StartsWith(AppStrings.AT) Then
                boolFound = True
                Return boolFound
            End If

        End If
    End Function

    ''' <summary>
    ''' Add custom property button click
    ''' </summary>
    Private Sub CollectInputProperties(sender As Object, e As EventArgs) Handles AddCustomPropertyButton.Click

        Try
            ' A focus error is shown in a message box and does not stop the handler;
            ' AddCustomProperty still runs.
            CustomPropertyNameTextBox.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.AppName, MessageBoxButtons.OK, _
                             MessageBoxIcon.Error)
        End Try
        ' Runs before the rebuild below, so any entry it puts into DetailsListView becomes part of
        ' the new _inputProperties.
        AddCustomProperty()
        MetadataHandler._inputProperties = Nothing ' Clearing the custom properties details which is added in properties list
        Try
            ' The array grows by one slot per item with ReDim Preserve and ends with one string
            ' per DetailsListView item, in list order. For example, 3 items fill indices 0 to 2.
            ' With no items the loop does not run, and _inputProperties stays Nothing rather than
            ' becoming an empty array.
            For iNo As Integer = 0 To DetailsListView.Items.Count - 1
                ReDim Preserve MetadataHandler._inputProperties(iNo)
                MetadataHandler._inputProperties(iNo) = DetailsListView.Items(iNo).Text

            Next
        Catch exp As Exception
            ' If an error stops the loop partway, _inputProperties keeps what was copied before
            ' the error, and the message box uses the form's Text as its caption.
            MessageBox.Show(exp.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the FileTypeItems fields from one PropertyItemProvider, one set per file type, ending
    ''' with the general set in FileTypeItems01. The numeric suffixes do not follow the order of the
    ''' calls, so match a field to its type by the Get method on its line.
    ''' </summary>
    Private Sub LoadPropertyItems()
        Try

            ' The calls run in sequence inside one Try. If one throws, every field after it keeps
            ' its previous value, and the error is written to the log with the CustomProperty
            ' resource text instead of being shown.
            Dim objFileTypeItems As New PropertyItemProvider()
            FileTypeItems03 = objFileTypeItems.GetdocPropertyItems()
            FileTypeItems04 = objFileTypeItems.GetdocXPropertyItems()
            FileTypeItems09 = objFileTypeItems.GetdotXPropertyItems()
            FileTypeItems13 = objFileTypeItems.GetxlsPropertyItems()
            FileTypeItems15 = objFileTypeItems.GetxlsXPropertyItems()
            FileTypeItems16 = objFileTypeItems.GetpptPropertyItems()
            FileTypeItems17 = objFileTypeItems.GetpptxPropertyItems()
            FileTypeItems18 = objFileTypeItems.GetpotxPropertyItems()
            FileTypeItems16 = objFileTypeItems.GetpptPropertyItems()
            FileTypeItems02 = objFileTypeItems.GetpdfPropertyItems()
            FileTypeItems29 = objFileTypeItems.GetBmpPropertyItems()
            FileTypeItems20 = objFileTypeItems.GetEmfPropertyItems()
            FileTypeItems21 = objFileTypeItems.GetWmfPropertyItems()
            FileTypeItems22 = objFileTypeItems.GetIcoPropertyItems()
            FileTypeItems23 = objFileTypeItems.GetWmaPropertyItems()
            FileTypeItems24 = objFileTypeItems.GetWmvPropertyItems()
            FileTypeItems25 = objFileTypeItems.GetJpgPropertyItems()
            FileTypeItems26 = objFileTypeItems.GetPngPropertyItems()
            FileTypeItems27 = objFileTypeItems.GetTifPropertyList()
            FileTypeItems28 = objFileTypeItems.GetGifPropertyList()
            FileTypeItems30 = objFileTypeItems.GetEmlPropertyItems()
            FileTypeItems31 = objFileTypeItems.GetMp3PropertyItems()
            FileTypeItems32 = objFileTypeItems.GetPPSPropertyItems()
            FileTypeItems33 = objFileTypeItems.GetMsgPropertyItems()
            FileTypeItems34 = objFileTypeItems.GetOftPropertyItems()
            FileTypeItems35 = objFileTypeItems.GetPsdPropertyItems()
            FileTypeItems36 = objFileTypeItems.GetAiPropertyItems()
            FileTypeItems11 = objFileTypeItems.GetppsXPropertyItems()
            FileTypeItems14 = objFileTypeItems.GetxltXPropertyItems()
            FileTypeItems19 = objFileTypeItems.GetpotPropertyItems()
            FileTypeItems10 = objFileTypeItems.GetdotPropertyItems()
            FileTypeItems06 = objFileTypeItems.GetdotMPropertyItems()
            FileTypeItems05 = objFileTypeItems.GetdocMPropertyItems()
            FileTypeItems08 = objFileTypeItems.GetxlsMPropertyItems()
            FileTypeItems07 = objFileTypeItems.GetxlsBPropertyItems()
            FileTypeItems12 = objFileTypeItems.GetxltMPropertyItems()
            FileTypeItems37 = objFileTypeItems.GetUrlPropertyItems()
            FileTypeItems38 = objFileTypeItems.GetMhtPropertyItems()
            FileTypeItems39 = objFileTypeItems.GetZipPropertyItems()
            FileTypeItems40 = objFileTypeItems.GetXpsPropertyItems()
            FileTypeItems41 = objFileTypeItems.GetOdgPropertyItems()
            FileTypeItems43 = objFileTypeItems.GetOdpPropertyItems()
            FileTypeItems42 = objFileTypeItems.GetOdtPropertyItems()
            FileTypeItems44 = objFileTypeItems.GetOdsPropertyItems()
            FileTypeItems45 = objFileTypeItems.GetOttPropertyItems()
            FileTypeItems46 = objFileTypeItems.GetVsdPropertyItems()
            FileTypeItems47 = objFileTypeItems.GetFennodexPropertyItems()
            FileTypeItems01 = objFileTypeItems.GetGeneralPropertyItems()
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorHeader, My.Resources.AppHeader, New String() {My.Resources.CustomProperty, ex.Message})
        End Try

    End Sub
End Class
