' Unpacks byte arrays stored in a compact LZ-style format, either as a whole new array or into a
' caller's buffer. A block starts with either a 32-byte header marked by the value 961696590 or a
' short header whose first byte holds the flags. GetCompressedSize and GetDecompressedSize read
' the two sizes from either header. DecompressTo picks the payload start and either copies stored
' bytes or hands them to DecompressCore. DecompressCore walks 32-bit control words whose bits
' choose between literal bytes and back-references into the output already written.
Namespace Pelvera.Dockit.AllList.UIManagement
    Partial Friend NotInheritable Class EmbeddedResources

        ''' <summary>
        ''' The output array is sized from the header first, because DecompressTo writes into a
        ''' buffer it does not allocate.
        ''' </summary>
        Friend Shared Function Decompress(ByVal source As Byte()) As Byte()
            Dim result As Byte() = New Byte(GetDecompressedSize(source, 0) - 1) {}
            DecompressTo(source, 0, result, 0)
            Return result
        End Function

        ''' <summary>
        ''' Reads count bytes little-endian. For example, bytes 0x34, 0x12 with count 2 give 0x1234,
        ''' which is 4660. Any count other than 1 to 4 returns 0.
        ''' </summary>
        Friend Shared Function ReadUInt(ByVal source As Byte(), ByVal offset As Integer, ByVal count As Integer) As UInteger
            Select Case count
                Case 4
                    Return CUInt(source(offset)) + (CUInt(source(offset + 1)) << 8) + (CUInt(source(offset + 2)) << 16) + (CUInt(source(offset + 3)) << 24)
                Case 3
                    Return CUInt(source(offset)) + (CUInt(source(offset + 1)) << 8) + (CUInt(source(offset + 2)) << 16)
                Case 2
                    Return CUInt(source(offset)) + (CUInt(source(offset + 1)) << 8)
                Case 1
                    Return CUInt(source(offset))
            End Select
            Return 0UI
        End Function

        ''' <summary>
        ''' Copies one byte at a time moving forward, so an overlapping back-reference repeats a
        ''' pattern. With distance 1 and length 5, the last byte is repeated five times.
        ''' </summary>
        Friend Shared Sub CopyBytes(ByVal source As Byte(), ByVal sourceOffset As Integer, ByVal destination As Byte(), ByVal destinationOffset As Integer, ByVal count As Integer)
            For index As Integer = 0 To count - 1
                destination(destinationOffset + index) = source(sourceOffset + index)
            Next
        End Sub

        ''' <summary>
        ''' In the short header, flag bit 2 selects 4-byte size fields instead of 1-byte ones. The
        ''' decompressed size follows the flag byte and the compressed size. The mask keeps only the
        ''' low sizeBytes bytes, for example 255 when sizeBytes is 1.
        ''' </summary>
        Friend Shared Function GetDecompressedSize(ByVal source As Byte(), ByVal offset As Integer) As Integer
            If ReadUInt(source, offset, 4) <> 961696590UI Then
                Dim sizeBytes As Integer = If((source(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadUInt(source, offset + sizeBytes + 1, sizeBytes)
                Return CInt(value And (UInteger.MaxValue >> ((4 - sizeBytes) * 8)))
            End If
            Return CInt(ReadUInt(source, offset + 12, 4))
        End Function

        ''' <summary>
        ''' In the short header the compressed size starts right after the flag byte. In the marked
        ''' header it sits at offset 8.
        ''' </summary>
        Friend Shared Function GetCompressedSize(ByVal source As Byte(), ByVal offset As Integer) As Integer
            If ReadUInt(source, offset, 4) <> 961696590UI Then
                Dim sizeBytes As Integer = If((source(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadUInt(source, offset + 1, sizeBytes)
                Return CInt(value And (UInteger.MaxValue >> ((4 - sizeBytes) * 8)))
            End If
            Return CInt(ReadUInt(source, offset + 8, 4))
        End Function

        ''' <summary>
        ''' The control word carries one flag per token, consumed from bit 0. When only the sentinel
        ''' 1 remains, the next four source bytes are loaded as a new control word.
        ''' </summary>
        Friend Shared Sub DecompressCore(ByVal source As Byte(), ByVal sourceOffset As Integer, ByVal compressedSize As Integer, ByVal destination As Byte(), ByVal destinationOffset As Integer, ByVal size As Integer)
            Dim sourcePosition As Integer = sourceOffset
            Dim destinationPosition As Integer = destinationOffset
            Dim destinationEnd As Integer = destinationOffset + size
            Dim destinationLimit As Integer = destinationEnd - 3
            Dim control As UInteger = 1UI
            If compressedSize = 0 OrElse size = 0 Then
                Return
            End If
            ' Outputs shorter than 4 bytes skip the control word and are copied as plain literals.
            If destinationPosition >= destinationLimit Then
                sourcePosition += 4
                While destinationPosition < destinationEnd
                    destination(destinationPosition) = source(sourcePosition)
                    destinationPosition += 1
                    sourcePosition += 1
                End While
                Return
            End If
            Do
                If control = 1UI Then
                    control = ReadUInt(source, sourcePosition, 4)
                    sourcePosition += 4
                End If
                Dim fetch As UInteger = ReadUInt(source, sourcePosition, 4)
                ' A set flag means a back-reference. Its low tag bits select the token width and
                ' how distance and length are packed.
                If (control And 1UI) = 1UI Then
                    control >>= 1
                    Dim distance As UInteger
                    ' This is a one-byte token: distance is bits 2 to 7 and length is fixed at 3.
                    ' For example, a byte of 20 copies 3 bytes from 5 back.
                    If (fetch And 3UI) = 0UI Then
                        distance = (fetch And 255UI) >> 2
                        CopyBytes(destination, destinationPosition - CInt(distance), destination, destinationPosition, 3)
                        destinationPosition += 3
                        sourcePosition += 1
                    ElseIf (fetch And 2UI) = 0UI Then
                        distance = (fetch And 65535UI) >> 2
                        CopyBytes(destination, destinationPosition - CInt(distance), destination, destinationPosition, 3)
                        destinationPosition += 3
                        sourcePosition += 2
                    Else
                        Dim length As UInteger
                        ' This is a two-byte token: distance is bits 6 to 15 and length is bits 2
                        ' to 5 plus 3, giving 3 to 18.
                        If (fetch And 1UI) = 0UI Then
                            distance = (fetch And 65535UI) >> 6
                            length = ((fetch >> 2) And 15UI) + 3UI
                            CopyBytes(destination, destinationPosition - CInt(distance), destination, destinationPosition, CInt(length))
                            destinationPosition += CInt(length)
                            sourcePosition += 2
                        ElseIf (fetch And 4UI) = 0UI Then
                            distance = (fetch And 16777215UI) >> 8
                            length = ((fetch >> 3) And 31UI) + 3UI
                            CopyBytes(destination, destinationPosition - CInt(distance), destination, destinationPosition, CInt(length))
                            destinationPosition += CInt(length)
                            sourcePosition += 3
                        ElseIf (fetch And 8UI) = 0UI Then
                            distance = fetch >> 15
                            If distance <> 0UI Then
                                length = ((fetch >> 4) And 2047UI) + 3UI
                                sourcePosition += 4
                            Else
                                length = ReadUInt(source, sourcePosition + 4, 4)
                                distance = ReadUInt(source, sourcePosition + 8, 4)
                                sourcePosition += 12
                            End If
                            CopyBytes(destination, destinationPosition - CInt(distance), destination, destinationPosition, CInt(length))
                            destinationPosition += CInt(length)
                        Else
                            Dim fillValue As Byte = CByte((fetch >> 16) And 255UI)
                            length = (fetch >> 4) And 4095UI
                            If length <> 0UI Then
                                sourcePosition += 3
                            Else
                                length = ReadUInt(source, sourcePosition + 3, 4)
                                sourcePosition += 7
                            End If
                            For index As Long = 0 To CLng(length) - 1
                                destination(destinationPosition) = fillValue
                                destinationPosition += 1
                            Next
                        End If
                    End If
                Else
                    ' Four bytes are copied speculatively, then only as many as there are clear
                    ' low flag bits are kept, up to 4. For example, a low nibble of 1000 in binary
                    ' keeps 3. Any extra bytes are overwritten by later writes.
                    CopyBytes(source, sourcePosition, destination, destinationPosition, 4)
                    Dim literalBits As Integer = CInt(control And 15UI)
                    Dim advance As Integer = 0
                    If literalBits Mod 2 = 0 Then
                        literalBits \= 2
                        If literalBits Mod 2 > 0 Then
                            advance = 1
                        Else
                            literalBits \= 2
                            advance = If(literalBits Mod 2 > 0, 2, If(literalBits = 0, 4, 3))
                        End If
                    End If
                    destinationPosition += advance
                    sourcePosition += advance
                    control >>= advance
                    ' The main loop stops 3 bytes before the end so that each speculative 4-byte
                    ' copy stays inside the output.
                    If destinationPosition >= destinationLimit Then
                        Exit Do
                    End If
                End If
            Loop
            ' The remaining tail bytes are all literals. When a control word runs out, its 4 bytes
            ' are skipped and control is set to the single high bit, which yields 31 more literal
            ' steps before the next skip.
            While destinationPosition < destinationEnd
                If control = 1UI Then
                    sourcePosition += 4
                    control = 2147483648UI
                End If
                If 1 > destinationOffset + size - destinationPosition Then
                    Return
                End If
                destination(destinationPosition) = source(sourcePosition)
                destinationPosition += 1
                sourcePosition += 1
                control >>= 1
            End While
        End Sub

        ''' <summary>
        ''' Returns the number of bytes written. It returns 0 when the size is zero or the first
        ''' byte has any of its upper six bits set.
        ''' </summary>
        Friend Shared Function DecompressTo(ByVal source As Byte(), ByVal sourceOffset As Integer, ByVal destination As Byte(), ByVal destinationOffset As Integer) As Integer
            Dim compressedSize As Integer = GetCompressedSize(source, sourceOffset)
            Dim size As Integer = GetDecompressedSize(source, sourceOffset)
            If size = 0 Then
                Return 0
            End If
            If ReadUInt(source, sourceOffset, 4) = 961696590UI Then
                ' A flag at offset 16 of 1 means the 32-byte-header payload is compressed; any
                ' other value means it is stored as is.
                If ReadUInt(source, sourceOffset + 16, 4) <> 1UI Then
                    CopyBytes(source, sourceOffset + 32, destination, destinationOffset, size)
                Else
                    DecompressCore(source, sourceOffset + 32, compressedSize, destination, destinationOffset, size)
                End If
                Return size
            End If
            ' A flag byte of 1 means compressed with a 3-byte header. A flag byte of 3 means
            ' compressed with a 9-byte header, because its size fields are 4 bytes each.
            If (source(sourceOffset) And 252) = 0 Then
                Dim sizeBytes As Integer = If((source(sourceOffset) And 2) = 2, 4, 1)
                Dim headerLength As Integer = 2 * sizeBytes + 1
                If (source(sourceOffset) And 1) = 1 Then
                    DecompressCore(source, sourceOffset + headerLength, compressedSize, destination, destinationOffset, size)
                Else
                    CopyBytes(source, sourceOffset + headerLength, destination, destinationOffset, size)
                End If
                Return size
            End If
            Return 0
        End Function
    End Class
End Namespace
