// The first commit holds this table's accessors but neither its byte block nor its decoder (h, e), so the file could not
// compile. Placeholder block, not the product's text and no decoding: each UTF-16 position holds its own ideograph, so
// every (offset, length) slice the accessors read is a distinct token. Remove this file once the real block is supplied.
namespace a
{
    internal sealed partial class ar
    {
        private static readonly System.Text.Encoding e = System.Text.Encoding.Unicode;
        private static readonly byte[] h = PlaceholderBlock(74618);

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
