Imports System.Globalization
Imports System.IO
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Private variables "

#End Region

#Region " Friend variables "

#End Region

#Region " Private Variables "
#End Region

#Region " Methods "

    ''' <summary>
    ''' this routine is used to write the property set details in the metadata file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExportMetadataToFile()

        Dim recurseStatus As String = String.Empty
        Dim _propertyValList As List(Of String) = New List(Of String)
        Dim dr1 As DataRow
        Dim FS As FileStream
        Dim bExistingFileStatus As Boolean

        ' On Error Resume Next lets every failing statement fall through to the next one, so each
        ' step's outcome is judged by the Err.Number checks that follow. Err keeps a value until
        ' Err.Clear runs.
        On Error Resume Next

        'Checking whether the operation is cancelled
        If _isOperationCanceled OrElse processStatusUpdater.IsCancelRequested Then
            ' On cancellation nothing is written and neither the entering nor the exiting log line
            ' is produced.
            Return
        End If

        'Getting metadata file format
        ExportFileName = MetadataFileFormatCombobox.SelectedItem

        ' The file name is the output name, then the extension resource, then the chosen format in
        ' lower case. The XML write further down builds the same path.
        Dim metadataFileFullPath As String = IO.Path.Combine(_outputFolder, OutputPath & My.Resources._fstExtn & ExportFileName.ToLower.ToString)

        'Writing property details to error log
        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._entering, metadataFileFullPath, FileExtension2, _sheetName)

        'If metadata file format is XML
        If ExportFileName.ToLower.ToString() = My.Resources._XML Then
            'Clearing errors if any
            Err.Clear()
            'Checking whether the error is occured
            If Err.Number = 0 Then
                'Clearing errors if any
                Err.Clear()
                'Checking whether error is occured
                If Err.Number = 0 Then
                    'Declaring variables
                    Dim isDTBCreated As Boolean = False
                    Dim propertyName As String = Nothing
                    Dim dtA As DataTable = Nothing
                    Dim drA As DataRow = Nothing
                    Dim propertyValue As String = Nothing
                    Err.Clear()

                    ' isDTBCreated is set to False just above, so the column setup always runs.
                    If Not isDTBCreated Then
                        'Adding column
                        If Not MetadataHandler.PropertyTable.Columns.Contains(My.Resources._iName) Then MetadataHandler.PropertyTable.Columns.Add(My.Resources._iName)

                        _customPropertyName = ""

                        If Not MetadataHandler._specificProperties Is Nothing Then
                            'Iterating the values
                            For Itr As Integer = 0 To MetadataHandler._specificProperties.Length - 1
                                'Check the property table is contains the specific properties and its property value
                                If Not MetadataHandler.PropertyTable.Columns.Contains(MetadataHandler._specificProperties(Itr).Trim) AndAlso Not MetadataHandler.PropertyTable.Columns.Contains(My.Resources._replyOpenDoubleQuotes & MetadataHandler._specificProperties(Itr).Trim & My.Resources._replyClosedDoubleQuotes) Then
                                    'Adding values to property table
                                    MetadataHandler.PropertyTable.Columns.Add(MetadataHandler._specificProperties(Itr).Trim)
                                Else
                                    'Writing the information to the error log
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources.dupliacteColumn, MetadataHandler._specificProperties(Itr))
                                End If
                            Next
                        End If
                        'Checking whether the properties exists or not
                        If Not MetadataHandler._specificProperties Is Nothing Then

                            'Adding rows
                            MetadataHandler.PropertyTable.Rows.Clear()
                            ' The rows are cleared first, so this header row is the only row in
                            ' the table when it is written below.
                            dr1 = MetadataHandler.PropertyTable.NewRow

                            dr1(0) = My.Resources._iName

                            'Iterating the values
                            For parseProp As Integer = 0 To MetadataHandler._specificProperties.Length - 1
                                'Check the property table is contains the specific properties and its property value
                                If Not MetadataHandler.PropertyTable.Columns.Contains(MetadataHandler._specificProperties(parseProp)) OrElse Not MetadataHandler.PropertyTable.Columns.Contains(My.Resources._replyOpenDoubleQuotes & MetadataHandler._specificProperties(parseProp).Trim & My.Resources._replyClosedDoubleQuotes) Then
                                    ' The cell is found by the column name that the first loop
                                    ' added for this property.
                                    dr1(MetadataHandler._specificProperties(parseProp).Trim) = MetadataHandler._specificProperties(parseProp).Trim
                                Else
                                    'Writing the information to the error log
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources.dupliacteColumn, MetadataHandler._specificProperties(parseProp))
                                End If
                            Next

                            'Adding row to database table
                            MetadataHandler.PropertyTable.Rows.Add(dr1)
                        End If

                        'Checking whether error is occured
                        If Err.Number <> 0 Then
                            _isErrorOccured = True
                            'Writing information to the error log
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._errorWritingDataTable, Err.Number, Err.Description)
                            'Clearing errors if any
                            Err.Clear()
                            'Setting focus on control
                            SheetNameTextBox.Focus()
                        End If
                    Else
                        isDTBCreated = False
                    End If

                    ' _isErrorOccured is a form field that is not reset in this method, so an
                    ' error flagged earlier also blocks this write.
                    If Not _isErrorOccured Then
                        processStatusUpdater.CanCancel = True
                        'Updating the process status that writing metadata file started
                        processStatusUpdater.StartProcess(Me, My.Resources._metadataFileCreationStarted, Nothing)
                        ' The table is written with _sheetName as the sheet name, to the path
                        ' logged on entry.
                        Err.Clear()
                        OpenXmlManager.Write(IO.Path.Combine(_outputFolder, OutputPath & My.Resources._fstExtn & ExportFileName.ToLower.ToString()), _sheetName, MetadataHandler.PropertyTable)
                        If Err.Number <> 0 Then
                            recurseStatus = Err.Description
                            Err.Clear()
                        End If
                        'Raising error if error happened
                        If Not String.IsNullOrEmpty(recurseStatus) Then
                            MessageBox.Show(My.Resources._error & recurseStatus, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            _isErrorOccured = True
                        End If
                    End If
                End If
            Else
                _isErrorOccured = True
                'Writing information to the error log
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._errorWritingDataRow, Err.Number, Err.Description)
            End If
        Else
            'Getting errors if any
            Err.Clear()
            'Checking whether the file exists
            If File.Exists(metadataFileFullPath) Then
                'Setting file status
                bExistingFileStatus = True
                'Create a new file stream with existing file
                FS = New FileStream(metadataFileFullPath, FileMode.Append)
            Else
                'Setting file status
                bExistingFileStatus = False
                'Create a new file stream
                FS = New FileStream(metadataFileFullPath, FileMode.Create)
            End If
            'Checking whether error is occured
            If Err.Number <> 0 Then
                'Displaying message box
                MessageBox.Show(My.Resources._error & Err.Description, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                'Setting focus on control
                MetadataFileNameTextBox.Focus()
                'Setting status true
                IsFinished = True
            End If
            'Clearing errors if any
            Err.Clear()
            'Creating stream writer
            MetadataHandler._gstreamWriter = New StreamWriter(FS, System.Text.Encoding.Unicode)
            'Checking whether error is occured
            If Err.Number = 0 Then
                ' The header and the custom name are reset on every call, so fields from an
                ' earlier export do not pile up.
                _headerLine = ""

                _customPropertyName = ""
                'Checks the property is not nothing
                If Not MetadataHandler._specificProperties Is Nothing Then
                    ' This list drops repeated property names with an exact, case-sensitive match.
                    ' For example, Author, Title, Author gives two header fields.
                    Dim PropertyValueList As New List(Of String)

                    'Iterating the values
                    For Itr As Integer = 0 To MetadataHandler._specificProperties.Length - 1
                        'Check the value is already contains the specific property set name.
                        'If the value is not contains the specific property set name
                        If Not PropertyValueList.Contains(MetadataHandler._specificProperties(Itr)) Then

                            ' Each field is wrapped in the prefix and suffix resources and joined
                            ' with no separator.
                            _headerLine = "" & _headerLine & My.Resources._fstFieldPrefix & MetadataHandler._specificProperties(Itr) & My.Resources._fstFieldSuffix
                            'Adding the value to value list
                            PropertyValueList.Add(MetadataHandler._specificProperties(Itr))
                        End If
                    Next
                    PropertyValueList = Nothing
                End If

                'Writing header field names to metadata file
                If Not MetadataHandler._inputProperties Is Nothing Then
                    ' Both branches write the same line, so the header does not depend on
                    ' _inputProperties.
                    MetadataHandler._gstreamWriter.WriteLine(My.Resources._ObjectOpenDoubleBraces & _headerLine)
                Else
                    MetadataHandler._gstreamWriter.WriteLine(My.Resources._ObjectOpenDoubleBraces & _headerLine)
                End If

                'Checking whether there is any error
                If Err.Number = 0 Then
                    processStatusUpdater.CanCancel = True

                    'Updating status message that metadata file creation started
                    processStatusUpdater.StartProcess(Me, My.Resources._metadataFileCreationStarted, Nothing)
                Else
                    _isErrorOccured = True
                    'Writing information to the error log
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._errorWritingHeaderRow, Err.Number, Err.Description)
                End If

                'Closing stream writer
                MetadataHandler._gstreamWriter.Close()
                'Destroying stream writer
                MetadataHandler._gstreamWriter.Dispose()
            Else
                _isErrorOccured = True
                'Writing information to the error log
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._errorCreatingStreamMetadataFile, Err.Number, Err.Description)
            End If
            'Closing stream
            MetadataHandler._gstreamWriter = Nothing
            FS.Close()
            'Disposing stream
            FS.Dispose()
            FS = Nothing
        End If
        'Writing logs to event log
        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._streamMetadata, My.Resources._exiting, metadataFileFullPath, FileExtension2, _sheetName)

    End Sub

    ''' <summary>
    ''' this routine is used to check the metadata file in xml or fst format
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExportToPath(ByVal tempMsg As String)

        Dim _propertyValList As List(Of String) = New List(Of String)

        On Error Resume Next

        'Checking whether the operation is cancelled
        If _isOperationCanceled OrElse processStatusUpdater.IsCancelRequested Then
            Return
        End If

        'Getting metadata file format
        ExportFileName = MetadataFileFormatCombobox.SelectedItem

        'Exchanging the values
        Dim metadataFileFullPath As String = IO.Path.Combine(_outputFolder, OutputPath & My.Resources._fstExtn & ExportFileName)

        ' The caller's message is kept in ExportFormat for later use.
        ExportFormat = tempMsg

        'Writing property details to error log
        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCheck, My.Resources._entering, metadataFileFullPath, FileExtension2, tempMsg)

        'If metadata file format is XML
        If String.Equals(ExportFileName, My.Resources._XML, StringComparison.InvariantCultureIgnoreCase) Then
            'Clearing errors if any
            Err.Clear()
            'Checking whether the error is occured
            If Err.Number = 0 Then
                Dim isDTBCreated As Boolean = False

                'Check the file is exists
                If IO.File.Exists(metadataFileFullPath) Then

                    If Not isDTBCreated Then
                        'Adding rows
                        Dim dr As DataRow = MetadataHandler.PropertyTable.NewRow()
                        'Checking whether property exists or not
                        If Not MetadataHandler._specificProperties Is Nothing Then
                            ' ItemArray fills the cells by position. More values than columns
                            ' raises an error, which the check below picks up.
                            dr.ItemArray = MetadataHandler._specificProperties
                        End If
                        'Checking whether error is occured
                        If Err.Number <> 0 Then
                            'Displaying errors if any
                            MessageBox.Show(Err.Description)
                            'Displaying message box
                            MessageBox.Show(My.Resources._errorPrefix & Err.Description, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            'Writing information to the error log
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCheck, My.Resources._errorWritingDataTable, Err.Number, Err.Description)
                            'Clearing errors if any
                            Err.Clear()
                            'Setting focus to control
                            SheetNameTextBox.Focus()
                        End If
                    Else
                        isDTBCreated = False
                    End If
                Else
                    _isErrorOccured = True
                    'Writing information to the error log
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCheck, My.Resources._errorCreatingXMLFile, Err.Number, Err.Description)
                End If
            End If
        Else
            ' Only the XML format is checked here. Any other format sets the error flag and is
            ' logged.
            _isErrorOccured = True
            'Writing information to the error log
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCheck, My.Resources._errorCheckingMetadataFile, Err.Number, Err.Description)
        End If
        'Writing logs to event log
        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCheck, My.Resources._exiting, metadataFileFullPath, FileExtension2, tempMsg)

    End Sub

    ''' <summary>
    ''' this function is used to count the items of the source directory and process its sub directories
    ''' </summary>
    ''' <param name="directoryPath"></param>
    ''' <param name="includeSubDirectories"></param>
    ''' <param name="metadataFilePath"></param>
    ''' <param name="metadataFileFormat"></param>
    ''' <param name="_targetDirectory"></param>
    ''' <param name="progressStep"></param>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Private Function ProcessRootDirectory(ByVal directoryPath As String, ByVal includeSubDirectories As Boolean, ByVal metadataFilePath As String, ByVal metadataFileFormat As String, ByVal _targetDirectory As String, ByVal progressStep As Double) As Boolean

        ' If GetFiles or GetDirectories fails, the array stays Nothing and the counts below fall
        ' back to 0.
        On Error Resume Next

        Dim files As String() = Nothing
        Dim subDirectories As String() = Nothing

        'Checking whether the operation is cancelled
        If Not _isOperationCanceled AndAlso Not processStatusUpdater.IsCancelRequested Then
            'Checking whether error occured
            If Err.Number = 0 Then
                files = Directory.GetFiles(directoryPath)
                subDirectories = Directory.GetDirectories(directoryPath)

                'Checking whether the directory is the source directory
                If String.Compare(directoryPath, SourceFolder, True, CultureInfo.InvariantCulture) = 0 Then
                    Dim rootFileCount As Long
                    Dim rootDirectoryCount As Long
                    ' IIf evaluates both arguments, so files.Length is read even when files is
                    ' Nothing. The error skips the assignment, and the count keeps its default of
                    ' 0.
                    rootFileCount = CLng(IIf(Not files Is Nothing, CLng(files.Length), 0))
                    rootDirectoryCount = CLng(IIf(Not subDirectories Is Nothing, CLng(subDirectories.Length), 0))
                    TotalAmount = rootFileCount + rootDirectoryCount
                    ProcessIndex = 0
                    FileCount += rootFileCount
                    DirectoryCount += rootDirectoryCount
                Else
                    Dim subFileCount As Long
                    Dim subDirectoryCount As Long
                    Dim itemCount As Long
                    itemCount = 0
                    subFileCount = CLng(IIf(Not files Is Nothing, CLng(files.Length), 0))
                    subDirectoryCount = CLng(IIf(Not subDirectories Is Nothing, CLng(subDirectories.Length), 0))
                    itemCount = subFileCount + subDirectoryCount
                    FileCount += subFileCount
                    DirectoryCount += subDirectoryCount
                    'Splitting the progress step among the items
                    If itemCount > 0 Then
                        ' The caller's share is split evenly among this folder's items. For
                        ' example, a step of 0.5 over 4 items gives 0.125 each.
                        progressStep *= 1 / itemCount
                    Else
                        ' An empty folder returns False, and the caller then advances ProcessIndex
                        ' by its own step, so the folder still counts toward progress.
                        Return False
                    End If
                End If

                ' In this method, files lying directly in the source folder are not passed to
                ' ProcessFiles. Only the subfolders are walked.
                If Not _isOperationCanceled AndAlso Not processStatusUpdater.IsCancelRequested Then
                    If includeSubDirectories Then
                        Err.Clear()
                        Dim subFolders As String() = Directory.GetDirectories(directoryPath)
                        If Err.Number = 0 Then
                            ' Loop through sub-directories
                            For Each subFolder As String In subFolders
                                If includeSubDirectories Then
                                    If Not ProcessDirectory(subFolder, includeSubDirectories, metadataFilePath, metadataFileFormat, _targetDirectory, progressStep) Then
                                        'Updating status message that operation in progress
                                        ProcessIndex = ProcessIndex + progressStep
                                        processStatusUpdater.OnProcessStatusUpdate(SourceFolder, CurrentStatusCode)
                                    End If
                                    'Checking whether user clicked on cancel button
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        ' The loop stops only when CancelConfirmed is True after
                                        ' CancelProcess. Otherwise the walk goes on.
                                        If CancelConfirmed Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' The function is True only when the directory was read. It returns False if
                ' cancelled at entry or if the listing failed.
                ProcessRootDirectory = True
            Else
                'Displaying error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._processingRootDirectory, Err.Number, Err.Description)
            End If
        End If

    End Function

    ''' <summary>
    ''' this function is used to process the files of a directory and its sub directories
    ''' </summary>
    ''' <param name="directoryPath"></param>
    ''' <param name="includeSubDirectories"></param>
    ''' <param name="metadataFilePath"></param>
    ''' <param name="metadataFileFormat"></param>
    ''' <param name="_targetDirectory"></param>
    ''' <param name="progressStep"></param>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Private Function ProcessDirectory(ByVal directoryPath As String, ByVal includeSubDirectories As Boolean, ByVal metadataFilePath As String, ByVal metadataFileFormat As String, ByVal _targetDirectory As String, ByVal progressStep As Double) As Boolean

        ' If a listing fails, the counts fall back to 0, in the same way as in
        ' ProcessRootDirectory.
        On Error Resume Next

        Dim files As String() = Nothing
        Dim subDirectories As String() = Nothing

        'Checking whether the operation is cancelled
        If Not _isOperationCanceled AndAlso Not processStatusUpdater.IsCancelRequested Then
            'Checking whether error occured
            If Err.Number = 0 Then
                files = Directory.GetFiles(directoryPath)
                subDirectories = Directory.GetDirectories(directoryPath)

                'Checking whether the directory is the source directory
                If String.Compare(directoryPath, SourceFolder, True, CultureInfo.InvariantCulture) = 0 Then
                    Dim rootFileCount As Long
                    Dim rootDirectoryCount As Long
                    rootFileCount = CLng(IIf(Not files Is Nothing, CLng(files.Length), 0))
                    rootDirectoryCount = CLng(IIf(Not subDirectories Is Nothing, CLng(subDirectories.Length), 0))
                    TotalAmount = rootFileCount + rootDirectoryCount
                    ProcessIndex = 0
                    FileCount += rootFileCount
                    DirectoryCount += rootDirectoryCount
                Else
                    Dim subFileCount As Long
                    Dim subDirectoryCount As Long
                    Dim itemCount As Long
                    itemCount = 0
                    subFileCount = CLng(IIf(Not files Is Nothing, CLng(files.Length), 0))
                    subDirectoryCount = CLng(IIf(Not subDirectories Is Nothing, CLng(subDirectories.Length), 0))
                    itemCount = subFileCount + subDirectoryCount
                    FileCount += subFileCount
                    DirectoryCount += subDirectoryCount
                    'Splitting the progress step among the items
                    If itemCount > 0 Then
                        progressStep *= 1 / itemCount
                    Else
                        Return False
                    End If
                End If

                'Processing the files of the directory
                ProcessFiles(directoryPath, metadataFilePath, metadataFileFormat, _targetDirectory, progressStep)

                If Not _isOperationCanceled AndAlso Not processStatusUpdater.IsCancelRequested Then
                    If includeSubDirectories Then
                        Err.Clear()
                        Dim subFolders As String() = Directory.GetDirectories(directoryPath)
                        If Err.Number = 0 Then
                            ' Loop through sub-directories
                            For Each subFolder As String In subFolders
                                If includeSubDirectories Then
                                    If Not ProcessDirectory(subFolder, includeSubDirectories, metadataFilePath, metadataFileFormat, _targetDirectory, progressStep) Then
                                        'Updating status message that operation in progress
                                        ProcessIndex = ProcessIndex + progressStep
                                        processStatusUpdater.OnProcessStatusUpdate(SourceFolder, CurrentStatusCode)
                                    End If
                                    'Checking whether user clicked on cancel button
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If CancelConfirmed Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' True means the directory was read. Cancellation or a failed listing leaves the
                ' default False.
                ProcessDirectory = True
            Else
                'Displaying error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._metadataFileCreationStarted, Err.Number, Err.Description)
            End If
        End If

    End Function

    ''' <summary>
    ''' this routine is used to will copy the properties from the files
    ''' </summary>
    ''' <param name="directoryPath"></param>
    ''' <param name="metadataFilePath"></param>
    ''' <param name="metadataFileFormat"></param>
    ''' <param name="_targetDirectory"></param>
    ''' <param name="progressStep"></param>
    ''' <remarks></remarks>
    Private Function ProcessFiles(ByVal directoryPath As String, ByVal metadataFilePath As String, ByVal metadataFileFormat As String, ByVal _targetDirectory As String, ByVal progressStep As Double) As Boolean

        ' Errors here do not stop the walk. A file that fails is skipped and the loop goes on.
        On Error Resume Next

        'Checking whether the operation is cancelled
        If _isOperationCanceled OrElse processStatusUpdater.IsCancelRequested Then
            Exit Function
        End If

        Err.Clear()
        'Checking whether error occured
        If Err.Number = 0 Then

            'Declaring and assigning value to the variable
            Dim _diSourceDir As DirectoryInfo = New DirectoryInfo(directoryPath)
            'Declaring array of fileinfo
            Dim _objSFiles As FileInfo() = Nothing
            'Declaring array list
            Dim arr As ArrayList = New ArrayList()
            Dim aryFileInfo As ArrayList = New ArrayList()

            ' When the list view has items, the file types come from its group headers, with
            ' leading spaces trimmed and duplicates dropped. General (image 46) and custom (image
            ' 47) properties name no file type; when only those are chosen, all files are taken.
            ' Otherwise the stored list of all types is used.
            If DetailsListView.Items.Count > 0 Then
                'For loop used to add the property groups to the arraylist aryFileInfo
                'Declaring
                Dim i4 As Integer
                'Setting the loop
                For i4 = 0 To DetailsListView.Items.Count - 1
                    'Checking the value of ListView's index checked or not checked
                    If DetailsListView.Items(i4).ImageIndex < 46 AndAlso Not aryFileInfo.Contains(CType(DetailsListView.Items(i4).Group.Header, String).TrimStart()) Then
                        'Adding into an arraylist
                        aryFileInfo.Add(CType(DetailsListView.Items(i4).Group.Header, String).TrimStart())
                    End If
                Next
                If aryFileInfo.Count = 0 Then aryFileInfo.Add(My.Resources._allFilesType)
                'Setting the file type list
                _allFiles = aryFileInfo
            Else
                _allFiles = _allFileTypes
            End If

            Dim i2 As Integer
            'Looping through the file types and collecting the files of the directory
            For i2 = 0 To _allFiles.Count - 1

                ' Checking whther the value is exists or not
                If _allFiles(i2) = My.Resources._allFilesType Then
                    'Adding range of values
                    arr.AddRange(_diSourceDir.GetFiles())
                    ' Array.Resize on Nothing creates a new array of the given length.
                    Array.Resize(_objSFiles, arr.Count)
                    arr.CopyTo(_objSFiles)
                    Exit For
                Else
                    _currentIndex = i2
                    'Adding range of values
                    arr.AddRange(Array.FindAll(_diSourceDir.GetFiles(), AddressOf GetProperType))
                    Array.Resize(_objSFiles, arr.Count)
                    arr.CopyTo(_objSFiles)
                End If
            Next

            ' Stage 0 uses the target name as it is. Later stages add the stage number, so a
            ' target of Sheet at stage 2 becomes Sheet2.
            Dim fullPath As String = _targetDirectory

            'Checking whether there is any metadata index
            If ProcessingStage > 0 Then
                'Assinging file path
                fullPath = _targetDirectory & CStr(ProcessingStage)
            End If

            Dim fileCopy As FileInfo

            For Each fileCopy In _objSFiles

                'Updating status message that operation in progress
                ProcessIndex += progressStep
                processStatusUpdater.OnProcessStatusUpdate(SourceFolder, CurrentStatusCode)

                ' Past 65,000 rows the current table is written out under the current stage name,
                ' and a new stage begins. After the reset to 1, each later stage takes 65,000
                ' entries.
                If ExecutionStep > 65000 Then

                    ' ExportFileName is set by the export methods, so one of them must have run
                    ' before this write.
                    OpenXmlManager.Write(IO.Path.Combine(_outputFolder, OutputPath & My.Resources._fstExtn & ExportFileName.ToLower.ToString()), fullPath, MetadataHandler.PropertyTable)

                    ' The rows are cleared so the next stage does not repeat rows that were
                    ' already written.
                    MetadataHandler.PropertyTable.Rows.Clear()

                    ProcessingStage += 1
                    ExecutionStep = 1

                    fullPath = _targetDirectory & CStr(ProcessingStage)

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._metadataFileIndexExceeded, My.Resources._fileIterSubDir, metadataFilePath, metadataFileFormat, fullPath, fileCopy.FullName, ExecutionStep)
                End If

                MetadataHandler.WriteFileEntryInMetadataFile(metadataFilePath, metadataFileFormat, fullPath, fileCopy.FullName)

                ' ExecutionStep counts the rows in the current stage, while _totalCount and
                ' _exportedCount count across all stages and directories.
                ExecutionStep += 1
                _totalCount += 1
                _exportedCount += 1

                'Checking whether files processed equals to user specified files
                If _exportedCount = _maxRecordLimit Then

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._fileIterSubDir, My.Resources._metadataStopped)
                    ' Setting the cancel flag stops the whole walk, because every caller checks it
                    ' before doing more work.
                    _isOperationCanceled = True

                    Exit For

                ElseIf processStatusUpdater.IsCancelRequested Then
                    'Checking whether user clicked on cancel button
                    processStatusUpdater.CancelProcess()

                    If CancelConfirmed Then
                        ' A confirmed cancel leaves at once. If the cancel is not confirmed, the
                        ' loop carries on with the next file.
                        Exit Function
                    End If
                End If
            Next
        Else
            'Displaying error
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._fileIterSubDir, My.Resources._errorWhileProcessingFile, Err.Description)
        End If

    End Function

    ''' <summary>
    ''' this function is used to getting the property name in string form
    ''' </summary>
    ''' <param name="metadataColls"></param>
    ''' <param name="imageindex"></param>
    ''' <returns>Array Of Listview Items</returns>
    ''' <remarks></remarks>
    Public Function GetPropertyItems(ByVal metadataColls As ArrayList, ByVal imageindex As Integer) As ListViewItem()
        ' A null collection, or a null element on which ToString fails, is logged, and the
        ' function then returns Nothing.
        Try
            Dim ms As ArrayList = New ArrayList()
            ms.AddRange(metadataColls)
            ' An empty collection gives an empty array, because the upper bound is -1.
            Dim li(ms.Count - 1) As ListViewItem
            Dim i As Integer
            For i = 0 To ms.Count - 1
                ' Each item's text and Name are both the element's ToString, and every item shares
                ' the same image index.
                Dim l1 As ListViewItem = New ListViewItem(ms(i).ToString(), imageindex)
                l1.Name = ms(i).ToString()
                li(i) = l1
            Next
            Return li
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._getPropertyItem, My.Resources._errorGettingPropertyItem, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This copies the items in enumeration order. A null collection raises an error to the caller.
    ''' </summary>
    Private Function ToArrayList(ByVal col As ICollection) As ArrayList
        Dim myenum As IEnumerator = col.GetEnumerator()
        Dim props As New ArrayList()
        Do While myenum.MoveNext()
            props.Add(myenum.Current)
        Loop

        Return props
    End Function

    ''' <summary>
    ''' this function is used to get the format of the file
    ''' </summary>
    ''' <param name="fileExtension"></param>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Public Function GetFileExtenstion(ByVal fileExtension As System.IO.FileInfo) As Boolean

        ' The result is True when the extension is already listed, and False when it was just
        ' added or an error was logged. Extensions keep their leading dot and are matched with
        ' case, so .JPG and .jpg are kept apart.
        Try
            'searching whether the given file type
            'is already added to the collection or not
            If _allFiles.Contains(fileExtension.Extension) Then
                Return True
            Else
                _allFiles.Add(fileExtension.Extension)
            End If
            Return False

        Catch ex As Exception
            'Writing error to log
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources._message, My.Resources._getFileExtension, My.Resources._errorGettingFileExtension, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The FindAll result is discarded. Its only effect is that each new extension is added to
    ''' _allFiles through the predicate.
    ''' </summary>
    Private Sub FilterFilesByExtension(ByVal str() As FileInfo)
        Array.FindAll(str, AddressOf GetFileExtenstion)
    End Sub

#End Region

End Class
