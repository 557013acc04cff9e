Namespace FileSystem
Partial Friend Class FSWavSpecialPropertyReader
    Partial Public Class WMAVProperties

        ''' <summary>
        ''' Opens a Windows Media (ASF) file and reads the content description and extended
        ''' content description objects of its header; album, genre, year and track come from the
        ''' extended attributes.
        ''' </summary>
        Public Sub New(ByVal filename As String)
            _hdrGUID = New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C")
            _contentGUID = New Guid("75B22633-668E-11CF-A6D9-00AA0062CE6C")
            _extendedcontentGUID = New Guid("D2D0A440-E307-11D2-97F0-00A0C95EA850")
            _propertyKeys = New Hashtable()
            _propertyValues = New ArrayList()
            _openProperty = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Try
                _propertyReader = New BinaryReader(_openProperty)
                If New Guid(_propertyReader.ReadBytes(16)) <> _hdrGUID Then
                    Throw New InvalidDataException(filename)
                End If
                _propertyReader.ReadInt64()
                Dim objectCount As Integer = _propertyReader.ReadInt32()
                _propertyReader.ReadBytes(2)
                For i As Integer = 0 To objectCount - 1
                    Dim start As Long = _openProperty.Position
                    Dim objectGuid As New Guid(_propertyReader.ReadBytes(16))
                    Dim objectSize As Long = _propertyReader.ReadInt64()
                    If objectGuid = _contentGUID Then
                        processContentBlock()
                    ElseIf objectGuid = _extendedcontentGUID Then
                        processExtendedContentBlock()
                    End If
                    _openProperty.Position = start + objectSize
                Next
                album = getStringAttribute("WM/AlbumTitle")
                genre = getStringAttribute("WM/Genre")
                Integer.TryParse(getStringAttribute("WM/Year"), year)
                Integer.TryParse(getStringAttribute("WM/TrackNumber"), track)
            Finally
                _openProperty.Close()
            End Try
        End Sub
    End Class
End Class
End Namespace
