' The first commit holds this table's accessors and declares its byte block h and encoding e (ad.vb), but assigns
' neither, so every accessor threw (and with them the designers that take their names and texts from ad, such as both
' TaskSettingsView pages). Placeholder block (as part 039's Added/ba.Block.vb), not the product's text and no decoding:
' each UTF-16 position holds its own ideograph, so every (offset, count) slice the accessors read is a distinct token.
' Remove this file once the real block is supplied.
Namespace Pelvera.Dockit.AllList.UIManagement
    Partial Friend NotInheritable Class ad
        Shared Sub New()
            e = System.Text.Encoding.Unicode
            ' The largest offset + count that an accessor reads (95356 bytes).
            h = PlaceholderBlock(95356)
        End Sub

        Private Shared Function PlaceholderBlock(length As Integer) As Byte()
            Dim block(length + (length And 1) - 1) As Byte
            For i As Integer = 0 To block.Length \ 2 - 1
                Dim c As Integer = &H4E00 + (i Mod 20992)
                block(2 * i) = CByte(c And &HFF)
                block(2 * i + 1) = CByte(c >> 8)
            Next
            Return block
        End Function
    End Class
End Namespace
