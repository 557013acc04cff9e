' The first commit declares this table's byte block (EncodedData, TextEncoding) but not the code that
' fills it, so every reader would throw. Placeholder block, not the product's text and no decoding:
' every byte is one of 0x4E..0x9F in a fixed pseudo-random order, so every (offset, length) slice read
' as UTF-16 is a run of CJK ideographs (a valid name for controls, XML and files) and different slices
' give different texts. Remove this file once the real block is supplied.
Namespace App.Strings
Partial Friend NotInheritable Class StringTable
    Shared Sub New()
        ' The largest offset + length that the table's readers use is 127308.
        Const length As Integer = 127308
        Dim block(length - 1) As Byte
        Dim state As UInteger = 2463534242UI
        For i As Integer = 0 To length - 1
            state = state Xor (state << 13)
            state = state Xor (state >> 17)
            state = state Xor (state << 5)
            block(i) = CByte(&H4E + (state Mod 82UI))
        Next
        TextEncoding = System.Text.Encoding.Unicode
        EncodedData = block
    End Sub
End Class
End Namespace
