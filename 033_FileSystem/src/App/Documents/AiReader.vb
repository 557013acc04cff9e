Imports System.Text.RegularExpressions

Namespace App.Documents

''' <summary>
''' Reads the creation and modification dates, the creating tool and the metadata date of an
''' Adobe Illustrator file from the XMP packet that the file embeds.
''' </summary>
Friend Class AiReader
    Private ReadOnly _packet As String = String.Empty

    Public Sub New(ByVal fileName As String)
        Dim text As String = System.Text.Encoding.UTF8.GetString(File.ReadAllBytes(fileName))
        Dim start As Integer = text.IndexOf("<x:xmpmeta", StringComparison.Ordinal)
        Dim finish As Integer = text.IndexOf("</x:xmpmeta>", StringComparison.Ordinal)
        If start >= 0 AndAlso finish > start Then
            _packet = text.Substring(start, finish - start)
        End If
    End Sub

    ''' <summary>
    ''' The value of an XMP basic property, written as an element or as an attribute.
    ''' </summary>
    Private Function XmpValue(ByVal name As String) As String
        Dim found As Match = Regex.Match(_packet, "<xmp:" & name & ">([^<]*)</xmp:" & name & ">|xmp:" & name & "=""([^""]*)""")
        If Not found.Success Then
            Return String.Empty
        End If
        Return If(found.Groups(1).Success, found.Groups(1).Value, found.Groups(2).Value)
    End Function

    Private Function XmpDate(ByVal name As String) As DateTime
        Dim value As DateTime
        If DateTime.TryParse(XmpValue(name), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) Then
            Return value
        End If
        Return DateTime.MinValue
    End Function

    Public ReadOnly Property DateTimeOriginal() As DateTime
        Get
            Return XmpDate("CreateDate")
        End Get
    End Property

    Public ReadOnly Property DateTimeModified() As DateTime
        Get
            Return XmpDate("ModifyDate")
        End Get
    End Property

    Public ReadOnly Property MetadataDate() As DateTime
        Get
            Return XmpDate("MetadataDate")
        End Get
    End Property

    Public ReadOnly Property CreationSoftware() As String
        Get
            Return XmpValue("CreatorTool")
        End Get
    End Property
End Class

End Namespace
