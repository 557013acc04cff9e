' Wraps one PDF file opened through the parser library and exposes its document-info fields, page
' geometry, layout settings and per-page font data as properties. The constructor loads the file
' once and stores the document that most properties then read or write. If loading fails, that
' field stays Nothing: most getters fall back to an empty string, zero or an enum default through
' their Catch blocks, while setters throw. Text getters filter values through IsValidvalue. The
' three font-list properties join per-page lists built by the private helpers into CR-LF separated
' text.
#Region " Imports "
Imports Pelvera.Windows.Parser
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.IO
#End Region

Namespace FileSystem

#Region " FSPDFSpecialPropertyReader "

''' <summary>
''' Summary of PDFReader.
''' </summary>
Friend Class FSPDFSpecialPropertyReader
    Implements IDisposable

#Region "Interfaces"
    ''' <summary>
    ''' Set once by the constructor from the opened file, and shared by every info, page and font
    ''' member; Nothing when opening failed.
    ''' </summary>
    Dim _pdfDocument As Document
    Dim _pdfFile As PDFFile
    ''' <summary>
    ''' Used only by FileInfo. It is assigned after the load calls, so it stays Nothing when PDFFile
    ''' throws.
    ''' </summary>
    Dim _pdfFileName As String = Nothing
#End Region

#Region "Constructor "

    Public Sub New(ByVal FileName As String)

        ' The order matters: if PDFFile or Document throws, none of the three fields is set, so
        ' the instance never holds a file name for a document that did not load.
        Try
            _pdfFile = New PDFFile(FileName)
            _pdfDocument = _pdfFile.Document
            _pdfFileName = FileName
        Catch ex As Exception
            ' The failure is logged with the file name and swallowed, so the caller still receives
            ' an instance; its getters then return fallbacks and its setters throw
            ' NullReferenceException.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDF, FileName, TextStrings.FSPDFCON)
        End Try

    End Sub

#End Region

#Region "summary Properties"

    ''' <summary>
    ''' Gets or sets  the author of summary in pdf  file.
    ''' </summary>
    Public Property Author() As String
        Get
            Try
                ' A value containing non-ASCII text or a literal question mark fails IsValidvalue,
                ' so an empty string is returned instead of the raw text. A null or empty Author
                ' passes the check and is returned unchanged.
                If IsValidvalue(_pdfDocument.Info.Author) Then
                    Return _pdfDocument.Info.Author
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFA, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal Value As String)
            ' Not wrapped in Try, so on an instance whose load failed this throws straight to the
            ' caller.
            _pdfDocument.Info.Author = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets  the subject of summary in pdf file.
    ''' </summary>
    Public Property Subject() As String
        Get
            Try
                ' Same IsValidvalue filter as Author.
                If IsValidvalue(_pdfDocument.Info.Subject) Then
                    Return _pdfDocument.Info.Subject
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFSU, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal Value As String)
            _pdfDocument.Info.Subject = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the creator of summary in pdf  file.
    ''' </summary>
    Public Property Creator() As String
        Get

            Try
                ' Same IsValidvalue filter as Author; the empty literal below is equivalent to
                ' String.Empty.
                If IsValidvalue(_pdfDocument.Info.Creator) Then
                    Return _pdfDocument.Info.Creator
                Else
                    Return ""
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFCTO, ex.Message)
                Return String.Empty
            End Try

        End Get
        Set(ByVal Value As String)
            _pdfDocument.Info.Creator = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ModificationDate of  pdf file.
    ''' </summary>
    Public Property ModifiedDate() As String
        Get
            Try
                ' The stored value is converted to String implicitly, so its text form comes from
                ' that conversion rather than from a fixed format.
                Dim str As String = _pdfDocument.Info.ModificationDate
                Return str
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFMOD, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            ' CDate parses using the current culture; text it cannot read throws
            ' InvalidCastException out of the setter, and nothing is assigned.
            _pdfDocument.Info.ModificationDate = CDate(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the Producer of summary in pdf  file.
    ''' </summary>
    Public ReadOnly Property Producer() As String
        Get
            Try
                ' Same IsValidvalue filter as Author; the property has no setter, so Producer can
                ' only be read here.
                If IsValidvalue(_pdfDocument.Info.Producer) Then

                    Return _pdfDocument.Info.Producer
                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFPRO, ex.Message)
                Return String.Empty
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the creation date of pdf  file.
    ''' </summary>
    Public Property CreationDate() As String
        Get
            Try
                ' Same implicit String conversion as ModifiedDate.
                Dim str As String = _pdfDocument.Info.CreationDate
                Return str
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFCRD, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            ' Same culture-dependent CDate parsing as ModifiedDate, with the same exception on
            ' unreadable text.
            _pdfDocument.Info.CreationDate = CDate(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the keywords of  pdf  file.
    ''' </summary>
    Public Property Keywords() As String
        Get
            Try
                ' Same IsValidvalue filter as Author.
                If IsValidvalue(_pdfDocument.Info.Keywords) Then
                    Return _pdfDocument.Info.Keywords
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFMOD, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal Value As String)
            _pdfDocument.Info.Keywords = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the title of summary in pdf  file.
    ''' </summary>
    Public Property Title() As String
        Get
            Try
                ' Same IsValidvalue filter as Author.
                If IsValidvalue(_pdfDocument.Info.Title) Then
                    Return _pdfDocument.Info.Title
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFTTL, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal Value As String)
            _pdfDocument.Info.Title = Value
        End Set
    End Property

    ''' <summary>
    '''  Gets or sets the version of pdf header file.
    ''' </summary>
    Public Property Version() As String
        Get
            Try
                If IsValidvalue(_pdfDocument.File.Version.ToString) Then

                    Dim str As String = (_pdfDocument.Version.ToString)
                    ' Strips any leading and trailing braces, so a version text of "{1.4}" comes
                    ' back as "1.4"; text without braces is returned unchanged.
                    Dim rStr As String = (str.TrimStart("{"c).TrimEnd("}"c))
                    Return rStr
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFVERS, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Font of pdf file.
    ''' </summary>
    Public Property Font() As String
        Get
            Try
                ' Same IsValidvalue filter as Author.
                If IsValidvalue(_pdfDocument.Info.Font) Then
                    Return _pdfDocument.Info.Font
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFFNT, ex.Message)
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            _pdfDocument.Info.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the fileinfo of a file.
    ''' </summary>
    Public ReadOnly Property FileInfo() As FileInfo
        Get
            Try

                ' With a null file name, FileInfo's constructor throws, and the Catch below
                ' rethrows a plain Exception that carries only the original message.
                Dim pdfFileInfo As _
                    New FileInfo(_pdfFileName)
                Return pdfFileInfo
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the size of pdf file width.
    ''' </summary>
    Default Public ReadOnly Property PageWidth(ByVal PageNum As Integer) As Double
        Get
            Try
                ' This is the class's default property, so reader(2) returns the width of page 2
                ' as the Pages collection indexes it. An index the collection rejects yields 0
                ' without logging.
                Return _pdfDocument.Pages(PageNum).Size.Width
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the size of pdf file height.
    ''' </summary>
    Public ReadOnly Property PageHeight(ByVal PageNum As Integer) As Integer
        Get
            Try
                ' CInt rounds to the nearest integer, with halves going to the even neighbour: a
                ' height of 841.89 becomes 842, and 595.5 becomes 596.
                Return CInt(_pdfDocument.Pages(PageNum).Size.Height)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the size of pdf file.
    ''' </summary>
    Public ReadOnly Property PageSize(ByVal PageNum As Integer) As String
        Get
            Try


                ' Uses the size object's own ToString text. Failure returns an empty string and,
                ' unlike the info getters, is not logged.
                Return _pdfDocument.Pages(PageNum).Size.ToString()
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the layout of pdf  file.
    ''' </summary>
    Public Property PageLayout() As Document.PageLayoutTypes
        Get
            Try
                Return _pdfDocument.PageLayout
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFPLL, ex.Message)
                ' Nothing converts to the enum's zero value, so a failed read cannot be told apart
                ' from a document that really holds that value.
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Document.PageLayoutTypes)
            _pdfDocument.PageLayout = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the mode of pdf file.
    ''' </summary>
    Public Property PageMode() As Document.PageModeTypes
        Get
            Try
                Return _pdfDocument.PageMode
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFPMD, ex.Message)
                ' As in PageLayout, Nothing becomes the enum's zero value.
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Document.PageModeTypes)
            _pdfDocument.PageMode = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the page count of  pdf  file.
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            Try
                ' Failure is logged and reported as 0 pages.
                Return _pdfDocument.Pages.Count
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFPCNT, ex.Message)
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the Page orientation of pdffile.
    ''' </summary>
    Public ReadOnly Property PageOrientation(ByVal PageNum As Integer) As OrientationTypes
        Get
            Try
                Return _pdfDocument.Pages(PageNum).Orientation
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFPORT, ex.Message)
                ' As in PageLayout, Nothing becomes the enum's zero value.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the embeddedFont of pdf file.
    ''' </summary>
    Public ReadOnly Property FontNames() As String
        Get
            Try

                ' Starting from Nothing works because the & operator treats Nothing as an empty
                ' string. A document with no pages leaves the loop unrun, so Nothing is returned.
                Dim sHoldResultBuffer As String = Nothing
                Dim ssHoldBuffer As _
                    Collections.Generic.List(Of String) = _
                    EmbeddedFontNames()


                ' If EmbeddedFontNames logged an error and returned Nothing, reading Count throws;
                ' the Catch then rethrows it as a plain Exception.
                For iCount As Integer = 0 To ssHoldBuffer.Count - 1

                    ' Each entry is followed by CR-LF, so pages whose fonts are A and B give "A"
                    ' CrLf "B" CrLf, with a trailing line break. Duplicate entries from different
                    ' pages are all kept.
                    sHoldResultBuffer = sHoldResultBuffer & ssHoldBuffer(iCount) & vbCrLf

                Next


                Return sHoldResultBuffer

            Catch Ex As Exception
                Throw New Exception(Ex.Message)
            End Try


        End Get

    End Property

    ''' <summary>
    ''' Gets the embeddedFont of pdf file.
    ''' </summary>
    Public ReadOnly Property FontTypes() As String
        Get
            Try


                Dim sHoldResultBuffer As String = Nothing

                ' Joined the same way as FontNames, including the Nothing result for zero pages
                ' and the exception when the helper returns Nothing.
                Dim ssHoldBuffer As _
                    Collections.Generic.List(Of String) = _
                    EmbeddedFontTypes()


                For iCount As Integer = 0 To ssHoldBuffer.Count - 1

                    sHoldResultBuffer = sHoldResultBuffer & ssHoldBuffer(iCount) & vbCrLf

                Next


                Return sHoldResultBuffer

            Catch Ex As Exception
                Throw New Exception(Ex.Message)
            End Try


        End Get

    End Property

    ''' <summary>
    ''' Gets the fontencodings of pdf file.
    ''' </summary>
    Public ReadOnly Property FontEncodings() As String
        Get
            Try


                Dim sHoldResultBuffer As String = Nothing

                ' Joined the same way as FontNames, but from each page's base-font system name.
                Dim ssHoldBuffer As _
                    Collections.Generic.List(Of String) = _
                    EmbeddedFontEncoding()

                For iCount As Integer = 0 To ssHoldBuffer.Count - 1

                    sHoldResultBuffer = sHoldResultBuffer & ssHoldBuffer(iCount) & vbCrLf

                Next

                Return sHoldResultBuffer

            Catch Ex As Exception
                Throw New Exception(Ex.Message)
            End Try

        End Get
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Gets the embeddedFont of pdf file.
    ''' </summary>
    Private Function EmbeddedFontNames() _
    As Collections.Generic.List(Of String)

        Try
            Dim ssRetBuffer As _
                  New Collections.Generic.List(Of String)

            Dim ssHoldBuffer As _
                New Collections.Generic.List(Of String)

            ' Adds one entry per page in collection order, with no de-duplication, so the list
            ' length equals the page count.
            For Each pdfpage As PDFPage In _pdfDocument.Pages
                Dim Str As String = pdfpage.FontName
                ssRetBuffer.Add(Str)
            Next pdfpage
            Return ssRetBuffer
        Catch Ex As Exception
            ' Logs and returns Nothing rather than a partial list, so one failing page discards
            ' every name gathered so far.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFFNTN, Ex.Message)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Gets the embeddedFont of pdf file.
    ''' </summary>
    Private Function EmbeddedFontTypes() _
    As Collections.Generic.List(Of String)

        Try
            Dim ssRetBuffer As _
                  New Collections.Generic.List(Of String)
            ' Reads the same per-page FontName as EmbeddedFontNames, with one entry per page.
            For Each pdfpage As PDFPage In _pdfDocument.Pages
                Dim Str As String = pdfpage.FontName
                ssRetBuffer.Add(Str)
            Next pdfpage
            Return ssRetBuffer

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFFNTP, Ex.Message)
            Return Nothing
        End Try


    End Function
#End Region

#Region "Font Encoding "
    ''' <summary>
    ''' Gets the fontencodings of pdf file.
    ''' </summary>
    Private Function EmbeddedFontEncoding() _
    As Collections.Generic.List(Of String)

        Try
            Dim ssRetBuffer As _
                 New Collections.Generic.List(Of String)

            Dim ssHoldBuffer As _
                New Collections.Generic.List(Of String)

            For Each pdfpage As PDFPage In _pdfDocument.Pages

                ' A page whose BaseFont is Nothing throws here; the Catch then logs the error and
                ' returns Nothing for the whole document.
                ssRetBuffer.Add(pdfpage.BaseFont.SystemFontName)
            Next pdfpage


            Return ssRetBuffer

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TextStrings.FSPDFFNTE, Ex.Message)
            Return Nothing
        End Try

    End Function
#End Region

#Region "IDisposable Members"
    ''' <summary>
    ''' Disposes the current instance of FSPDFSpecialPropertyReader.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        ' Nothing is released here, and the fields keep their references after Dispose returns.
        Try
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub
#End Region

#Region "PDFVALID "
    ''' <summary>
    ''' To Remove  character in pdf file that is not regularly readable using a texteditor.
    ''' </summary>
    Private Function IsValidvalue(ByVal value As String)
        ' Encoding to ASCII and back replaces every character outside the 0 to 127 range with "?".
        ' "Report" survives unchanged and yields True, while "Café" becomes "Caf?" and yields
        ' False. A text that already contains "?" also yields False. A null or empty value leaves
        ' str empty and yields True. The function declares no return type, so callers receive the
        ' Boolean as Object.
        Dim str As String = String.Empty
        If String.IsNullOrEmpty(value) = False Then
            Dim a() As Byte = Text.Encoding.ASCII.GetBytes(value)
            str = Text.Encoding.ASCII.GetString(a)
        End If
        If str.Contains("?") = True Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

End Class

#End Region

End Namespace
