' Pulls image metadata out of an XML block embedded in a file's raw bytes. The constructor reads
' the whole file, decodes it as ASCII text and passes a reader to ReadMetaData. ReadMetaData skips
' the first line, cuts the rest at an end marker, parses that prefix as XML and copies the inner
' text of selected child elements into private string fields. All parsing happens once, in the
' constructor. After that the properties only read those raw strings, converting resolutions
' through ParseRational and dates through CDate on each access.
Imports App.Documents.StringTable

Namespace App.Documents
Class PhotoMetadata

#Region " Private Variables "

    Private m_Reserved1 As String = String.Empty

    ''' <summary>
    ''' Each field holds the raw inner text of one matched element and stays String.Empty when the
    ''' file has no such element or no metadata block.
    ''' </summary>
    Private m_Height As String = String.Empty

    Private m_Width As String = String.Empty

    Private m_Reserved2 As String = String.Empty

    Private m_VerticalResolution As String = String.Empty

    Private m_HorizontalResolution As String = String.Empty

    Private m_AdditionalValue As String = String.Empty

    Private m_DateTimeOriginal As String = String.Empty

    Private m_DateTimeModified As String = String.Empty

    Private m_Reserved3 As String = String.Empty

    Private m_CreationSoftware As String = String.Empty

#End Region

#Region " Structures "

    ''' <summary>
    ''' Holds a fraction as two integers, because resolution values are stored as
    ''' "numerator/denominator" text.
    ''' </summary>
    Public Structure Rational
        Public Numerator As Integer
        Public Denominator As Integer

        ''' <summary>
        ''' Joins the two parts with the delimiter, so {72, 1} gives "72/1".
        ''' </summary>
        Public Function ToString(Optional ByVal Delimiter As String = "/") As String
            ToString = Me.Numerator & Delimiter & Me.Denominator
        End Function
        ''' <summary>
        ''' The division is done in Double, so 300/1 gives 300.0, and a zero denominator yields
        ''' Infinity or NaN rather than an exception.
        ''' </summary>
        Public Function ToDouble() As Double
            ToDouble = CDbl(Me.Numerator) / CDbl(Me.Denominator)
        End Function
        ''' <summary>
        ''' CInt rounds halves to even, so 5/2 = 2.5 gives 2 and 7/2 = 3.5 gives 4.
        ''' </summary>
        Public Function ToInteger() As Integer
            ToInteger = CInt(CDbl(Me.Numerator) / CDbl(Me.Denominator))
        End Function
    End Structure

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The text is re-parsed on each read, and an empty field parses as 0/1, which gives 0.0.
    ''' </summary>
    Public ReadOnly Property VerticalResolution() As Double
        Get
            Return ParseRational(Me.m_VerticalResolution).ToDouble
        End Get
    End Property

    Public ReadOnly Property HorizontalResolution() As Double
        Get
            Return ParseRational(Me.m_HorizontalResolution).ToDouble
        End Get
    End Property

    Public ReadOnly Property Height() As String
        Get
            Return Me.m_Height
        End Get
    End Property

    Public ReadOnly Property Width() As String
        Get
            Return Me.m_Width
        End Get
    End Property

    ''' <summary>
    ''' Whether a result is returned depends on the vertical resolution being present, not on width
    ''' or height. Without it the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property Dimensions() As String
        Get
            If Not String.IsNullOrEmpty(Me.m_VerticalResolution) Then
                Return Me.Width & LookupText243() & Me.Height & LookupText244()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property CreationSoftware() As String
        Get
            Return Me.m_CreationSoftware
        End Get
    End Property

    ''' <summary>
    ''' If CDate fails, including on the empty string of an absent element, the property returns
    ''' DateTime.MinValue as a "no date" value.
    ''' </summary>
    Public ReadOnly Property DateTimeOriginal() As DateTime
        Get
            Try
                Return CDate(Me.m_DateTimeOriginal)
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Get
    End Property

    Public ReadOnly Property DateTimeModified() As DateTime
        Get
            Try
                Return CDate(Me.m_DateTimeModified)
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Get
    End Property

#End Region

#Region " New() "

    ''' <summary>
    ''' ASCII decoding turns each byte into one character and turns bytes above 0x7F into '?', so
    ''' plain-ASCII XML survives intact inside binary image data.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Try
            Dim FileStreamer As New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim FileStreamContent(CInt(FileStreamer.Length)) As Byte
            FileStreamer.Read(FileStreamContent, 0, CInt(FileStreamer.Length))
            FileStreamer.Dispose()

            Dim TextReader As New System.IO.StringReader(New String(System.Text.Encoding.ASCII.GetChars(FileStreamContent)))

            ReadMetaData(TextReader)
        Catch ex As Exception
            ' Any failure while opening, reading or parsing surfaces as a plain Exception carrying
            ' only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Splits on '/', so "72/1" gives {72, 1}. Empty or Nothing gives 0/1, so callers get 0 instead
    ''' of a division by zero.
    ''' </summary>
    Private Function ParseRational(ByVal Value As String) As Rational
        If Not String.IsNullOrEmpty(Value) Then
            ' Retrieve the required values from the string value.
            Dim Values() As String = Value.Split("/"c)
            ParseRational.Numerator = CInt(Values(0))
            ParseRational.Denominator = CInt(Values(1))
            Return ParseRational
        Else
            ParseRational.Numerator = 0
            ParseRational.Denominator = 1
            Return ParseRational
        End If
    End Function

    Private Sub ReadMetaData(ByVal TextReader As System.IO.StringReader)
        Dim content As String
        Dim xmlText As String
        Dim parts() As String
        Dim i As Integer, j As Integer

        Try
            ' The first line of the decoded text is discarded before the search.
            TextReader.ReadLine()
            content = TextReader.ReadToEnd
            ' Parsing runs only when the start marker text occurs. Otherwise every field keeps its
            ' empty default.
            If Not String.IsNullOrEmpty(content) And content.Contains(LookupText232()) Then
                parts = Split(content, LookupText233())
                ' Split drops the separator, so the marker is appended again to make the text end
                ' with the end marker itself before LoadXml.
                xmlText = parts(0) & LookupText233()

                Dim xmlDoc As New System.Xml.XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(xmlText)
                Dim NodeList As System.Xml.XmlNodeList = xmlDoc.GetElementsByTagName(LookupText234())

                Try
                    For i = 0 To NodeList.Count - 1
                        For j = 0 To NodeList(i).ChildNodes.Count - 1
                            ' Everything up to the first colon is removed, so "ns:Width" becomes
                            ' "Width". A name with no colon is unchanged, because IndexOf gives -1
                            ' and adding 1 makes the start index 0.
                            Dim nodeName As String = NodeList(i).ChildNodes.Item(j).Name.Substring(NodeList(i).ChildNodes.Item(j).Name.IndexOf(":"c) + 1)
                            Dim localName As String = nodeName.TrimStart(" "c)
                            ' Children are visited in document order, so if the same name appears
                            ' more than once, the last value overwrites the earlier ones.
                            Select Case localName
                                Case Is = LookupText235()
                                    Me.m_Height = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText236()
                                    Me.m_Width = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText237()
                                    Me.m_VerticalResolution = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText238()
                                    Me.m_HorizontalResolution = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText239()
                                    Me.m_AdditionalValue = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText240()
                                    Me.m_DateTimeOriginal = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText241()
                                    Me.m_DateTimeModified = NodeList(i).ChildNodes.Item(j).InnerText
                                Case Is = LookupText242()
                                    Me.m_CreationSoftware = NodeList(i).ChildNodes.Item(j).InnerText
                            End Select
                        Next
                    Next
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
