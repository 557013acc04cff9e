' Builds text reports about the entries of a zip package and exposes each one through a read-only
' property. The constructor opens the file only when ZipFile.IsZipFile accepts the path, then
' hands the archive to OpenZipFile. OpenZipFile makes six separate passes: names and count,
' modified dates, compression ratios, compressed sizes, uncompressed sizes and methods. Each pass
' has its own Try, so a failure is logged, leaves that report partly built and does not stop the
' later passes. The name list and count skip entries ending in FileSystemStrings.APP_XML_FILE, but
' the other passes cover every entry.
Imports System.IO
Imports My.Resources
Imports Pelvera.Windows.Application.Logging

Namespace FileSystem
Class FsPackageSpecialPropertyReader

#Region "Filed(s)"

    Private _zipFileNames As String = String.Empty
    Private _zipFileCount As Integer = 0
    Private _lastModifiedDate As String = String.Empty
    Private _compressionRatio As String = String.Empty
    Private _compressionSize As String = String.Empty
    Private _unCompressionSize As String = String.Empty
    Private _compressionMethod As String = String.Empty

    ''' <summary>
    ''' Numeric compression-method codes defined by the zip format: 0 means stored and 8 means
    ''' deflated.
    ''' </summary>
    Public Enum CompressionMethods As Short
        Storage = 0
        Deflated = 8
    End Enum

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Fills every report during construction. For a path that is not a zip file the constructor
    ''' returns with empty strings and a count of zero.
    ''' </summary>
    Public Sub New(ByVal packagePath As String)

        Try
            Dim file As ZipFile = Nothing

            If Not ZipFile.IsZipFile(packagePath) Then

            Else
                Dim filestream As New FileStream(packagePath, FileMode.Open, FileAccess.Read)
                Try
                    file = ZipFile.ReadZipFile(filestream)

                    Me.OpenZipFile(file)

                Catch ex As Exception
                    ' Errors while reading the archive are logged here. The outer Catch only sees
                    ' failures such as IsZipFile throwing or the file failing to open.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageAppZipListingError, _
                    FileSystemStrings.FSPackageAppZipListingErrorMessage + ex.Message)
                Finally
                    ' file is still Nothing if ReadZipFile threw, so it is disposed only when set.
                    ' The stream is always disposed.
                    If file IsNot Nothing Then file.Dispose()
                    filestream.Dispose()
                End Try
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#Region "Private Method(s)"
    Private Sub OpenZipFile(ByVal file As ZipFile)
        Try
            Dim i As Integer
            For i = 0 To file.EntryFileNames.Count - 1
                ' Only this pass filters by name, so FileCount can be lower than the number of
                ' lines in the other reports.
                If Not file.EntryFileNames(i).EndsWith(FileSystemStrings.APP_XML_FILE) Then
                    _zipFileNames = _zipFileNames + file.EntryFileNames(i) + FileSystemStrings.NewLine
                    _zipFileCount = _zipFileCount + 1
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
                    FileSystemStrings.FSPackageFilenameReadError + ex.Message)
        End Try

        Try
            Dim i As Integer
            For i = 0 To file.Count - 1
                ' Appends one line per entry in the form name, FileSystemStrings.Comma, date text,
                ' FileSystemStrings.NewLine.
                _lastModifiedDate = _lastModifiedDate + file(i).FileName + FileSystemStrings.Comma + file(i).LastModified.ToString() + FileSystemStrings.NewLine
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
                   FileSystemStrings.FSPackageAvgCompressedSizeReadError + ex.Message)
        End Try

        Try
            Dim i As Integer
            For i = 0 To file.Count - 1
                ' Decimal.Round with no digit count rounds to the nearest whole number, sending
                ' halves to the even neighbour. For example, 42.5 gives 42 and 43.5 gives 44. Each
                ' entry is followed only by FileSystemStrings.Percentage.
                _compressionRatio = _compressionRatio & file(i).FileName & FileSystemStrings.Comma & _
                Decimal.Round(CDec(file(i).CompressionRatio)) & FileSystemStrings.Percentage
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
                  FileSystemStrings.FSPackageCompressionRatioReadError + ex.Message)
        End Try

        Try
            Dim i As Integer
            For i = 0 To file.Count - 1
                ' Each entry contributes name, comma, byte count and FileSystemStrings.BytesSize,
                ' with no line break between entries.
                _compressionSize = _compressionSize & file(i).FileName & FileSystemStrings.Comma & _
                  file(i).CompressedSize & FileSystemStrings.BytesSize
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
             FileSystemStrings.FSPackageAverageUncompressedSizeReadError + ex.Message)
        End Try

        Try
            Dim i As Integer
            For i = 0 To file.Count - 1
                _unCompressionSize = _unCompressionSize & file(i).FileName & FileSystemStrings.Comma & _
                         file(i).UncompressedSize & FileSystemStrings.BytesSize
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
              FileSystemStrings.FSPackageCompressedSizeReadError + ex.Message)
        End Try

        Try
            Dim i As Integer
            For i = 0 To file.Count - 1
                ' Uses GetCompressionMethod to turn the entry's method code into display text.
                _compressionMethod = _compressionMethod + file(i).FileName + FileSystemStrings.Comma + _
                         Me.GetCompressionMethod(file, i) + FileSystemStrings.NewLine
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.APP_XML_META_INF_TEXT, FileSystemStrings.FSPackageReadError, _
             FileSystemStrings.FSPackageCompressionMethodReadError + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the entry's method code with CompressionMethods and returns the CompressionDeflate
    ''' or CompressionStore resource text. Any other code returns Nothing, which concatenates as an
    ''' empty string, so that line ends right after the comma.
    ''' </summary>
    Private Function GetCompressionMethod(ByVal file As ZipFile, ByVal zipFileCount As Integer) As String
        If file(zipFileCount).CompressionMethod = CompressionMethods.Deflated Then
            Return CompressionDeflate
        ElseIf file(zipFileCount).CompressionMethod = CompressionMethods.Storage Then
            Return CompressionStore
        End If

        Return Nothing
    End Function

#End Region

#Region "Public Propery(Get) Method(s)"

    Public ReadOnly Property FileNames() As String
        Get
            Return _zipFileNames
        End Get
    End Property

    ''' <summary>
    ''' Counts only the entries listed in FileNames.
    ''' </summary>
    Public ReadOnly Property FileCount() As Integer
        Get
            Return _zipFileCount
        End Get
    End Property

    Public ReadOnly Property LastModifiedDates() As String
        Get
            Return _lastModifiedDate
        End Get
    End Property

    Public ReadOnly Property CompressionRatio() As String
        Get
            Return _compressionRatio
        End Get
    End Property

    Public ReadOnly Property CompressedSize() As String
        Get
            Return _compressionSize
        End Get
    End Property

    Public ReadOnly Property UnCompressedSize() As String
        Get
            Return _unCompressionSize
        End Get
    End Property

    Public ReadOnly Property CompressionMethod() As String
        Get
            Return _compressionMethod
        End Get
    End Property

#End Region

End Class
End Namespace
