' Reads audio tag metadata from two layouts. WMAVProperties decodes length-prefixed UTF-16 strings
' and typed attributes from _propertyReader at its current position. processContentBlock fills the
' five fixed text fields. processExtendedContentBlock stores named attributes in a Hashtable that
' maps each name to a type code and an index into an ArrayList, and getStringAttribute reads them
' back. MP3Properties reads the 128-byte ID3v1 tag at the end of a file in its constructor, fills
' its public fields and closes the file before returning. Both Dispose methods only reset the
' public fields.
Imports System.IO

Namespace FileSystem
Partial Friend Class FSWavSpecialPropertyReader
    Partial Public Class WMAVProperties
        Implements IDisposable
        ''' <summary>
        ''' The string fields start as Nothing. Each stays Nothing when its length in the content
        ''' block is zero.
        ''' </summary>
        Public title As String
        Public artist As String
        Public album As String
        Public genre As String
        Public copyright As String
        Public description As String
        Public rating As String
        Public year As Integer
        Public track As Integer
        Private _openProperty As FileStream
        Private _propertyReader As BinaryReader
        ''' <summary>
        ''' Maps each attribute name to a Value that holds its type code and its position in
        ''' _propertyValues. The two collections are filled together, one entry each per attribute,
        ''' which keeps those positions valid.
        ''' </summary>
        Private _propertyKeys As Hashtable
        Private _propertyValues As ArrayList
        Private _hdrGUID As Guid
        Private _contentGUID As Guid
        Private _extendedcontentGUID As Guid

        ''' <summary>
        ''' Valuelen counts UTF-16 code units including the terminating null. The loop reads
        ''' Valuelen - 1 units into the buffer, then consumes one more unit as the terminator, which
        ''' is dropped. For Valuelen 6 this reads 12 bytes and returns a five-character string. For
        ''' Valuelen 1 it reads only the terminator and returns an empty string.
        ''' </summary>
        Private Function readUnicodeString(ByVal Valuelen As Short) As String
            Try

                Dim UniCharBuffer(Valuelen - 2) As Char
                Dim i As Integer
                For i = 0 To Valuelen - 2
                    Dim UniChar As Short = _propertyReader.ReadInt16()
                    ' A code unit of 0x8000 or above reads as a negative Short, which
                    ' ChrW maps back to the same code unit.
                    UniCharBuffer(i) = ChrW(UniChar)
                Next

                ' The terminator is read only to move the reader past it; its value is not
                ' checked.
                Dim nullChar As Short = _propertyReader.ReadInt16()
                Return New String(UniCharBuffer)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads a 16-bit byte count and halves it to get code units. A count of 12 bytes gives 6
        ''' units, which is five characters plus the null. Convert.ToInt16 rounds a half to the
        ''' nearest even number, so an odd count of 11 also gives 6.
        ''' </summary>
        Private Function readUnicodeString() As String
            Try
                Return readUnicodeString(Convert.ToInt16(_propertyReader.ReadInt16() / 2))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads a 16-bit attribute count. For each attribute it then reads a name, a 16-bit type
        ''' code and a value whose layout depends on that code. It appends the value to
        ''' _propertyValues and records the name, type and index in _propertyKeys. DataPos starts at
        ''' zero, so the recorded indices match list positions only when _propertyValues is empty on
        ''' entry.
        ''' </summary>
        Private Sub processExtendedContentBlock()
            Try

                Dim i As Integer
                Dim name As String
                Dim dataType As Short
                Dim uSData As String
                Dim bData() As Byte
                Dim bDataLen As Short
                Dim bBoolData As Boolean
                Dim dWordData As Integer
                Dim qWordData As System.Int64
                Dim wordData As Short
                Dim AttrCount As Short
                Dim DataPos As Integer
                ' Value is a structure, so each Hashtable.Add boxes a copy. Reusing vKey across
                ' iterations therefore leaves the entries already stored unchanged.
                Dim vKey As Value

                AttrCount = _propertyReader.ReadInt16()
                ' The count is used as read, so a count of zero or less reads no attributes.
                For i = 0 To AttrCount - 1
                    name = readUnicodeString()
                    dataType = _propertyReader.ReadInt16()
                    ' A type code outside 0 to 5 matches no case. Nothing after its type field is
                    ' consumed, so the next attribute is read from that position.
                    Select Case dataType
                        Case 0 ' string
                            uSData = readUnicodeString()
                            vKey._dataType = 0
                            vKey._index = DataPos
                            ' Hashtable.Add throws on a name already present. A duplicate
                            ' attribute name therefore ends the parse with an exception, after the
                            ' earlier entries have been stored.
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(uSData)
                            DataPos = DataPos + 1
                        Case 1 ' byte
                            ' A byte array carries its own 16-bit length. ReadBytes returns fewer
                            ' bytes than asked for if the stream ends first.
                            bDataLen = _propertyReader.ReadInt16()
                            ReDim bData(bDataLen - 1)
                            bData = _propertyReader.ReadBytes(bDataLen)

                            vKey._dataType = 1
                            vKey._index = DataPos
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(bData)
                            DataPos = DataPos + 1
                        Case 2 ' boolean
                            ' Types 2 to 5 also carry a 16-bit length, which is read only to step
                            ' past it; the value's size comes from the type code. A boolean takes
                            ' four bytes, and any nonzero value counts as True.
                            bDataLen = _propertyReader.ReadInt16()
                            dWordData = _propertyReader.ReadInt32()
                            If dWordData = 0 Then
                                bBoolData = False
                            Else
                                bBoolData = True
                            End If
                            vKey._dataType = 2
                            vKey._index = DataPos
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(bBoolData)
                            DataPos = DataPos + 1
                        Case 3 ' dword
                            bDataLen = _propertyReader.ReadInt16()
                            dWordData = _propertyReader.ReadInt32()
                            vKey._dataType = 3
                            vKey._index = DataPos
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(dWordData)
                            DataPos = DataPos + 1
                        Case 4 ' qword
                            bDataLen = _propertyReader.ReadInt16()
                            qWordData = _propertyReader.ReadInt64()
                            vKey._dataType = 4
                            vKey._index = DataPos
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(qWordData)
                            DataPos = DataPos + 1
                        Case 5 ' word
                            bDataLen = _propertyReader.ReadInt16()
                            wordData = _propertyReader.ReadInt16()
                            vKey._dataType = 5
                            vKey._index = DataPos
                            _propertyKeys.Add(name, vKey)
                            _propertyValues.Add(wordData)
                            DataPos = DataPos + 1
                    End Select
                Next i

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        Private Sub processContentBlock()
            Try

                Dim intStringLen As Short
                Dim titleLen As Short
                Dim artistLen As Short
                Dim copyRightLen As Short
                Dim descriptionLen As Short
                Dim ratingLen As Short

                titleLen = _propertyReader.ReadInt16()
                artistLen = _propertyReader.ReadInt16()
                copyRightLen = _propertyReader.ReadInt16()
                descriptionLen = _propertyReader.ReadInt16()
                ratingLen = _propertyReader.ReadInt16()

                If (titleLen > 0) Then
                    ' The length is in bytes and includes the null. For example, 10 bytes gives 5
                    ' code units, which readUnicodeString turns into a four-character title.
                    intStringLen = CShort(titleLen / 2)
                    Me.title = readUnicodeString(intStringLen)
                End If
                If (artistLen > 0) Then
                    intStringLen = CShort(artistLen / 2)
                    Me.artist = readUnicodeString(intStringLen)
                End If

                If (copyRightLen > 0) Then
                    intStringLen = CShort(copyRightLen / 2)
                    Me.copyright = readUnicodeString(intStringLen)
                End If
                If (descriptionLen > 0) Then
                    intStringLen = CShort(descriptionLen / 2)
                    Me.description = readUnicodeString(intStringLen)
                End If
                If (ratingLen > 0) Then
                    intStringLen = CShort(ratingLen / 2)
                    Me.rating = readUnicodeString(intStringLen)
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the stored text of a string-typed attribute. A name that is absent, or whose
        ''' type code is not 0, gives an empty string rather than an error. Hashtable keys use
        ''' default string equality, so the lookup is case-sensitive.
        ''' </summary>
        Public Function getStringAttribute(ByVal name As String) As String
            Try

                Dim vKey As New Value
                If Not Me._propertyKeys.Contains(name) Then
                    Return String.Empty
                End If
                vKey = CType(Me._propertyKeys(name), Value)
                If (vKey._dataType) <> 0 Then
                    Return String.Empty
                End If
                Return CStr(Me._propertyValues(vKey._index))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Describes one stored attribute. _dataType is the type code from the extended block: 0
        ''' string, 1 bytes, 2 boolean, 3 dword, 4 qword, 5 word. _index is the attribute's position
        ''' in _propertyValues.
        ''' </summary>
        Private Structure Value
            Public _dataType As Short
            Public _index As Integer
        End Structure

        ''' <summary>
        ''' Only resets the public fields. Assigning Nothing to the Integer fields sets them to 0.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            album = Nothing
            artist = Nothing
            rating = Nothing
            copyright = Nothing
            description = Nothing
            genre = Nothing
            title = Nothing
            year = Nothing
            track = Nothing
        End Sub
    End Class

    Public Class MP3Properties
        Implements IDisposable

        ''' <summary>
        ''' Text fields start empty rather than Nothing. A file without a tag therefore still yields
        ''' empty strings and a year and track of 0.
        ''' </summary>
        Public title As String = String.Empty
        Public artist As String = String.Empty
        Public album As String = String.Empty
        Public genre As String = String.Empty
        Public comment As String = String.Empty
        Public year As Integer
        Public track As Integer
        Private _openProperty As FileStream
        Private _propertyReader As BinaryReader
        ''' <summary>
        ''' A genre byte is used as a direct index into this array, so the array position, not the
        ''' number in a resource name, decides which genre a byte means. The entries are not in
        ''' numeric resource-name order, and inserting or moving one shifts every genre after it.
        ''' </summary>
        Private genres() As String = {SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES1"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES2"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES3"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES4"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES5"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES6"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES7"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES8"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES9"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES10"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES11"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES12"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES13"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES14"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES15"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES16"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES17"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES18"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES19"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES20"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES21"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES22"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES23"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES24"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES25"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES26"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES27"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES28"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES29"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES30"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES31"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES32"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES33"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES34"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES35"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES36"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES37"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES38"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES39"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES40"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES41"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES42"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES43"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES125"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES126"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES44"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES45"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES46"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES47"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES48"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES49"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES50"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES51"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES52"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES53"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES54"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES55"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES56"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES57"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES58"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES59"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES60"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES61"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES62"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES63"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES64"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES65"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES66"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES67"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES68"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES69"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES70"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES71"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES72"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES73"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES74"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES75"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES76"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES77"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES78"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES79"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES80"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES81"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES82"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES83"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES84"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES85"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES86"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES87"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES88"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES89"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES90"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES91"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES92"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES93"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES94"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES95"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES96"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES97"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES98"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES99"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES100"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES101"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES102"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES103"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES104"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES105"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES106"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES107"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES108"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES109"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES110"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES111"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES112"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES113"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES114"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES115"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES116"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES117"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES118"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES119"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES120"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES121"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES122"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES123"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES124"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES127"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES128"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES129"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES130"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES131"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES132"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES133"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES134"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES135"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES136"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES137"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES138"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES139"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES140"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES141"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES142"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES143"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES144"), SR.GetString("FSWAVSPECIALPROPERTYREADERLISTOFMP3GENRES145")}

        Sub New(ByVal filename As String)
            Try

                _openProperty = New FileStream(filename, FileMode.Open, FileAccess.Read)
                _propertyReader = New BinaryReader(_openProperty, System.Text.Encoding.GetEncoding("iso-8859-1"))

                ' The tag fills the final 128 bytes: 3 for the identifier, 30 each for title,
                ' artist and album, 4 for the year, 28 for the comment, then one byte each for a
                ' separator, the track and the genre, so 3 + 90 + 4 + 28 + 3 = 128. A file shorter
                ' than 128 bytes makes Seek throw.
                Me._openProperty.Seek(-128&, SeekOrigin.End)

                Dim TrackData As Byte
                Dim TotalIdentifier() As Char

                ' The three identifier characters must read TAG. A file without a tag leaves
                ' every field at its initial value.
                TotalIdentifier = Me._propertyReader.ReadChars(3)
                If New String(TotalIdentifier) <> "TAG" Then
                    ' Returning here still runs the Finally block, so the file is closed on this
                    ' path too.
                    Return
                End If

                Array.Resize(Of Char)(TotalIdentifier, 29)

                ' The reader decodes ISO-8859-1, one byte per character, so ReadChars consumes
                ' exactly the number of bytes requested.
                TotalIdentifier = Me._propertyReader.ReadChars(30)

                ' Only trailing null padding is removed; trailing spaces stay part of the value.
                Me.title = New String(TotalIdentifier).TrimEnd(ControlChars.NullChar)

                TotalIdentifier = Me._propertyReader.ReadChars(30)

                Me.artist = New String(TotalIdentifier).TrimEnd(ControlChars.NullChar)

                TotalIdentifier = Me._propertyReader.ReadChars(30)

                Me.album = New String(TotalIdentifier).TrimEnd(ControlChars.NullChar)

                Dim Tempyear As String
                TotalIdentifier = New Char(3) {}

                TotalIdentifier = Me._propertyReader.ReadChars(4)

                Tempyear = New String(TotalIdentifier).TrimEnd(ControlChars.NullChar)

                ' A blank or non-numeric year field leaves year at 0.
                If IsNumeric(Tempyear) Then

                    Me.year = Convert.ToInt32(Tempyear)

                Else

                    Me.year = Nothing

                End If

                Array.Resize(Of Char)(TotalIdentifier, 2)

                TotalIdentifier = Me._propertyReader.ReadChars(28)

                Me.comment = New String(TotalIdentifier).TrimEnd(ControlChars.NullChar)

                ' This byte is read only to step over it. The track number is taken from the next
                ' byte, so track ranges from 0 to 255.
                TrackData = Me._propertyReader.ReadByte()

                TrackData = Me._propertyReader.ReadByte()

                Me.track = Convert.ToInt32(TrackData)
                TrackData = Me._propertyReader.ReadByte()

                ' A genre byte at or beyond the array length leaves genre empty instead of
                ' throwing.
                If Convert.ToInt32(TrackData) < genres.Length Then
                    Me.genre = genres(Convert.ToInt32(TrackData))
                End If

                ' The reader and stream are closed here and again in Finally. Closing them a
                ' second time has no further effect.
                Me._propertyReader.Close()
                Me._openProperty.Close()

            Catch ex As Exception
                Throw New Exception(ex.Message)
            Finally
                If Me._propertyReader IsNot Nothing Then Me._propertyReader.Close()
                If Me._openProperty IsNot Nothing Then Me._openProperty.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Resets the public fields only; year and track become 0.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            album = Nothing
            artist = Nothing
            comment = Nothing
            genre = Nothing
            title = Nothing
            year = Nothing
            track = Nothing
        End Sub
    End Class

End Class
End Namespace
