Imports System.Text
Imports FileSystem
Imports Pelvera.Windows.Application.Logging

Namespace App.Documents

    ''' <summary>
    ''' Wraps one opened PDFFile and exposes its document information, page geometry, layout, mode
    ''' and per-page font lists. Read failures are written to the error log rather than thrown,
    ''' except for FileInfo and the font list properties.
    ''' </summary>
    Friend Class PdfDocumentReader : Implements IDisposable

        Private _Document As Document
        ''' <summary>
        ''' This holds the opened file. _Document is taken from it once in the constructor and
        ''' reused by every member.
        ''' </summary>
        Private _file As PDFFile
        ''' <summary>
        ''' This is set only after the file and its Document were both obtained. FileInfo depends on
        ''' it.
        ''' </summary>
        Private _FileName As String = Nothing

        Public Sub New(ByVal FileName As String)
            Try
                _file = New PDFFile(FileName)
                _Document = _file.Document
                ' This assignment comes last so that _FileName stays Nothing whenever opening the
                ' file or reading its Document fails.
                _FileName = FileName
            Catch ex As Exception
                ' The constructor never throws. If the file cannot be opened, the failure is
                ' logged with the file name and _Document and _FileName stay Nothing. Most getters
                ' then log and return "" or 0, while the setters, which have no Try, throw on the
                ' Nothing reference.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText600, FileName, StringTable.LookupText601)
            End Try
        End Sub

#Region " Properties "
        ''' <summary>
        ''' Gets or sets the name of the person or organization that created the original document.
        ''' </summary>
        ''' <value>The author of the document.</value>
        ''' <returns>The author of the document as a string. (read access)<br></br>
        ''' Void.(write access)</returns>
        ''' <remarks>This is an optional field whose value is a Unicode string representing the 
        ''' name of the document's originator.</remarks>
        Public Property Author() As String
            Get
                Try
                    ' Two different fallbacks let callers tell cases apart. LookupTextDefault
                    ' means the value was read but rejected by IsValidValue, and "" means reading
                    ' it failed and was logged.
                    If CBool(IsValidValue(_Document.Info.Author)) Then
                        Return _Document.Info.Author
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText260, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Author = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the topic of the contents of the file.
        ''' </summary>
        ''' <value>The subject of the file.</value>
        ''' <returns>The subject of the file as a string.(read access)<br></br>
        ''' Void.(write access)</returns>
        ''' <remarks>This is an optional field whose value is a Unicode string representing 
        ''' the subject of the document.</remarks>
        Public Property [Subject]() As String
            Get
                Try
                    If CBool(IsValidValue(_Document.Info.Subject)) Then
                        Return _Document.Info.Subject
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText599, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Subject = Value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the name of the product that created the original document.
        ''' </summary>
        ''' <value>The name of the application which created the file.</value>
        ''' <returns>The name of the application which created the PDF as string.(read access)<br></br>
        ''' Void.(write access)</returns>
        ''' <remarks>This is an optional field whose value is a Unicode string representing the 
        ''' name of the tool used to create the PDF file. For example, "Adobe Page Maker 6.0."</remarks>
        Public Property Creator() As String
            Get
                ' As with Author, Subject and Title, this validity check runs inside the Try. A
                ' failure while reading Info here is logged and "" is returned.
                Try
                    If CBool(IsValidValue(_Document.Info.Creator)) Then
                        Return _Document.Info.Creator
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText598, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Creator = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the date and time the document was most recently modified.
        ''' </summary>
        Public Property ModifiedDate() As String
            Get
                Try
                    ' Dates are returned as stored, with no IsValidValue check and no default
                    ' text.
                    Return _Document.Info.ModificationDate
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText263, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                _Document.Info.ModificationDate = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the type of Adobe Acrobat PDF conversion tool that generated the PDF file.
        ''' </summary>
        ''' <value>The name of the application which created the PDF file.</value>
        ''' <returns>The name of the PDF application which created the PDF file.</returns>
        ''' <remarks>This is an optional field whose value is a Unicode string representing the 
        ''' specific PDF conversion tool that was used to create the PDF file. For example, 
        ''' "Acrobat Distiller 3.0 for Windows."</remarks>
        Public ReadOnly Property Producer() As String
            Get
                Try
                    If CBool(IsValidValue(_Document.Info.Producer)) Then
                        Return _Document.Info.Producer
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText597, ex.Message)
                    Return ""
                End Try
            End Get
        End Property


        ''' <summary>
        ''' Gets or sets the date and time the file was created.
        ''' </summary>
        ''' <value>CreationDate is an optional field whose value is a date string representing the 
        ''' date and time the PDF file was originally created. </value>
        ''' <returns>The value of the date created as string.(read access)<br></br>
        ''' Void.(write access)</returns>
        Public Property CreationDate() As String
            Get
                Try
                    ' As with ModifiedDate, the stored value is passed through with no validity
                    ' check or default.
                    Return _Document.Info.CreationDate
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText583, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                _Document.Info.CreationDate = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the keywords of the document.
        ''' </summary>
        ''' <value>The value of the keywords.</value>
        ''' <returns>The keywords present in the PDF file as string.(read access)<br></br>
        ''' Void.(write access)</returns>
        Public Property Keywords() As String
            Get
                Try
                    If CBool(IsValidValue(_Document.Info.Keywords)) Then
                        Return _Document.Info.Keywords
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText263, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Keywords = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Try
                    If CBool(IsValidValue(_Document.Info.Title)) Then
                        Return _Document.Info.Title
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText261, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Title = Value
            End Set
        End Property

        Public Property Version() As String
            Get
                Try
                    ' The check reads the version of the underlying File, reached through a
                    ' PDFObjectWrapper cast, but the value returned comes from _Document.Version.
                    If CBool(IsValidValue(CType(_Document, PDFObjectWrapper).File.Version.ToString)) Then
                        ' All leading "{" and trailing "}" are stripped, so "{1.7}" becomes "1.7".
                        Return _Document.Version.ToString.TrimStart("{"c).TrimEnd("}"c)
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText523, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property Font() As String
            Get
                Try
                    If CBool(IsValidValue(_Document.Info.Font)) Then
                        Return _Document.Info.Font
                    Else
                        Return StringTable.LookupTextDefault
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText596, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                _Document.Info.Font = Value
            End Set
        End Property

        Public ReadOnly Property FileInfo() As System.IO.FileInfo
            Get
                Try
                    ' A new FileInfo is created on every call, so size and times are read from
                    ' disk when first accessed instead of being reused from an earlier call. If
                    ' opening failed, _FileName is Nothing and the constructor throws.
                    Dim strFileInfo As New System.IO.FileInfo(_FileName)
                    Return strFileInfo
                Catch ex As Exception
                    ' The exception is rethrown with only the message, so the original type is
                    ' lost.
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property


        ''' <summary>
        ''' Gets the PageWidth of the given PageNumber
        ''' </summary>
        ''' <value>The Page number as Integer</value>
        ''' <returns>The PageWidth of the given page number as double.</returns>
        ''' <remarks>Returns double value</remarks>
        Default Public ReadOnly Property PageWidth(ByVal PageNum As Integer) As Double
            Get
                Try
                    ' The page number is passed straight to Pages.Item with no range check. The
                    ' catch handles anything out of range.
                    Return _Document.Pages.Item(PageNum).Size.Width
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the PageHeight of the given PageNumber
        ''' </summary>
        ''' <value>The Page number as Integer</value>
        ''' <returns>The PageHeight of the given page number as int.</returns>
        ''' <remarks>Returns PageHeight value as integer</remarks>
        Public ReadOnly Property PageHeight(ByVal PageNum As Integer) As Integer
            Get
                Try
                    ' The result is an Integer, so a fractional height is rounded to the nearest
                    ' whole number. For example, 841.89 becomes 842.
                    Return _Document.Pages.Item(PageNum).Size.Height
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the PageSize of the given page.
        ''' </summary>
        ''' <value>The page number as int.</value>
        ''' <returns>The size of the page as string.</returns>
        ''' <remarks>Returns the page size of the given PageNumber</remarks>
        Public ReadOnly Property PageSize(ByVal PageNum As Integer) As String
            Get
                Try
                    ' A failure, such as a page number out of range, returns "" without logging.
                    Return _Document.Pages.Item(PageNum).Size.ToString
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the PageLayout value of the PDF file.
        ''' </summary>
        ''' <value>The value may be any of the Document.PageLayoutTypes enummeration</value>
        ''' <returns>The page layout type.(read access)<br></br>
        ''' Void.(write access)</returns>
        ''' <remarks>The page layout which should be used when the document is opened.</remarks>
        Public Property PageLayout() As Document.PageLayoutTypes
            Get
                Try
                    Return _Document.PageLayout
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText376, ex.Message)
                    Return Nothing
                End Try
            End Get
            Set(ByVal Value As Document.PageLayoutTypes)
                _Document.PageLayout = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the document's page mode, which specifies how to display the document on exiting full-screen mode.
        ''' </summary>
        ''' <value>The pageMode value may be any type of the page mode supported by the PageMode.</value>
        ''' <returns>The page mode value type.(read access)<br></br>
        ''' Void.(write access)</returns>
        ''' <remarks>The pageMode value may be any type of the page mode supported by the PageMode.</remarks>
        Public Property PageMode() As Document.PageModeTypes
            Get
                Try
                    Return _Document.PageMode
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText377, ex.Message)
                    Return Nothing
                End Try
            End Get
            Set(ByVal Value As Document.PageModeTypes)
                _Document.PageMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the PageCount of PDF file.
        ''' </summary>
        ''' <returns>The value of the page count of PDF file.</returns>
        Public ReadOnly Property PageCount() As Integer
            Get
                Try
                    ' This counts the pages enumerated by GetFontName, GetFontType and
                    ' GetFontEncoding, so each of those lists has this many entries when it
                    ' succeeds.
                    Return _Document.Pages.Count
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupTextPageCount, ex.Message)
                    Return 0
                End Try
            End Get
        End Property

        Public ReadOnly Property PageOrientation(ByVal PageNum As Integer) As OrientationTypes
            Get
                Try
                    Return _Document.Pages.Item(PageNum).Orientation
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText378, ex.Message)
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the Font names.
        ''' </summary>
        ''' <value>The Font name of PDF file as string.</value>
        Public ReadOnly Property FontNames() As String
            Get
                Try
                    Dim _TmpString As String = Nothing
                    Dim _FontName As List(Of String) = GetFontName()
                    ' Each name is followed by the LookupText595 separator, the last one included.
                    ' Pages with fonts A and B give "A" & sep & "B" & sep. With no pages the loop
                    ' never runs and the result is Nothing, not "".
                    For i As Integer = 0 To _FontName.Count - 1
                        _TmpString &= _FontName(i) & StringTable.LookupText595
                    Next
                    Return _TmpString
                Catch ex As Exception
                    ' Callers receive a plain Exception carrying only the message. The original
                    ' exception type and stack trace are not kept. This also covers GetFontName
                    ' returning Nothing after it has logged a failure.
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the FontTypes.
        ''' </summary>
        ''' <value>The Font type of PDF file as string.</value>
        Public ReadOnly Property FontTypes() As String
            Get
                Try
                    Dim _TmpString As String = Nothing
                    Dim _FontType As List(Of String) = GetFontType()
                    For i As Integer = 0 To _FontType.Count - 1
                        ' The format is the same as FontNames: one entry per page, each followed
                        ' by the LookupText595 separator.
                        _TmpString &= _FontType(i) & StringTable.LookupText595
                    Next
                    Return _TmpString
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the FontEncodings.
        ''' </summary>
        ''' <value>The Font encodings of PDF file as string.</value>
        Public ReadOnly Property FontEncodings() As String
            Get
                Try
                    Dim _TmpString As String = Nothing
                    Dim _FontEncoding As List(Of String) = GetFontEncoding()
                    For i As Integer = 0 To _FontEncoding.Count - 1
                        ' The format is the same as FontNames, with entries taken from
                        ' GetFontEncoding.
                        _TmpString &= _FontEncoding(i) & StringTable.LookupText595
                    Next
                    Return _TmpString
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

#End Region 'Properties

#Region " Methods "

        Private Function GetFontName() As List(Of String)
            Try
                Dim _FontNameList As New List(Of String)
                Dim _FontName1 As New List(Of String)

                ' There is one entry per page, in page order, with no de-duplication. A font used
                ' on five pages appears five times.
                For Each _Page As PDFPage In _Document.Pages
                    _FontNameList.Add(_Page.FontName)
                Next
                Return _FontNameList

            Catch ex As Exception
                ' The failure is logged and Nothing is returned instead of an empty list.
                ' FontEncodings, FontNames and FontTypes then fail on .Count and rethrow.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText594, ex.Message)
                Return Nothing
            End Try
        End Function

        Private Function GetFontType() As List(Of String)
            Try
                Dim _FontList As New List(Of String)
                For Each _page As PDFPage In _Document.Pages
                    _FontList.Add(_page.FontName)
                Next
                Return _FontList
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText593, ex.Message)
                Return Nothing
            End Try
        End Function

        Private Function GetFontEncoding() As List(Of String)
            Try
                Dim _FontEncodings As New List(Of String)
                Dim _FontEncodings1 As New List(Of String)
                ' This builds one entry per page from that page's BaseFont.SystemFontName, again
                ' in page order and with duplicates kept.
                For Each _page As PDFPage In _Document.Pages
                    _FontEncodings.Add(_page.BaseFont.SystemFontName)
                Next
                Return _FontEncodings
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText592, ex.Message)
                Return Nothing
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Dim disposableFile As IDisposable = TryCast(CObj(_file), IDisposable)
                If disposableFile IsNot Nothing Then disposableFile.Dispose()
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The result is typed Object, so every caller wraps it in CBool before branching.
        ''' </summary>
        Private Function IsValidValue(ByVal str As String) As Object
            Dim sourceConverted As String = String.Empty
            If Not String.IsNullOrEmpty(str) Then
                ' An ASCII round trip replaces every character outside 0 to 127 with "?".
                Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(str)
                sourceConverted = System.Text.Encoding.ASCII.GetString(b)
            End If
            If sourceConverted.Contains(StringTable.LookupText591) Then Return False
            Return True
        End Function

#End Region ' Methods

    End Class

End Namespace
