' Reads image metadata by decoding a whole file as ASCII text, skipping its first line and parsing
' an XML block found in the rest. The constructor does all the work at once: it reads the file and
' calls ParsePsdFile, which fills the private string fields. The read-only properties only convert
' or format those strings. Resolution values are kept as numerator/denominator text and become
' numbers through GetRational and the Rational structure. Any failure reaches the caller as a
' plain Exception that carries only the original message.
Imports Pelvera.Windows.Parser
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace FileSystem
Friend Class FSPsdSpecialPropertyReader

    Structure Rational
        Public Numerator As Integer
        Public Denominator As Integer

        Public Function ToString(Optional ByVal Delimiter As String = "/") As String
            Return CStr(Numerator) & Delimiter & CStr(Denominator)
        End Function

        Public Function ToDouble() As Double
            Return Numerator / Denominator
        End Function

        Public Function ToInteger() As Integer
            Return CInt(Numerator / Denominator)
        End Function
    End Structure

    ''' <summary>
    ''' Every field starts empty, so a property reads an empty string or a zero resolution when the
    ''' file has no metadata block or no matching element.
    ''' </summary>
    Dim _colorSpace As String = String.Empty
    Dim _pixelXDimension As String = String.Empty
    Dim _pixelYDimension As String = String.Empty
    Dim _orientaion As String = String.Empty
    Dim _xResolution As String = String.Empty
    Dim _yResolution As String = String.Empty
    Dim _resolutionUnit As String = String.Empty
    Dim _createDate As String = String.Empty
    Dim _modifyDate As String = String.Empty
    Dim _metadataDate As String = String.Empty
    Dim _creatorTool As String = String.Empty

    Sub New(ByVal Filename As String)

        Try

            ' The whole file is loaded into memory before parsing. ASCII decoding turns each byte
            ' above 127 into a question mark, which keeps plain XML text intact.
            Dim streamFile As FileStream = New FileStream(Filename, FileMode.Open, FileAccess.Read)
            Dim byteSource(CInt(streamFile.Length)) As Byte
            streamFile.Read(byteSource, 0, CInt(streamFile.Length))
            streamFile.Dispose()
            ParsePsdFile(New StringReader(New String(Encoding.ASCII.GetChars(byteSource))))

        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try
    End Sub

    Public ReadOnly Property VerticalResolution As Double
        Get
            Dim rationalValue As Rational = GetRational(_xResolution)
            Return rationalValue.ToDouble()
        End Get
    End Property

    Public ReadOnly Property HorizontalResolution As Double
        Get
            Dim rationalValue As Rational = GetRational(_yResolution)
            Return rationalValue.ToDouble()
        End Get
    End Property

    Public ReadOnly Property Height As String
        Get
            Return _pixelXDimension
        End Get
    End Property

    Public ReadOnly Property Width As String
        Get
            Return _pixelYDimension
        End Get
    End Property

    Public ReadOnly Property Dimensions As String
        Get
            ' The check uses the resolution field, not the dimension fields. The text is built
            ' only when a resolution was found; otherwise the result is Nothing.
            If Not String.IsNullOrEmpty(_xResolution) Then
                Return Width & SR.GetString("FSPSDSPECIALPROPERTYREADER12") & Height & SR.GetString("FSPSDSPECIALPROPERTYREADER13")
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property CreationSoftware As String
        Get
            Return _creatorTool
        End Get
    End Property

    Public ReadOnly Property DateTimeOriginal As Date
        Get
            ' CDate parses with the current culture. Text it cannot read makes the getter return
            ' Nothing, which for a Date is its default value, so no error is raised.
            Try
                Return CDate(_createDate)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property DateTimeModified As Date
        Get
            Try
                Return CDate(_modifyDate)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function GetRational(ByVal value As String) As Rational

        Dim Value2 As New Rational

        If Not String.IsNullOrEmpty(value) Then

            Dim valuePart() As String = value.Split("/"c)

            Value2.Numerator = CInt(valuePart(0))

            Value2.Denominator = CInt(valuePart(1))

            Return Value2

        Else

            Value2.Numerator = 0
            Value2.Denominator = 1

            Return Value2

        End If

    End Function

    Private Sub ParsePsdFile(ByVal psdReader As StringReader)

        Try

            Dim i As Integer
            Dim j As Integer
            Dim strMetadataHeader As String
            Dim strMetadata As String
            Dim XmlDocFile As XmlDocument
            Dim xmlElement As XmlNodeList
            Dim tiffIfd0PropertiesSet() As String

            psdReader.ReadLine()

            strMetadata = psdReader.ReadToEnd()

            ' VB's And evaluates both operands. The block runs only when the text contains the
            ' first resource marker.
            If Not String.IsNullOrEmpty(strMetadata) And strMetadata.Contains(SR.GetString("FSPSDSPECIALPROPERTYREADER1")) Then

                ' Only the text before the first closing marker is kept. The marker is appended
                ' back so the kept text ends with it, and anything after it in the file is
                ' ignored.
                tiffIfd0PropertiesSet = Split(strMetadata, SR.GetString("FSPSDSPECIALPROPERTYREADER2"))

                strMetadataHeader = tiffIfd0PropertiesSet(0) + SR.GetString("FSPSDSPECIALPROPERTYREADER2")

                XmlDocFile = New XmlDocument()
                ' With no resolver, LoadXml does not fetch external DTDs or entities.
                XmlDocFile.XmlResolver = Nothing

                XmlDocFile.LoadXml(strMetadataHeader)

                xmlElement = XmlDocFile.GetElementsByTagName(SR.GetString("FSPSDSPECIALPROPERTYREADER3"))

                Try

                    For i = 0 To xmlElement.Count - 1

                        For j = 0 To xmlElement.Item(i).ChildNodes.Count - 1

                            Dim z As String

                            ' Drops any namespace prefix, so a child named prefix:Name becomes
                            ' Name. A name with no colon is kept whole, because IndexOf returns -1
                            ' and Substring(0) starts at the beginning.
                            z = xmlElement.Item(i).ChildNodes.Item(j).Name.Substring(xmlElement.Item(i).ChildNodes.Item(j).Name.IndexOf(":"c) + 1)

                            Dim newStrProperty As String = z.TrimStart(" "c)

                            ' Children whose local name matches none of the resource strings are
                            ' ignored. If a name appears more than once, the last one read wins.
                            Select Case newStrProperty

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER4")

                                    _pixelXDimension = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER5")

                                    _pixelYDimension = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER6")

                                    _xResolution = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER7")

                                    _yResolution = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER8")

                                    _resolutionUnit = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER9")

                                    _createDate = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER10")

                                    _modifyDate = xmlElement.Item(i).ChildNodes.Item(j).InnerText

                                Case SR.GetString("FSPSDSPECIALPROPERTYREADER11")

                                    _creatorTool = xmlElement.Item(i).ChildNodes.Item(j).InnerText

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

End Class
End Namespace
