// The first commit holds this table's accessors but neither its byte block nor its decoder (Data, TextEncoding), so the
// file could not compile. Placeholder block, not the product's text and no decoding: each UTF-16 position holds its own
// ideograph, so every (offset, length) slice the accessors read is a distinct token. Remove this file once the real
// block is supplied.
namespace StringResources
{
    sealed partial class StringTable
    {
        private static readonly System.Text.Encoding TextEncoding = System.Text.Encoding.Unicode;
        private static readonly byte[] Data = PlaceholderBlock(74890);

        private static byte[] PlaceholderBlock(int length)
        {
            var block = new byte[length + (length & 1)];
            for (int i = 0; i < block.Length / 2; i++)
            {
                char c = (char)(0x4E00 + (i % 20992));
                block[2 * i] = (byte)(c & 0xFF);
                block[2 * i + 1] = (byte)(c >> 8);
            }
            return block;
        }
    }
}
