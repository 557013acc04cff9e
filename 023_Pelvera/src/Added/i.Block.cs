// The first commit holds this string table's accessors (ListManagement/i.cs, i.AccessorsKuToAbg.cs, i.AccessorsAbhToAem.cs) and declares its byte block h
// and encoding e, but assigns neither, so every accessor threw (among them the update items file's columns, which a
// quick update task's Save reads). Placeholder block (as 010's Added/ar.Block.cs, 022's Added/ad.Block.vb), not the
// product's text and no decoding: each UTF-16 position holds its own ideograph, so every (offset, count) slice the
// accessors read is a distinct token. Remove this file once the real block is supplied.
namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    internal sealed partial class i
    {
        static i()
        {
            e = System.Text.Encoding.Unicode;
            // The largest offset + count that an accessor reads (42932 bytes).
            h = PlaceholderBlock(42932);
        }

        private static byte[] PlaceholderBlock(int length)
        {
            var block = new byte[length + (length & 1)];
            for (int n = 0; n < block.Length / 2; n++)
            {
                char c = (char)(0x4E00 + n); // up to U+A1D9: no surrogate, no repeat
                block[2 * n] = (byte)(c & 0xFF);
                block[2 * n + 1] = (byte)(c >> 8);
            }
            return block;
        }
    }
}
