' Walks a source folder to count its files and subfolders, advance a progress value and report
' status, and build the lists of file extensions and metadata property names that feed
' FileTypeComboBox. CollectFileTypes gathers the distinct lower-case extensions of one folder and
' binds them to the combo box. ProcessDirectory goes through every extension held in _allFiles,
' opens the matching files as FSFile and gathers each extension's property names and values into
' _favoriteSet and _fileProperties. Both methods share TotalAmount, ProcessIndex, FileCount and
' DirectoryCount, and they reset them only when called on SourceFolder itself. ProcessDirectory
' recurses into subfolders, but only when updateListBox is True.
#Region "Imports"
Imports System.IO
Imports System.Globalization
Imports Pelvera.Windows.FileSystem
Imports Pelvera.Windows.Application
#End Region
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region

#Region "Methods"

#Region "Load File previous processing file system info"

    ''' <summary>
    ''' Returns False only for a non-root folder that holds no files and no subfolders, and True
    ''' otherwise; the recursive loop below uses that False to move the progress on for an empty
    ''' folder.
    ''' </summary>
    Private Function ProcessDirectory(ByVal sDir As String, ByVal percentIncrement As Double, ByVal updateListBox As Boolean) As Boolean

        Dim fileList As String() = Nothing
        Dim dirList As String() = Nothing

        Dim fileData As FileInfo()
        fileData = Nothing

        ' Create an instance of System.IO.DirectoryInfo class.
        Dim dir As New DirectoryInfo(sDir)

        ' Get the files and directories present in the current directory.
        fileList = Directory.GetFiles(sDir)
        fileData = dir.GetFiles
        dirList = Directory.GetDirectories(sDir)

        Dim fileCount As Long
        Dim dirCount As Long

        ' Comparing with SourceFolder ignores case, so a call on the root restarts the progress
        ' counters, while deeper calls only add to the running totals.
        If String.Compare(sDir, SourceFolder, True, CultureInfo.InvariantCulture) = 0 Then
            fileCount = CLng(IIf((Not fileList Is Nothing), fileList.Length, 0))
            dirCount = CLng(IIf((Not dirList Is Nothing), dirList.Length, 0))
            Me.TotalAmount = fileCount + dirCount
            ProcessIndex = 0
            Me.FileCount = Me.FileCount + fileCount
            Me.DirectoryCount = Me.DirectoryCount + dirCount
        Else
            Dim total As Long = 0
            Dim tempFileCount As Long
            Dim tempDirCount As Long
            tempFileCount = CLng(IIf((Not fileList Is Nothing), fileList.Length, 0))
            tempDirCount = CLng(IIf((Not dirList Is Nothing), dirList.Length, 0))
            total = tempFileCount + tempDirCount
            Me.FileCount = Me.FileCount + tempFileCount
            Me.DirectoryCount = Me.DirectoryCount + tempDirCount
            If total > 0 Then
                ' A subfolder's share of progress is split evenly over its entries: a share of 0.5
                ' with 3 files and 1 subfolder gives 0.5 / 4 = 0.125 per item. The root keeps the
                ' increment it was given unchanged.
                percentIncrement = percentIncrement * (1 / total)
            Else
                Return False
            End If
        End If

        Dim i As Integer
        Dim j As Integer
        If Not fileList Is Nothing Then
            If dir.GetFiles.Length > 0 Then
                ' When updateListBox is True, every combo box entry not already in _allFiles is
                ' added to both _allFiles and _allFileTypes, so the extension loop below also
                ' covers types that are already listed.
                If updateListBox = True Then
                    For i = 0 To FileTypeComboBox.Items.Count - 1
                        If Not (Me._allFiles.Contains(FileTypeComboBox.Items(i))) Then
                            Me._allFiles.Add(FileTypeComboBox.Items(i))
                            Me._allFileTypes.Add(FileTypeComboBox.Items(i))
                        End If
                    Next
                End If
                FilterFilesByExtension(fileData)
            End If
            ' Runs one pass per entry in _allFiles. Each pass collects into fresh key and value
            ' lists and labels _currentExtension and _currentValues with that entry.
            For j = 0 To Me._allFiles.Count - 1
                Dim metaDataArr As New ArrayList
                Dim metaValueArr As New ArrayList

                Me._currentIndex = j
                fileData = Array.FindAll(dir.GetFiles(), AddressOf GetProperType)
                Me._currentExtension.FileExtension = CType(Me._allFiles.Item(CType(Me._currentIndex, Integer)), String)
                Me._currentValues.FileExtension = CType(Me._allFiles.Item(CType(Me._currentIndex, Integer)), String)

                Dim i1 As Integer
                For i1 = 0 To fileData.Length - 1

                    ' Progress moves once for each filtered file in each extension pass, and it
                    ' moves before opening the file, so a file that fails to open still counts.
                    ProcessIndex = ProcessIndex + percentIncrement

                    Try
                        Dim fileName As String = "ABCDEF"
                        Dim stream As FileSystem.FSFile

                        stream = New FileSystem.FSFile()
                        stream.Open(CType(fileData(i1).FullName, String), True)

                        ' The first file that opens fills the lists. Names and values are added
                        ' side by side, so each name and its value share an index. If
                        ' SpecialProperties is Nothing, that file adds only the summary and
                        ' advanced entries.
                        If metaDataArr.Count <= 0 Then
                            If Not stream.SpecialProperties Is Nothing Then
                                metaDataArr.AddRange(CType(stream.SpecialProperties.Keys, ICollection))
                                metaValueArr.AddRange(CType(stream.SpecialProperties.Values, ICollection))
                                metaDataArr.AddRange(CType(stream.SummaryProperties.SummaryEnum.Keys, ICollection))
                                metaValueArr.AddRange(CType(stream.SummaryProperties.SummaryEnum.Values, ICollection))
                                metaDataArr.AddRange(CType(stream.AdvancedSummaryProperties.AdvancedEnum.Keys, ICollection))
                                metaValueArr.AddRange(CType(stream.AdvancedSummaryProperties.AdvancedEnum.Values, ICollection))
                            Else
                                metaDataArr.AddRange(CType(stream.SummaryProperties.SummaryEnum.Keys, ICollection))
                                metaValueArr.AddRange(CType(stream.SummaryProperties.SummaryEnum.Values, ICollection))
                                metaDataArr.AddRange(CType(stream.AdvancedSummaryProperties.AdvancedEnum.Keys, ICollection))
                                metaValueArr.AddRange(CType(stream.AdvancedSummaryProperties.AdvancedEnum.Values, ICollection))
                            End If
                        End If
                        ' Later files add only names not seen before. A name therefore keeps the
                        ' value from the first file that supplied it, and advanced properties come
                        ' only from that first file.
                        If Not stream.SummaryProperties Is Nothing Then
                            For Each keyVal1 As KeyValuePair(Of String, Object) In stream.SummaryProperties.SummaryEnum
                                If Not metaDataArr.Contains(keyVal1.Key) Then
                                    metaDataArr.Add(keyVal1.Key)
                                    metaValueArr.Add(keyVal1.Value)
                                End If
                            Next
                        End If
                        If Not stream.SpecialProperties Is Nothing Then
                            For Each keyVal2 As KeyValuePair(Of String, Object) In stream.SpecialProperties
                                If Not metaDataArr.Contains(keyVal2.Key) Then
                                    metaDataArr.Add(keyVal2.Key)
                                    metaValueArr.Add(keyVal2.Value)
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                Next

                ' Results are stored only if some name was found. Then fresh objects replace the
                ' stored ones, so the next pass cannot change them. With no names found, the same
                ' objects are reused and relabelled in the next pass.
                If metaDataArr.Count > 0 Then
                    Me._currentExtension.FileExtensionProperties = CType(metaDataArr, ArrayList)
                    Me._currentValues.PropertyDetails = CType(metaValueArr, ArrayList)
                    Me._favoriteSet.Extensions.Add(Me._currentExtension)
                    Me._fileProperties.Extensions.Add(Me._currentValues)
                    Me._currentExtension = New FileExtensionsAndProperties
                    Me._currentValues = New FilePropertyValues
                End If
                processStatusUpdater.OnProcessStatusUpdate("Processsing files", Me.CurrentStatusCode)

            Next

            fileList = Nothing
        End If

        ' Call recursively for each subdirectory.
        If Not dirList Is Nothing Then
            Try
                Dim directory As String
                For Each directory In dirList
                    ' AndAlso means that with updateListBox False no subfolder is visited at all.
                    ' A False result marks an empty subfolder, whose share is added here and which
                    ' is reported with DirectoryErrorCode.
                    If (updateListBox) AndAlso (ProcessDirectory(directory, percentIncrement, updateListBox)) = False Then
                        ProcessIndex = ProcessIndex + percentIncrement
                        processStatusUpdater.OnProcessStatusUpdate("Processsing folders", Me.DirectoryErrorCode)
                    End If
                Next
            Catch ex As Exception
            Finally
                ' An exception thrown by a nested call stops the walk over the remaining
                ' subfolders of this folder.
                dirList = Nothing
            End Try
        End If

        FileTypeComboBox.Enabled = True
        CustomPropertyNameTextBox.Enabled = True
        Dim j2 As Integer
        ' Extensions gathered here are merged into the combo box without duplicates. _allFiles is
        ' then cleared, so every call ends with it empty. A nested call clears it only after the
        ' parent's extension passes have finished.
        For j2 = 0 To Me._allFiles.Count - 1
            If Not FileTypeComboBox.Items.Contains(Me._allFiles.Item(j2)) Then
                FileTypeComboBox.Items.Add(Me._allFiles.Item(j2))
            End If
        Next
        ' Setting the index to 0 requires the combo box to hold at least one item at this point.
        FileTypeComboBox.SelectedIndex = 0
        Me._allFiles.Clear()
        Return True
    End Function
#End Region

#Region "Load File Extension And Properties"
    ''' <summary>
    ''' Lists one folder's files and subfolders, updates the same counters as ProcessDirectory and
    ''' adds each new lower-case file extension to _distinctExtensions. Subfolders are counted but
    ''' not entered. Returns False only for an empty non-root folder.
    ''' </summary>
    Private Function CollectFileTypes(ByVal sDir As String, ByVal percentIncrement As Double, ByVal updateListBox As Boolean) As Boolean

        Dim fileList As String() = Nothing
        Dim dirList As String() = Nothing

        Dim fileData As FileInfo()
        fileData = Nothing

        ' If listing fails, fileData or dirList stays Nothing, so that part counts as zero and no
        ' extensions are added.
        Try

            ' Create an instance of System.IO.DirectoryInfo class.
            Dim dir As New DirectoryInfo(sDir)

            ' Get the files and directories present in the current directory.
            fileData = dir.GetFiles
            dirList = Directory.GetDirectories(sDir)

        Catch ex As Exception
        End Try
        'if root directory
        If String.Compare(sDir, SourceFolder, True, CultureInfo.InvariantCulture) = 0 Then
            Dim fileCount As Long = CLng(If((Not fileData Is Nothing), fileData.Length, 0))
            Dim dirCount As Long = CLng(If((Not dirList Is Nothing), dirList.Length, 0))
            Me.TotalAmount = fileCount + dirCount
            ProcessIndex = 0
            Me.FileCount = Me.FileCount + fileCount
            Me.DirectoryCount = Me.DirectoryCount + dirCount
        Else
            Dim total As Long = 0
            Dim tempFileCount As Long
            Dim tempDirCount As Long
            tempFileCount = CLng(If((Not fileData Is Nothing), fileData.Length, 0))
            tempDirCount = CLng(If((Not dirList Is Nothing), dirList.Length, 0))
            total = tempFileCount + tempDirCount
            Me.FileCount = Me.FileCount + tempFileCount
            Me.DirectoryCount = Me.DirectoryCount + tempDirCount
            If total > 0 Then
                percentIncrement = percentIncrement * (1 / total)
            Else
                Return False
            End If
        End If

        If Not fileData Is Nothing Then

            Try
                Dim fileInfo As FileInfo
                Dim fileExtension As String
                For Each fileInfo In fileData

                    ' Extensions are lower-cased before the check, so ".TXT" and ".txt" produce
                    ' one entry.
                    If Me._distinctExtensions.Contains(fileInfo.Extension.ToLower) = False Then
                        fileExtension = fileInfo.Extension.ToLower
                        Me._distinctExtensions.Add(fileExtension)
                    End If

                    ProcessIndex = ProcessIndex + percentIncrement
                    processStatusUpdater.OnProcessStatusUpdate("Processsing files", Me.CurrentStatusCode)
                Next

            Catch ex As Exception
            Finally
                fileList = Nothing
            End Try
        End If

        ' Clearing DataSource first makes the combo box rebind and show the newly added
        ' extensions, even though the same list object is assigned again.
        FileTypeComboBox.DataSource = Nothing
        FileTypeComboBox.DataSource = Me._distinctExtensions

        Return True
    End Function
#End Region

#Region "Check wether the extension already exist or Not"

    ''' <summary>
    ''' Returns True when _currentList lacks the item. Otherwise the function ends without a Return
    ''' and yields the Boolean default, False.
    ''' </summary>
    Private Function IsNotExcluded(ByVal fileData1 As Object) As Boolean
        If Me._currentList.Contains(fileData1) = False Then Return True

    End Function
#End Region

#End Region
End Class
