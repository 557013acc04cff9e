// The first commit declares this table's byte block (Bytes, TextEncoding) but not the code that fills it, so
// every reader would throw. Placeholder block, not the product's text and no decoding: each UTF-16 position
// holds its own ideograph, so every (offset, length) slice is a distinct token, slices that share a start
// share a prefix as in the original layout, and every text read from the table is a valid name for XML,
// columns and files. Remove this file once the real block is supplied.
namespace ListExport
{
    internal sealed partial class StringTable
    {
        static StringTable()
        {
            const int length = 47200;
            var block = new byte[length];
            for (int i = 0; i < length / 2; i++)
            {
                char c = (char)(0x4E00 + (i % 20992));
                block[2 * i] = (byte)(c & 0xFF);
                block[2 * i + 1] = (byte)(c >> 8);
            }
            TextEncoding = System.Text.Encoding.Unicode;
            Bytes = block;
        }
    }
}
