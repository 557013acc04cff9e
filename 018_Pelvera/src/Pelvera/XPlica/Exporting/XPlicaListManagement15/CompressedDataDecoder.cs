/*
 * Decompresses a byte block whose header gives both its stored and its decompressed size.
 * Decompress sizes an array from the header and passes it to DecompressInto. DecompressInto
 * accepts two header forms: a 32-byte one that starts with a fixed four-byte signature, or a short
 * one whose flag byte sets the width of two size fields. Stored blocks are copied as they are;
 * compressed ones go to DecompressCore, which decodes control words, literals, back-references and
 * byte runs. Multi-byte values are read little-endian throughout.
 */
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    internal sealed class CompressedDataDecoder
    {
        /// <summary>
        /// The array is sized before decoding, so if DecompressInto rejects the header it comes
        /// back all zeros.
        /// </summary>
        internal static byte[] Decompress(byte[] source)
        {
            byte[] buffer = new byte[GetDecompressedSize(source, 0)];
            DecompressInto(source, 0, buffer, 0);
            return buffer;
        }

        /// <summary>
        /// Little-endian read of 1 to 4 bytes: 0x34 0x12 with count 2 gives 0x1234; any other count
        /// gives 0.
        /// </summary>
        internal static uint ReadUInt(byte[] source, int offset, int byteCount)
        {
            switch (byteCount)
            {
                case 1:
                    return source[offset];

                case 2:
                    return (source[offset] | ((uint) source[offset + 1] << 8));

                case 3:
                    return ((source[offset] | ((uint) source[offset + 1] << 8)) | ((uint) source[offset + 2] << 0x10));

                case 4:
                    return ((((source[offset] | ((uint) source[offset + 1] << 8)) | ((uint) source[offset + 2] << 0x10)) | ((uint) source[offset + 3] << 0x18)));
            }
            return 0;
        }

        /// <summary>
        /// Copies forward one byte at a time, so an overlapping back-reference rereads bytes it has
        /// just written: offset 1 with count 5 repeats the previous byte five times.
        /// </summary>
        internal static void CopyBytes(byte[] source, int sourceOffset, byte[] destination, int destinationOffset, int count)
        {
            for (int i = 0; i < count; i++)
            {
                destination[destinationOffset + i] = source[sourceOffset + i];
            }
        }

        /// <summary>
        /// With the signature header, the size is the 32-bit field at byte 12. With the short
        /// header, bit 1 of the flag byte picks 4-byte or 1-byte fields, and this field follows the
        /// flag byte and the compressed size.
        /// </summary>
        internal static int GetDecompressedSize(byte[] source, int offset)
        {
            int width;
            if (ReadUInt(source, offset, 4) == 0x3952534E)
            {
                return (int) ReadUInt(source, offset + 12, 4);
            }
            if ((source[offset] & 2) == 2)
            {
                width = 4;
            }
            else
            {
                width = 1;
            }
            // For example, header bytes 01 0A 14 give width 1, compressed size 10 and decompressed
            // size 20.
            return (int) (ReadUInt(source, offset + width + 1, width) & (uint.MaxValue >> ((4 - width) * 8)));
        }

        /// <summary>
        /// Uses the same header rules, but here the field sits right after the flag byte, or at
        /// byte 8 of the signature header.
        /// </summary>
        internal static int GetCompressedSize(byte[] source, int offset)
        {
            int width;
            if (ReadUInt(source, offset, 4) == 0x3952534E)
            {
                return (int) ReadUInt(source, offset + 8, 4);
            }
            if ((source[offset] & 2) == 2)
            {
                width = 4;
            }
            else
            {
                width = 1;
            }
            return (int) (ReadUInt(source, offset + 1, width) & (uint.MaxValue >> ((4 - width) * 8)));
        }

        /// <summary>
        /// Writes exactly length bytes from destinationOffset while reading tokens from
        /// sourceOffset; destination must already have room for them.
        /// </summary>
        internal static void DecompressCore(byte[] source, int sourceOffset, int compressedSize, byte[] destination, int destinationOffset, int length)
        {
            int index = sourceOffset;
            int num = destinationOffset;
            int end = destinationOffset + length;
            // The main loop stops once three or fewer output bytes remain, and the tail loop
            // writes those as single literals.
            int lastMatchLimit = end - 3;
            // Holds the flag bits of the current control word, lowest first; the value 1 means the
            // word is used up and the next four input bytes are a new one.
            uint control = 1;
            if ((compressedSize == 0) || (length == 0))
            {
                return;
            }
            if (num >= lastMatchLimit)
            {
                // For an output of three bytes or fewer, skip the control word and copy the bytes
                // as literals.
                index += 4;
                while (num < end)
                {
                    destination[num++] = source[index++];
                }
                return;
            }
            while (true)
            {
                if (control == 1)
                {
                    control = ReadUInt(source, index, 4);
                    index += 4;
                }
                uint fetch = ReadUInt(source, index, 4);
                // A set flag bit means a back-reference or run; a clear one means literals.
                if ((control & 1) == 1)
                {
                    control >>= 1;
                    uint matchOffset;
                    // Low bits 00: a one-byte token with offset byte >> 2 and length 3; for
                    // example, 0x14 copies 3 bytes from 5 back.
                    if ((fetch & 3) == 0)
                    {
                        matchOffset = (fetch & 0xff) >> 2;
                        CopyBytes(destination, num - (int) matchOffset, destination, num, 3);
                        num += 3;
                        index++;
                    }
                    else if ((fetch & 2) == 0)
                    {
                        // Low bits 01: a two-byte token with a 14-bit offset and length 3.
                        matchOffset = (fetch & 0xffff) >> 2;
                        CopyBytes(destination, num - (int) matchOffset, destination, num, 3);
                        num += 3;
                        index += 2;
                    }
                    else
                    {
                        uint matchLength;
                        if ((fetch & 1) == 0)
                        {
                            // Low bits 10: a two-byte token with length 3 to 18 from bits 2 to 5
                            // and a 10-bit offset from bits 6 to 15.
                            matchOffset = (fetch & 0xffff) >> 6;
                            matchLength = ((fetch >> 2) & 15) + 3;
                            CopyBytes(destination, num - (int) matchOffset, destination, num, (int) matchLength);
                            num += (int) matchLength;
                            index += 2;
                        }
                        else if ((fetch & 4) == 0)
                        {
                            // Low bits 011: a three-byte token with length 3 to 34 from bits 3 to
                            // 7 and a 16-bit offset from bits 8 to 23.
                            matchOffset = (fetch & 0xffffff) >> 8;
                            matchLength = ((fetch >> 3) & 0x1f) + 3;
                            CopyBytes(destination, num - (int) matchOffset, destination, num, (int) matchLength);
                            num += (int) matchLength;
                            index += 3;
                        }
                        else if ((fetch & 8) == 0)
                        {
                            // Low bits 0111: a four-byte token with an 11-bit length from bits 4
                            // to 14 and the offset from bit 15 up. An offset of 0 marks a 12-byte
                            // long form, where a 32-bit length and a 32-bit offset follow.
                            matchOffset = fetch >> 15;
                            if (matchOffset != 0)
                            {
                                matchLength = ((fetch >> 4) & 0x7ff) + 3;
                                index += 4;
                            }
                            else
                            {
                                matchLength = ReadUInt(source, index + 4, 4);
                                matchOffset = ReadUInt(source, index + 8, 4);
                                index += 12;
                            }
                            CopyBytes(destination, num - (int) matchOffset, destination, num, (int) matchLength);
                            num += (int) matchLength;
                        }
                        else
                        {
                            // Low bits 1111: a run of the byte in bits 16 to 23, with its count
                            // from bits 4 to 15 and no 3 added. A count of 0 means a 32-bit count
                            // follows, which makes the token 7 bytes long.
                            byte runValue = (byte) (fetch >> 16);
                            matchLength = (fetch >> 4) & 0xfff;
                            if (matchLength != 0)
                            {
                                index += 3;
                            }
                            else
                            {
                                matchLength = ReadUInt(source, index + 3, 4);
                                index += 7;
                            }
                            for (int i = 0; i < matchLength; i++)
                            {
                                destination[num++] = runValue;
                            }
                        }
                    }
                }
                else
                {
                    // Copies four bytes at once but advances only by the literal count; the extra
                    // bytes are overwritten by later output.
                    CopyBytes(source, index, destination, num, 4);
                    // Counts the clear flag bits at the bottom of control, up to four: a low
                    // nibble of 1000 gives 3 literals, 0100 gives 2 and 0000 gives 4.
                    int bits = ((int) control) & 15;
                    int literalCount = 0;
                    if ((bits % 2) == 0)
                    {
                        bits /= 2;
                        if ((bits % 2) > 0)
                        {
                            literalCount = 1;
                        }
                        else
                        {
                            bits /= 2;
                            if ((bits % 2) > 0)
                            {
                                literalCount = 2;
                            }
                            else if (bits == 0)
                            {
                                literalCount = 4;
                            }
                            else
                            {
                                literalCount = 3;
                            }
                        }
                    }
                    num += literalCount;
                    index += literalCount;
                    control >>= literalCount;
                    // The main loop leaves only here.
                    if (num >= lastMatchLimit)
                    {
                        break;
                    }
                }
            }
            // Each remaining byte is a literal. A used-up control word is skipped, and 0x80000000
            // lasts 31 shifts before control reads 1 again.
            while (num < end)
            {
                if (control == 1)
                {
                    index += 4;
                    control = 0x80000000;
                }
                if (1 > ((destinationOffset + length) - num))
                {
                    return;
                }
                destination[num++] = source[index++];
                control >>= 1;
            }
        }

        /// <summary>
        /// Returns the number of bytes written, or 0 for a zero decompressed size or an
        /// unrecognised flag byte; destination must already hold the decompressed size.
        /// </summary>
        internal static int DecompressInto(byte[] source, int sourceOffset, byte[] destination, int destinationOffset)
        {
            int compressedSize = GetCompressedSize(source, sourceOffset);
            int decompressedSize = GetDecompressedSize(source, sourceOffset);
            if (decompressedSize == 0)
            {
                return 0;
            }
            if (ReadUInt(source, sourceOffset, 4) == 0x3952534E)
            {
                // If the field at byte 16 is 1, compressed data starts at byte 32; any other value
                // means the data is stored as is.
                if (ReadUInt(source, sourceOffset + 0x10, 4) != 1)
                {
                    CopyBytes(source, sourceOffset + 0x20, destination, destinationOffset, decompressedSize);
                    return decompressedSize;
                }
                DecompressCore(source, sourceOffset + 0x20, compressedSize, destination, destinationOffset, decompressedSize);
                return decompressedSize;
            }
            // In a short header only flag bits 0 and 1 may be set; otherwise the method returns 0.
            if ((source[sourceOffset] & 0xfc) == 0)
            {
                int width;
                int headerLength;
                if ((source[sourceOffset] & 2) == 2)
                {
                    width = 4;
                }
                else
                {
                    width = 1;
                }
                // The header is the flag byte plus two size fields: 3 bytes for width 1, 9 for
                // width 4.
                headerLength = (2 * width) + 1;
                // Flag bit 0 set means the data is compressed; clear means it is stored.
                if ((source[sourceOffset] & 1) == 1)
                {
                    DecompressCore(source, sourceOffset + headerLength, compressedSize, destination, destinationOffset, decompressedSize);
                    return decompressedSize;
                }
                CopyBytes(source, sourceOffset + headerLength, destination, destinationOffset, decompressedSize);
                return decompressedSize;
            }
            return 0;
        }
    }
}
