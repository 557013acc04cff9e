' Holds a block of UTF-16 text packed into a compressed byte array and returns fixed slices of it
' as strings. The shared constructor runs once, before any LoadTextAt function reads, and expands
' the array through Decompress into _blob. Decompress sizes the output from the block header and
' passes it to DecompressBlock. DecompressBlock either copies stored bytes or calls DecodeLzRuns
' for compressed ones. Each LoadTextAt function decodes a fixed byte range of _blob, so its offset
' and count are valid only for this exact expanded text.
Imports System.Text

Namespace App.SiteActivity
Friend NotInheritable Class ResourceTable
    ''' <summary>
    ''' Offset 814 and count 36 are byte positions in the expanded _blob, not character positions;
    ''' with the two-byte encoding this gives an 18-character string.
    ''' </summary>
    Friend Shared Function LoadTextAt814() As String
        Return _textEncoding.GetString(_blob, 814, 36)
    End Function

    Friend Shared Function LoadTextAt1274() As String
        Return _textEncoding.GetString(_blob, 1274, 6)
    End Function

    Friend Shared Function LoadTextAt958() As String
        Return _textEncoding.GetString(_blob, 958, 28)
    End Function

    Friend Shared Function LoadTextAt1076() As String
        Return _textEncoding.GetString(_blob, 1076, 10)
    End Function

    Friend Shared Function LoadTextAt410() As String
        Return _textEncoding.GetString(_blob, 410, 78)
    End Function

    Friend Shared Function LoadTextAt734() As String
        Return _textEncoding.GetString(_blob, 734, 28)
    End Function

    Friend Shared Function LoadTextAt1206() As String
        Return _textEncoding.GetString(_blob, 1206, 24)
    End Function

    Friend Shared Function LoadTextAt512() As String
        Return _textEncoding.GetString(_blob, 512, 182)
    End Function

    Friend Shared Function LoadTextAt342() As String
        Return _textEncoding.GetString(_blob, 342, 18)
    End Function

    ''' <summary>
    ''' Ends at byte 1306 (1280 + 26), the furthest end of any range here, so the expanded text must
    ''' be at least that long.
    ''' </summary>
    Friend Shared Function LoadTextAt1280() As String
        Return _textEncoding.GetString(_blob, 1280, 26)
    End Function

    Friend Shared Function LoadTextAt1044() As String
        Return _textEncoding.GetString(_blob, 1044, 32)
    End Function

    Friend Shared Function LoadTextAt1108() As String
        Return _textEncoding.GetString(_blob, 1108, 46)
    End Function

    Friend Shared Function LoadTextAt312() As String
        Return _textEncoding.GetString(_blob, 312, 30)
    End Function

    Friend Shared Function LoadTextAt926() As String
        Return _textEncoding.GetString(_blob, 926, 32)
    End Function

    Friend Shared Function LoadTextAt488() As String
        Return _textEncoding.GetString(_blob, 488, 24)
    End Function

    ''' <summary>
    ''' Covers bytes 0 to 13; LoadTextAt4 reads bytes 4 to 13, so its result is the last five
    ''' characters of this one.
    ''' </summary>
    Friend Shared Function LoadTextAt0() As String
        Return _textEncoding.GetString(_blob, 0, 14)
    End Function

    Friend Shared Function LoadTextAt4() As String
        Return _textEncoding.GetString(_blob, 4, 10)
    End Function

    Friend Shared Function LoadTextAt250() As String
        Return _textEncoding.GetString(_blob, 250, 16)
    End Function

    Friend Shared Function LoadTextAt1230() As String
        Return _textEncoding.GetString(_blob, 1230, 44)
    End Function

    Friend Shared Function LoadTextAt986() As String
        Return _textEncoding.GetString(_blob, 986, 22)
    End Function

    Friend Shared Function LoadTextAt266() As String
        Return _textEncoding.GetString(_blob, 266, 46)
    End Function

    Friend Shared Function LoadTextAt1086() As String
        Return _textEncoding.GetString(_blob, 1086, 22)
    End Function

    Friend Shared Function LoadTextAt850() As String
        Return _textEncoding.GetString(_blob, 850, 20)
    End Function

    Friend Shared Function LoadTextAt394() As String
        Return _textEncoding.GetString(_blob, 394, 16)
    End Function

    Friend Shared Function LoadTextAt104() As String
        Return _textEncoding.GetString(_blob, 104, 76)
    End Function

    Friend Shared Function LoadTextAt14() As String
        Return _textEncoding.GetString(_blob, 14, 56)
    End Function

    Friend Shared Function LoadTextAt762() As String
        Return _textEncoding.GetString(_blob, 762, 52)
    End Function

    Friend Shared Function LoadTextAt180() As String
        Return _textEncoding.GetString(_blob, 180, 70)
    End Function

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so every LoadTextAt call sees _blob
    ''' already expanded.
    ''' </summary>
    Shared Sub New()
        _blob = Decompress(New Byte() {3, 36, 3, 0, 0, 26, 5, 0, 0, 0, 128, 0, 162, 73, 0, 115, 0, 65, 0, 108, 0, 105, 0, 118, 0, 101, 0, 87, 32, 110, 0, 70, 0, 111, 0, 114, 0, 109, 104, 95, 0, 82, 88, 99,
            116, 65, 80, 209, 0, 117, 64, 115, 112, 6, 9, 150, 7, 67, 80, 101, 0, 97, 0, 116, 136, 65, 0, 112, 0, 112, 138, 17, 99, 138, 4, 105, 9,
            1, 110, 0, 69, 10, 21, 110, 136, 160, 128, 40, 168, 115, 0, 88, 0, 80, 26, 8, 32, 161, 1, 101, 0, 98, 0, 32, 0, 83, 81, 1, 110, 0, 103,
            104, 101, 146, 3, 103, 0, 110, 0, 45, 138, 15, 32, 97, 2, 115, 53, 168, 90, 169, 17, 2, 105, 16, 116, 89, 1, 6, 18, 46, 0, 46, 0, 46,
            41, 1, 114, 136, 112, 225, 1, 114, 113, 1, 121, 232, 134, 29, 110, 32, 111, 248, 108, 0, 134, 4, 98, 120, 32, 85, 177, 85, 181, 232, 101, 136, 32, 16,
            111, 120, 78, 216, 116, 0, 104, 18, 29, 142, 62, 99, 112, 14, 63, 86, 224, 97, 25, 3, 105, 17, 1, 46, 42, 44, 46, 138, 65, 115,
            248, 6, 66, 99, 209, 85, 162, 162, 105, 1, 115, 0, 71, 24, 116, 10, 48, 14, 64, 22, 18, 105, 65, 1, 121, 105, 4, 111, 10, 80,
            101, 0, 14, 79, 101, 0, 79, 89, 1, 84, 241, 1, 114, 224, 97, 0, 100, 113, 4, 120, 181, 171, 1, 173, 112, 101, 193, 1, 116, 65,
            2, 6, 46, 77, 145, 3, 6, 31, 22, 88, 110, 168, 116, 185, 3, 112, 128, 6, 59, 58, 0, 47, 0, 47, 0, 119, 88, 98, 97,
            3, 134, 35, 46, 129, 5, 121, 171, 96, 93, 213, 216, 134, 8, 110, 168, 99, 137, 2, 109, 144, 123, 0, 48, 0, 125, 32, 38, 93, 67,
            112, 110, 17, 2, 134, 36, 134, 28, 118, 89, 1, 116, 201, 3, 99, 80, 61, 10, 56, 109, 136, 139, 88, 81, 245, 134, 6, 6, 100, 44,
            113, 2, 110, 0, 61, 217, 2, 98, 0, 106, 201, 1, 134, 55, 77, 128, 100, 48, 108, 0, 44, 40, 117, 120, 82, 128, 77, 56, 79, 48,
            166, 79, 6, 118, 232, 174, 90, 181, 111, 0, 102, 41, 4, 119, 121, 2, 134, 60, 134, 4, 121, 217, 2, 6, 75, 6, 150, 44, 137, 4,
            116, 216, 82, 49, 7, 67, 9, 1, 6, 114, 61, 57, 5, 79, 209, 7, 80, 10, 4, 112, 120, 134, 68, 110, 173, 85, 171, 170, 9, 1,
            103, 217, 1, 6, 162, 113, 33, 10, 101, 138, 17, 134, 83, 85, 233, 2, 104, 120, 110, 57, 5, 108, 136, 139, 84, 1, 87, 96, 98, 97, 1,
            115, 201, 2, 86, 48, 114, 217, 3, 102, 16, 101, 139, 173, 214, 170, 1, 2, 62, 187, 83, 136, 101, 0, 73, 97, 1, 6, 95, 114, 131, 164,
            1, 203, 80, 0, 72, 145, 1, 115, 209, 3, 36, 16, 6, 153, 115, 73, 6, 73, 33, 5, 6, 119, 83, 80, 97, 209, 1, 116, 9,
            3, 112, 187, 168, 130, 170, 42, 151, 166, 20, 65, 113, 3, 134, 217, 134, 17, 97, 25, 2, 116, 0, 72, 73, 2, 108, 121, 12, 111, 81,
            4, 32, 42, 14, 33, 0, 33, 0, 33, 128, 111, 208, 116, 113, 11, 105, 32, 32, 85, 136, 109, 131, 185, 1, 108, 138, 33, 101, 81, 4,
            84, 113, 4, 115, 0, 107, 0, 166, 81, 114, 0, 92, 201, 5, 134, 207, 120, 241, 7, 6, 60, 116, 105, 2, 134, 157, 103, 1, 1, 134,
            189, 77, 0, 76, 0, 50, 1, 68, 69, 221, 105, 1, 64, 0, 51, 0, 94, 0, 35, 0, 36, 96, 64, 0, 37, 48, 38, 73, 11, 42, 81,
            1, 98, 0, 67, 138, 36, 115, 113, 2, 65, 201, 1, 6, 141, 150, 147, 66, 128, 184, 246, 86, 213, 114, 0, 68, 104, 134, 100, 134, 123, 65,
            176, 108, 9, 6, 6, 198, 101, 121, 7, 134, 146, 6, 220, 6, 4, 105, 160, 107, 26, 4, 80, 153, 4, 111, 249, 2, 117, 138, 22, 32, 57,
            2, 111, 129, 16, 32, 193, 13, 106, 85, 175, 198, 97, 169, 2, 101, 1, 12, 97, 233, 2, 22, 91, 32, 49, 7, 115, 249, 3, 111, 33,
            13, 101, 201, 4, 83, 64, 11, 66, 4, 6, 64, 6, 7, 110, 112, 115, 209, 5, 99, 57, 1, 134, 142, 115, 0, 102, 56, 213, 5, 0,
            128, 134, 84, 121, 209, 11, 117, 200, 109, 201, 2, 22, 153, 134, 170, 113, 128, 101, 0, 115, 0, 116, 0})
        ' UTF-16 little-endian, two bytes per character, which is why every offset and count in
        ' the LoadTextAt functions is even.
        _textEncoding = Encoding.Unicode
    End Sub

    ''' <summary>
    ''' The array is sized from the header alone and DecompressBlock's return value is ignored, so a
    ''' header it rejects leaves the new array all zeros.
    ''' </summary>
    Friend Shared Function Decompress(ByVal data() As Byte) As Byte()
        Dim output(ReadOutputSize(data, 0) - 1) As Byte
        DecompressBlock(data, 0, output, 0)
        Return output
    End Function

    ''' <summary>
    ''' Assembles count bytes, least significant first; bytes 0x34, 0x12 with count 2 give 0x1234 =
    ''' 4660. Counts outside 1 to 4 return 0, and offset + count must stay within data.
    ''' </summary>
    Friend Shared Function ReadLittleEndianUInt(ByVal data() As Byte, ByVal offset As Integer, ByVal count As Integer) As UInt32
        Select Case count
            Case 4
                Return data(offset) + (CType(data(offset + 1), UInt32) << 8) + (CType(data(offset + 2), UInt32) << 16) + (CType(data(offset + 3), UInt32) << 24)
            Case 3
                Return data(offset) + (CType(data(offset + 1), UInt32) << 8) + (CType(data(offset + 2), UInt32) << 16)
            Case 2
                Return data(offset) + (CType(data(offset + 1), UInt32) << 8)
            Case 1
                Return data(offset)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Copies forward one byte at a time, so when both arrays are the same and the ranges overlap,
    ''' bytes written earlier in the loop are read again. DecodeLzRuns relies on this: distance 1
    ''' with length 5 repeats the previous byte five times.
    ''' </summary>
    Friend Shared Sub CopyBytes(ByVal source() As Byte, ByVal sourceOffset As Integer, ByVal target() As Byte, ByVal targetOffset As Integer, ByVal count As Integer)
        For index As Integer = 0 To count - 1
            target(targetOffset + index) = source(sourceOffset + index)
        Next
    End Sub

    ''' <summary>
    ''' There are two header layouts. If the first four bytes read as 961696590, the header is 32
    ''' bytes with the output size at byte 12. Otherwise a flag byte is followed by the input size
    ''' and then the output size. Flag bit 1 selects four-byte sizes; with flag 1 the output size is
    ''' the single byte at offset 2.
    ''' </summary>
    Friend Shared Function ReadOutputSize(ByVal data() As Byte, ByVal offset As Integer) As Integer
        If ReadLittleEndianUInt(data, offset, 4) <> 961696590UI Then
            Dim sizeLength As Integer = If((data(offset) And 2) = 2, 4, 1)
            Dim size As UInt32 = ReadLittleEndianUInt(data, offset + sizeLength + 1, sizeLength)
            ' The mask keeps sizeLength bytes: 255 for one byte, all 32 bits for four. CInt throws
            ' OverflowException above Integer.MaxValue.
            Return CInt(size And (UInt32.MaxValue >> ((4 - sizeLength) * 8)))
        End If
        Return CInt(ReadLittleEndianUInt(data, offset + 12, 4))
    End Function

    ''' <summary>
    ''' Reads the compressed length, which sits directly after the flag byte or at byte 8 of the
    ''' 32-byte header; flag 2 followed by 0x10, 0x01, 0, 0 gives 272.
    ''' </summary>
    Friend Shared Function ReadInputSize(ByVal data() As Byte, ByVal offset As Integer) As Integer
        If ReadLittleEndianUInt(data, offset, 4) <> 961696590UI Then
            Dim sizeLength As Integer = If((data(offset) And 2) = 2, 4, 1)
            Dim size As UInt32 = ReadLittleEndianUInt(data, offset + 1, sizeLength)
            Return CInt(size And (UInt32.MaxValue >> ((4 - sizeLength) * 8)))
        End If
        Return CInt(ReadLittleEndianUInt(data, offset + 8, 4))
    End Function

    ''' <summary>
    ''' Each 32-bit control word is consumed one bit per item from the low end: 1 means a token and
    ''' 0 means a literal. When the word equals 1, its flags are used up, so the top stored bit only
    ''' marks the end and the next four source bytes are loaded. The initial value 1 forces the
    ''' first load. inputSize is only tested for zero.
    ''' </summary>
    Friend Shared Sub DecodeLzRuns(ByVal source() As Byte, ByVal sourceOffset As Integer, ByVal inputSize As Integer, ByVal target() As Byte, ByVal targetOffset As Integer, ByVal outputSize As Integer)
        Dim sourcePos As Integer = sourceOffset
        Dim targetPos As Integer = targetOffset
        Dim targetEnd As Integer = targetOffset + outputSize
        ' Literal steps write four bytes at once, so the main loop stops when three or fewer bytes
        ' of room remain, and the tail loop finishes byte by byte.
        Dim literalLimit As Integer = targetEnd - 3
        Dim controlWord As UInt32 = 1UI
        If inputSize = 0 OrElse outputSize = 0 Then
            Return
        End If
        ' Outputs of three bytes or fewer skip the control word and take every byte as a literal.
        If targetPos >= literalLimit Then
            sourcePos += 4
            Do While targetPos < targetEnd
                target(targetPos) = source(sourcePos)
                sourcePos += 1
                targetPos += 1
            Loop
            Return
        End If

        Do
            If controlWord = 1UI Then
                controlWord = ReadLittleEndianUInt(source, sourcePos, 4)
                sourcePos += 4
            End If
            ' Always reads four bytes; the low bits choose the token's real size, and sourcePos
            ' advances only past the bytes used.
            Dim token As UInt32 = ReadLittleEndianUInt(source, sourcePos, 4)
            If (controlWord And 1UI) = 1UI Then
                controlWord >>= 1
                Dim distance As UInt32
                ' Low bits 00 make a one-byte token: the distance is the top six bits and the
                ' length is 3, so byte 0x14 gives distance 5.
                If (token And 3UI) = 0UI Then
                    distance = (token And &HFFUI) >> 2
                    CopyBytes(target, targetPos - CInt(distance), target, targetPos, 3)
                    targetPos += 3
                    sourcePos += 1

                ElseIf (token And 2UI) = 0UI Then
                    distance = (token And &HFFFFUI) >> 2
                    CopyBytes(target, targetPos - CInt(distance), target, targetPos, 3)
                    targetPos += 3
                    sourcePos += 2

                Else
                    Dim length As UInt32
                    ' Low bits 10 make a two-byte token with length in bits 2 to 5 (plus 3) and
                    ' distance in bits 6 to 15; 0x0146 gives length 4 and distance 5.
                    If (token And 1UI) = 0UI Then
                        distance = (token And &HFFFFUI) >> 6
                        length = ((token >> 2) And 15UI) + 3UI
                        CopyBytes(target, targetPos - CInt(distance), target, targetPos, CInt(length))
                        targetPos += CInt(length)
                        sourcePos += 2

                    ElseIf (token And 4UI) = 0UI Then
                        distance = (token And &HFFFFFFUI) >> 8
                        length = ((token >> 3) And 31UI) + 3UI
                        CopyBytes(target, targetPos - CInt(distance), target, targetPos, CInt(length))
                        targetPos += CInt(length)
                        sourcePos += 3

                    ElseIf (token And 8UI) = 0UI Then
                        distance = token >> 15
                        If distance <> 0UI Then
                            length = ((token >> 4) And 2047UI) + 3UI
                            sourcePos += 4

                        Else
                            length = ReadLittleEndianUInt(source, sourcePos + 4, 4)
                            distance = ReadLittleEndianUInt(source, sourcePos + 8, 4)
                            sourcePos += 12
                        End If
                        CopyBytes(target, targetPos - CInt(distance), target, targetPos, CInt(length))
                        targetPos += CInt(length)

                    Else
                        Dim fillByte As Byte = CByte((token >> 16) And &HFFUI)
                        length = (token >> 4) And 4095UI
                        If length <> 0UI Then
                            sourcePos += 3

                        Else
                            length = ReadLittleEndianUInt(source, sourcePos + 3, 4)
                            sourcePos += 7
                        End If
                        For index As Integer = 0 To CInt(length) - 1
                            target(targetPos) = fillByte
                            targetPos += 1
                        Next
                    End If
                End If

            Else
                ' Copies four bytes but advances only by literalCount; the surplus is overwritten
                ' by the next item.
                CopyBytes(source, sourcePos, target, targetPos, 4)
                ' literalCount is the number of zero flags at the bottom of the low nibble, at
                ' most 4. Bit 0 is always 0 here, so a nibble ending in 10 gives 1, in 100 gives
                ' 2, 1000 gives 3 and 0000 gives 4.
                Dim literalBits As Integer = CInt(controlWord And 15UI)
                Dim literalCount As Integer = 0
                If (literalBits Mod 2) = 0 Then
                    literalBits \= 2
                    If (literalBits Mod 2) > 0 Then
                        literalCount = 1

                    Else
                        literalBits \= 2
                        literalCount = If((literalBits Mod 2) > 0, 2, If(literalBits = 0, 4, 3))
                    End If
                End If
                targetPos += literalCount
                sourcePos += literalCount
                controlWord >>= literalCount
                If targetPos >= literalLimit Then
                    Exit Do
                End If
            End If
        Loop

        ' In the tail, each remaining byte is a literal that still consumes one flag. When a word
        ' runs out, its four bytes are skipped and 0x80000000 reaches 1 again after 31 shifts.
        Do While targetPos < targetEnd
            If controlWord = 1UI Then
                sourcePos += 4
                controlWord = &H80000000UI
            End If
            If 1 > targetOffset + outputSize - targetPos Then
                Exit Sub
            End If
            target(targetPos) = source(sourcePos)
            sourcePos += 1
            targetPos += 1
            controlWord >>= 1
        Loop
    End Sub

    ''' <summary>
    ''' Returns the bytes written, or 0 for a zero size or a flag byte with bits above bit 1. In the
    ''' 32-byte header, the value 1 at byte 16 means compressed and anything else means stored.
    ''' </summary>
    Friend Shared Function DecompressBlock(ByVal source() As Byte, ByVal offset As Integer, ByVal target() As Byte, ByVal targetOffset As Integer) As Integer
        Dim inputSize As Integer = ReadInputSize(source, offset)
        Dim outputSize As Integer = ReadOutputSize(source, offset)
        If outputSize = 0 Then
            Return 0
        End If
        If ReadLittleEndianUInt(source, offset, 4) = 961696590UI Then
            If ReadLittleEndianUInt(source, offset + 16, 4) <> 1UI Then
                CopyBytes(source, offset + 32, target, targetOffset, outputSize)

            Else
                DecodeLzRuns(source, offset + 32, inputSize, target, targetOffset, outputSize)
            End If
            Return outputSize
        End If
        If (source(offset) And &HFC) = 0 Then
            Dim sizeLength As Integer = If((source(offset) And 2) = 2, 4, 1)
            ' The header is the flag byte plus two sizes: 3 bytes with one-byte sizes, 9 with
            ' four-byte sizes.
            Dim headerLength As Integer = 2 * sizeLength + 1
            If (source(offset) And 1) = 1 Then
                DecodeLzRuns(source, offset + headerLength, inputSize, target, targetOffset, outputSize)

            Else
                CopyBytes(source, offset + headerLength, target, targetOffset, outputSize)
            End If
            Return outputSize
        End If
        Return 0
    End Function

    Friend Shared ReadOnly _blob() As Byte
    ''' <summary>
    ''' Set after _blob in the shared constructor; every slice is decoded with it.
    ''' </summary>
    Friend Shared ReadOnly _textEncoding As Encoding
End Class
End Namespace
