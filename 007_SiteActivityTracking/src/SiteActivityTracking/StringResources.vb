' Holds a block of UTF-16 text stored as a compressed byte array and exposes fixed slices of it as
' strings. The shared constructor decompresses the array once into StringData. Each GetTextAt
' function then decodes one byte range with TextEncoding, and the number after GetTextAt is the
' starting byte offset. Decompress sizes its output from the header with ReadOutputLength.
' DecompressInto then chooses between a stored and a compressed payload and passes compressed data
' to DecompressBlock, which rebuilds bytes from literals, back-references and fill runs steered by
' 32-bit control words.
Namespace SiteActivityTracking

    Friend NotInheritable Class StringResources

        ''' <summary>
        ''' Filled once by the shared constructor; every getter indexes into it, so each offset plus
        ''' length must stay inside its decompressed size.
        ''' </summary>
        Friend Shared ReadOnly StringData As Byte()
        Friend Shared ReadOnly TextEncoding As System.Text.Encoding

        Friend Shared Function GetTextAt936() As String
            ' With UTF-16 each character takes two bytes, so these 36 bytes yield an 18-character
            ' string; every offset and length is even, so no character is split.
            Return TextEncoding.GetString(StringData, 936, 36)
        End Function

        Friend Shared Function GetTextAt286() As String
            Return TextEncoding.GetString(StringData, 286, 6)
        End Function

        Friend Shared Function GetTextAt1082() As String
            Return TextEncoding.GetString(StringData, 1082, 28)
        End Function

        Friend Shared Function GetTextAt1264() As String
            Return TextEncoding.GetString(StringData, 1264, 10)
        End Function

        Friend Shared Function GetTextAt764() As String
            Return TextEncoding.GetString(StringData, 764, 78)
        End Function

        Friend Shared Function GetTextAt908() As String
            Return TextEncoding.GetString(StringData, 908, 28)
        End Function

        Friend Shared Function GetTextAt172() As String
            Return TextEncoding.GetString(StringData, 172, 24)
        End Function

        Friend Shared Function GetTextAt582() As String
            Return TextEncoding.GetString(StringData, 582, 182)
        End Function

        Friend Shared Function GetTextAt502() As String
            Return TextEncoding.GetString(StringData, 502, 18)
        End Function

        Friend Shared Function GetTextAt300() As String
            Return TextEncoding.GetString(StringData, 300, 26)
        End Function

        Friend Shared Function GetTextAt1232() As String
            Return TextEncoding.GetString(StringData, 1232, 32)
        End Function

        Friend Shared Function GetTextAt76() As String
            Return TextEncoding.GetString(StringData, 76, 46)
        End Function

        Friend Shared Function GetTextAt472() As String
            Return TextEncoding.GetString(StringData, 472, 30)
        End Function

        Friend Shared Function GetTextAt1050() As String
            Return TextEncoding.GetString(StringData, 1050, 32)
        End Function

        Friend Shared Function GetTextAt842() As String
            Return TextEncoding.GetString(StringData, 842, 24)
        End Function

        Friend Shared Function GetTextAt376() As String
            Return TextEncoding.GetString(StringData, 376, 14)
        End Function

        Friend Shared Function GetTextAt122() As String
            Return TextEncoding.GetString(StringData, 122, 10)
        End Function

        Friend Shared Function GetTextAt390() As String
            Return TextEncoding.GetString(StringData, 390, 16)
        End Function

        Friend Shared Function GetTextAt196() As String
            Return TextEncoding.GetString(StringData, 196, 44)
        End Function

        ''' <summary>
        ''' Both this and GetTextAt0Of76 start at byte 0, so this 12-byte string is the first six
        ''' characters of that 76-byte one.
        ''' </summary>
        Friend Shared Function GetTextAt0Of12() As String
            Return TextEncoding.GetString(StringData, 0, 12)
        End Function

        Friend Shared Function GetTextAt240() As String
            Return TextEncoding.GetString(StringData, 240, 46)
        End Function

        Friend Shared Function GetTextAt994() As String
            Return TextEncoding.GetString(StringData, 994, 22)
        End Function

        Friend Shared Function GetTextAt562() As String
            Return TextEncoding.GetString(StringData, 562, 20)
        End Function

        Friend Shared Function GetTextAt360() As String
            Return TextEncoding.GetString(StringData, 360, 16)
        End Function

        Friend Shared Function GetTextAt0Of76() As String
            Return TextEncoding.GetString(StringData, 0, 76)
        End Function

        Friend Shared Function GetTextAt1320() As String
            Return TextEncoding.GetString(StringData, 1320, 56)
        End Function

        Friend Shared Function GetTextAt406() As String
            Return TextEncoding.GetString(StringData, 406, 52)
        End Function

        Friend Shared Function GetTextAt1110() As String
            Return TextEncoding.GetString(StringData, 1110, 70)
        End Function

        Shared Sub New()
            StringData = Decompress(New Byte() {3, 45, 3, 0, 0, 96, 5, 0, 0, 0, 0, 8, 160, 68, 0, 111, 0, 99, 0, 75, 0, 73, 0, 84, 0, 32, 0, 87, 0, 101, 0, 98, 32, 83, 0, 105, 0, 110, 0, 103, 0, 108, 64, 32, 170, 32, 8, 224, 0, 134, 3, 103, 64, 45, 176, 110, 120, 65, 0, 115, 0, 115, 136, 115, 0, 116, 0, 97, 96, 116, 0, 46, 0, 46, 0, 46, 0, 68, 184, 134, 12, 106, 81, 71, 149, 116, 32, 65, 240, 108, 138, 14, 142, 3, 99, 176, 105, 0, 118, 216, 116, 16, 101, 1, 1, 134, 8, 134, 4, 101, 0, 79, 17, 1, 85, 16, 104, 138, 19, 100, 232, 101, 0, 32, 106, 213, 199, 100, 0, 69, 0, 120, 105, 2, 101, 0, 112, 138, 14, 111, 128, 72, 1, 2, 6, 29, 32, 9, 1, 115, 33, 2, 111, 112, 101, 96, 22, 40, 134, 13, 6, 7, 6, 41, 115, 0, 117, 248, 86, 80, 163, 150, 99, 41, 2, 6, 43, 102, 56, 108, 97, 1, 121, 0, 86, 0, 121, 153, 1, 112, 9, 1, 110, 138, 44, 158, 63, 46, 0, 82, 138, 11, 111, 176, 114, 240, 6, 41, 82, 48, 110, 0, 86, 181, 208, 162, 77, 200, 6, 68, 109, 32, 110, 16, 103, 160, 114, 16, 113, 120, 134, 9, 116, 138, 48, 84, 0, 104, 0, 134, 5, 97, 147, 188, 0, 22, 17, 70, 17, 3, 114, 0, 109, 193, 5, 115, 170, 70, 85, 149, 0, 158, 64, 73, 10, 68, 99, 138, 58, 118, 105, 1, 87, 10, 40, 22, 11, 115, 0, 95, 41, 5, 101, 96, 73, 185, 3, 110, 32, 114, 131, 30, 1, 83, 248, 97, 9, 2, 116, 89, 2, 112, 0, 170, 171, 238, 141, 71, 152, 116, 216, 105, 88, 101, 169, 1, 22, 23, 6, 4, 121, 152, 111, 17, 2, 115, 144, 99, 184, 134, 45, 46, 130, 102, 138, 41, 134, 126, 6, 101, 6, 8, 80, 72, 6, 65, 116, 0, 36, 213, 234, 34, 170, 73, 1, 104, 129, 2, 115, 1, 5, 73, 161, 4, 134, 102, 99, 97, 2, 61, 10, 80, 109, 160, 134, 120, 134, 143, 44, 120, 110, 0, 61, 121, 4, 98, 0, 106, 10, 27, 116, 49, 5, 111, 129, 4, 101, 85, 52, 186, 213, 49, 6, 44, 168, 117, 120, 82, 128, 77, 0, 44, 24, 61, 170, 103, 134, 31, 111, 0, 102, 185, 1, 119, 209, 5, 6, 33, 134, 4, 121, 169, 4, 134, 148, 109, 32, 44, 33, 3, 116, 138, 16, 168, 234, 95, 192, 80, 0, 67, 9, 1, 114, 176, 61, 209, 3, 79, 193, 3, 80, 10, 4, 112, 120, 134, 94, 150, 109, 134, 120, 158, 109, 134, 82, 6, 175, 134, 131, 112, 129, 2, 58, 0, 47, 0, 47, 0, 119, 40, 106, 5, 171, 219, 98, 121, 1, 115, 129, 2, 46, 201, 10, 38, 140, 99, 80, 109, 144, 123, 0, 48, 0, 125, 32, 166, 77, 67, 112, 110, 33, 4, 101, 217, 3, 134, 64, 14, 187, 121, 89, 12, 30, 153, 87, 10, 23, 218, 85, 95, 173, 83, 121, 1, 111, 145, 2, 134, 166, 105, 48, 150, 209, 166, 7, 86, 168, 114, 153, 5, 102, 16, 101, 161, 3, 203, 28, 0, 22, 198, 14, 125, 142, 10, 80, 208, 111, 9, 13, 121, 161, 1, 46, 127, 66, 138, 83, 65, 85, 41, 86, 208, 241, 12, 112, 25, 6, 105, 185, 2, 97, 225, 4, 105, 138, 47, 69, 0, 134, 159, 110, 64, 115, 0, 72, 9, 2, 6, 205, 111, 41, 5, 32, 170, 49, 33, 0, 33, 0, 33, 128, 111, 10, 47, 246, 235, 106, 197, 32, 137, 2, 134, 227, 99, 57, 1, 134, 4, 134, 225, 142, 31, 6, 85, 6, 101, 121, 177, 14, 99, 217, 1, 6, 230, 134, 139, 108, 17, 14, 32, 161, 17, 101, 96, 6, 161, 116, 32, 116, 1, 2, 32, 0, 78, 24, 150, 70, 29, 129, 116, 33, 13, 134, 154, 103, 42, 29, 32, 0, 14, 21, 100, 193, 10, 6, 52, 32, 0, 76, 176, 103, 232, 71, 105, 1, 134, 132, 134, 137, 121, 0, 50, 105, 2, 64, 0, 51, 0, 94, 0, 130, 170, 85, 245, 35, 169, 10, 115, 0, 64, 0, 37, 48, 38, 185, 11, 42, 160, 98, 161, 8, 108, 224, 134, 29, 56, 1, 11, 51, 10, 1, 92, 18, 23, 120, 97, 2, 83, 217, 3, 116, 1, 4, 142, 32, 6, 185, 250, 23, 0, 128, 88, 209, 10, 76, 105, 20, 134, 4, 166, 228, 6, 147, 142, 207, 11, 12, 5, 6, 78, 150, 7, 67, 241, 5, 101, 0, 97, 0, 116, 0, 101, 0})
            ' Assigned after StringData, but no getter can run before the shared constructor
            ' finishes, so callers never see it unset.
            TextEncoding = System.Text.Encoding.Unicode
        End Sub

        Friend Shared Function Decompress(ByVal data As Byte()) As Byte()
            ' The header gives the exact decompressed size, so the array is allocated once; a zero
            ' length gives an empty array and DecompressInto writes nothing.
            Dim result As Byte() = New Byte(ReadOutputLength(data, 0) - 1) {}
            DecompressInto(data, 0, result, 0)
            Return result
        End Function

        ''' <summary>
        ''' Assembles width bytes, lowest first; for example, bytes 0x34 then 0x12 with width 2 give
        ''' 0x1234, and any width outside 1 to 4 gives 0.
        ''' </summary>
        Friend Shared Function ReadLittleEndianUInt(ByVal data As Byte(), ByVal index As Integer, ByVal width As Integer) As UInteger
            Select Case width
                Case 4
                    Return CUInt(data(index)) + (CUInt(data(index + 1)) << 8) + (CUInt(data(index + 2)) << 16) + (CUInt(data(index + 3)) << 24)
                Case 3
                    Return CUInt(data(index)) + (CUInt(data(index + 1)) << 8) + (CUInt(data(index + 2)) << 16)
                Case 2
                    Return CUInt(data(index)) + (CUInt(data(index + 1)) << 8)
                Case 1
                    Return CUInt(data(index))
            End Select
            Return 0UI
        End Function

        ''' <summary>
        ''' Copies forward one byte at a time, so a back-reference can overlap the bytes it is
        ''' producing; for example, offset 1 with count 5 repeats the previous byte five times.
        ''' </summary>
        Friend Shared Sub CopyBytes(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer, ByVal count As Integer)
            For i As Integer = 0 To count - 1
                destination(destinationIndex + i) = source(sourceIndex + i)
            Next
        End Sub

        Friend Shared Function ReadOutputLength(ByVal data As Byte(), ByVal index As Integer) As Integer
            ' Two header layouts are read: one that starts with the four-byte marker value checked
            ' here, and a short one whose first byte holds flags.
            If ReadLittleEndianUInt(data, index, 4) <> 961696590UI Then
                ' Bit 1 of the flags byte selects 4-byte size fields, otherwise 1-byte; the length
                ' follows the flags byte and the window field, so flags byte 1 puts it in the
                ' single byte at index 2.
                Dim width As Integer = If((data(index) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadLittleEndianUInt(data, index + width + 1, width)
                Return CInt(value And (&HFFFFFFFFUI >> ((4 - width) * 8)))
            End If
            ' In the marker layout the output length is the 4-byte field at offset 12.
            Return CInt(ReadLittleEndianUInt(data, index + 12, 4))
        End Function

        Friend Shared Function ReadWindowSize(ByVal data As Byte(), ByVal index As Integer) As Integer
            If ReadLittleEndianUInt(data, index, 4) <> 961696590UI Then
                Dim width As Integer = If((data(index) And 2) = 2, 4, 1)
                ' The window size is the field directly after the flags byte; in the marker layout
                ' it is the 4-byte field at offset 8.
                Dim value As UInteger = ReadLittleEndianUInt(data, index + 1, width)
                Return CInt(value And (&HFFFFFFFFUI >> ((4 - width) * 8)))
            End If
            Return CInt(ReadLittleEndianUInt(data, index + 8, 4))
        End Function

        Friend Shared Sub DecompressBlock(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal windowSize As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer, ByVal length As Integer)
            Dim src As Integer = sourceIndex
            Dim dst As Integer = destinationIndex
            Dim destinationEnd As Integer = destinationIndex + length
            ' Stopping the main loop three bytes early leaves room for the unconditional 4-byte
            ' literal write; the tail loop finishes the last bytes one at a time.
            Dim safeEnd As Integer = destinationEnd - 3
            ' Starting at 1 forces a control-word read on the first pass; bits are consumed from
            ' the low end, one per item, and a word shifted down to 1 counts as used up.
            Dim controlBits As UInteger = 1UI

            ' A zero window or a zero length returns without writing anything.
            If windowSize = 0 OrElse length = 0 Then
                Return
            End If

            ' Outputs of three bytes or fewer skip the 4-byte control word and are copied through
            ' as literals.
            If dst >= safeEnd Then
                src += 4
                While dst < destinationEnd
                    destination(dst) = source(src)
                    dst += 1
                    src += 1
                End While
                Return
            End If

            Do
                If controlBits = 1UI Then
                    controlBits = ReadLittleEndianUInt(source, src, 4)
                    src += 4
                End If

                ' Four bytes are read whatever the token's real size, and each branch advances src
                ' only by the bytes it used.
                Dim token As UInteger = ReadLittleEndianUInt(source, src, 4)

                ' A set control bit means a match or fill token; a clear bit means literals.
                If (controlBits And 1UI) = 1UI Then
                    controlBits >>= 1
                    Dim offset As UInteger

                    ' Low bits 00 mean a one-byte token with its offset in bits 2 to 7 and a fixed
                    ' 3-byte copy; for example, token 20 gives offset 5 and copies the 3 bytes
                    ' starting 5 back.
                    If (token And 3UI) = 0UI Then
                        offset = (token And 255UI) >> 2
                        CopyBytes(destination, dst - CInt(offset), destination, dst, 3)
                        dst += 3
                        src += 1
                    ElseIf (token And 2UI) = 0UI Then
                        offset = (token And 65535UI) >> 2
                        CopyBytes(destination, dst - CInt(offset), destination, dst, 3)
                        dst += 3
                        src += 2
                    Else
                        Dim count As UInteger

                        ' Low bits 10 mean a two-byte token with the count in bits 2 to 5 plus 3
                        ' (3 to 18) and the offset in bits 6 to 15.
                        If (token And 1UI) = 0UI Then
                            offset = (token And 65535UI) >> 6
                            count = ((token >> 2) And 15UI) + 3UI
                            CopyBytes(destination, dst - CInt(offset), destination, dst, CInt(count))
                            dst += CInt(count)
                            src += 2
                        ElseIf (token And 4UI) = 0UI Then
                            offset = (token And 16777215UI) >> 8
                            count = ((token >> 3) And 31UI) + 3UI
                            CopyBytes(destination, dst - CInt(offset), destination, dst, CInt(count))
                            dst += CInt(count)
                            src += 3
                        ElseIf (token And 8UI) = 0UI Then
                            offset = token >> 15
                            If offset <> 0UI Then
                                count = ((token >> 4) And 2047UI) + 3UI
                                src += 4
                            Else
                                count = ReadLittleEndianUInt(source, src + 4, 4)
                                offset = ReadLittleEndianUInt(source, src + 8, 4)
                                src += 12
                            End If
                            CopyBytes(destination, dst - CInt(offset), destination, dst, CInt(count))
                            dst += CInt(count)
                        Else
                            ' Low bits 1111 mean a run of one byte value taken from bits 16 to 23,
                            ' with its length in bits 4 to 15; a zero length means the real length
                            ' is a 4-byte word after the 3-byte token.
                            Dim fillValue As Byte = CByte((token >> 16) And 255UI)
                            count = (token >> 4) And 4095UI
                            If count <> 0UI Then
                                src += 3
                            Else
                                count = ReadLittleEndianUInt(source, src + 3, 4)
                                src += 7
                            End If
                            For i As Long = 0 To CLng(count) - 1
                                destination(dst) = fillValue
                                dst += 1
                            Next
                        End If
                    End If
                Else
                    ' Writes four literal bytes up front, then keeps only as many as the control
                    ' word marks as literals; later output overwrites the extra bytes.
                    CopyBytes(source, src, destination, dst, 4)
                    ' Counts the trailing zero bits of the low nibble, capped at 4, one literal
                    ' per clear bit; for example, nibble 8 (binary 1000) gives 3, nibble 2 gives
                    ' 1, and nibble 0 gives 4.
                    Dim nibble As Integer = CInt(controlBits And 15UI)
                    Dim literalCount As Integer = 0

                    If nibble Mod 2 = 0 Then
                        nibble \= 2
                        If nibble Mod 2 > 0 Then
                            literalCount = 1
                        Else
                            nibble \= 2
                            literalCount = If(nibble Mod 2 > 0, 2, If(nibble = 0, 4, 3))
                        End If
                    End If

                    dst += literalCount
                    src += literalCount
                    controlBits >>= literalCount

                    ' Only literal steps check the safe end, so the loop always leaves just after
                    ' a literal batch.
                    If dst >= safeEnd Then
                        Exit Do
                    End If
                End If
            Loop

            ' Every remaining byte is a literal; when a control word runs out its 4 bytes are
            ' skipped, and 2147483648 (only the top bit set) lets 31 more bytes through before the
            ' next skip.
            While dst < destinationEnd
                If controlBits = 1UI Then
                    src += 4
                    controlBits = 2147483648UI
                End If

                If 1 > destinationIndex + length - dst Then
                    Return
                End If

                destination(dst) = source(src)
                dst += 1
                src += 1
                controlBits >>= 1
            End While
        End Sub

        Friend Shared Function DecompressInto(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer) As Integer
            Dim windowSize As Integer = ReadWindowSize(source, sourceIndex)
            Dim outputLength As Integer = ReadOutputLength(source, sourceIndex)

            If outputLength = 0 Then
                Return 0
            End If

            ' In the marker layout, a value of 1 in the 4-byte field at offset 16 means compressed
            ' and anything else means stored; the payload always starts at offset 32.
            If ReadLittleEndianUInt(source, sourceIndex, 4) = 961696590UI Then
                If ReadLittleEndianUInt(source, sourceIndex + 16, 4) <> 1UI Then
                    CopyBytes(source, sourceIndex + 32, destination, destinationIndex, outputLength)
                Else
                    DecompressBlock(source, sourceIndex + 32, windowSize, destination, destinationIndex, outputLength)
                End If
                Return outputLength
            End If

            ' The short layout is accepted only when the flags byte uses no bit above bit 1; any
            ' other first byte returns 0 and leaves the destination untouched.
            If (source(sourceIndex) And 252) = 0 Then
                Dim width As Integer = If((source(sourceIndex) And 2) = 2, 4, 1)
                ' The header is the flags byte plus two fields of width bytes each: 3 bytes for
                ' width 1, 9 for width 4.
                Dim headerLength As Integer = 2 * width + 1
                ' Bit 0 of the flags byte chooses a compressed payload over a stored one.
                If (source(sourceIndex) And 1) = 1 Then
                    DecompressBlock(source, sourceIndex + headerLength, windowSize, destination, destinationIndex, outputLength)
                Else
                    CopyBytes(source, sourceIndex + headerLength, destination, destinationIndex, outputLength)
                End If
                Return outputLength
            End If

            Return 0
        End Function

    End Class

End Namespace
