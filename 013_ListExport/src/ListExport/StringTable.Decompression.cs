/*
 * Expands byte blocks whose payload is stored raw or LZ-coded behind a header in one of two
 * layouts: one opening with a fixed four-byte marker value, the other with a flag byte. Decompress
 * sizes the output from the header and calls DecompressBlock, which chooses between a raw copy and
 * DecodeLz. DecodeLz reads 32-bit control words whose bits, lowest first, choose literal bytes or
 * coded tokens.
 */
namespace ListExport
{
	internal sealed partial class StringTable
	{
		internal static byte[] Decompress(byte[] data)
		{
			int size = StringTable.GetDecompressedSize(data, 0);
			byte[] array = new byte[size];
			StringTable.DecompressBlock(data, 0, array, 0);
			return array;
		}

		/// <summary>
		/// Little-endian read: bytes 0x34, 0x12 with byteCount 2 give 0x1234, and any byteCount
		/// other than 1 to 4 gives 0.
		/// </summary>
		internal static uint ReadUnsigned(byte[] data, int offset, int byteCount)
		{
			uint result;
			if (byteCount == 1)
			{
				result = data[offset];
			}
			else if (byteCount == 2)
			{
				result = data[offset] + ((uint)data[offset + 1] << 8);
			}
			else if (byteCount == 3)
			{
				result = data[offset] + (((uint)data[offset + 1] << 8) + ((uint)data[offset + 2] << 16));
			}
			else if (byteCount == 4)
			{
				result = data[offset] + ((uint)data[offset + 1] << 8) + ((uint)data[offset + 2] << 16) + ((uint)data[offset + 3] << 24);
			}
			else
			{
				result = 0u;
			}
			return result;
		}

		/// <summary>
		/// Copies forward one byte at a time, so when the destination is a few bytes ahead in the
		/// same array the copied bytes repeat, which back-references rely on.
		/// </summary>
		internal static void CopyBytes(byte[] source, int sourceOffset, byte[] destination, int destinationOffset, int count)
		{
			for (int i = 0; i < count; i++)
			{
				destination[destinationOffset + i] = source[sourceOffset + i];
			}
		}

		/// <summary>
		/// In the flag layout, bit 1 of the flag selects one-byte or four-byte size fields, with
		/// the compressed size first and this size second; the marker layout keeps this size at
		/// byte 12.
		/// </summary>
		internal static int GetDecompressedSize(byte[] data, int offset)
		{
			int result;
			if (StringTable.ReadUnsigned(data, offset, 4) != 961696590u)
			{
				int headerFieldSize = ((data[offset] & 2) == 2) ? 4 : 1;
				uint value = StringTable.ReadUnsigned(data, offset + headerFieldSize + 1, headerFieldSize);
				result = (int)(value & (uint.MaxValue >> (4 - headerFieldSize) * 8));
			}
			else
			{
				result = (int)StringTable.ReadUnsigned(data, offset + 12, 4);
			}
			return result;
		}

		internal static int GetCompressedSize(byte[] data, int offset)
		{
			int result;
			if (StringTable.ReadUnsigned(data, offset, 4) != 961696590u)
			{
				int headerFieldSize = ((data[offset] & 2) == 2) ? 4 : 1;
				uint value = StringTable.ReadUnsigned(data, offset + 1, headerFieldSize);
				result = (int)(value & (uint.MaxValue >> (4 - headerFieldSize) * 8));
			}
			else
			{
				result = (int)StringTable.ReadUnsigned(data, offset + 8, 4);
			}
			return result;
		}

		/// <summary>
		/// compressedSize is tested only for zero; decoding runs until length bytes are written.
		/// </summary>
		internal static void DecodeLz(byte[] source, int sourceOffset, int compressedSize, byte[] destination, int destinationOffset, int length)
		{
			int sourceIndex = sourceOffset;
			int destIndex = destinationOffset;
			int destEnd = destinationOffset + length;
			int literalLimit = destEnd - 3;
			// A value of 1 means no flag bits remain, so the first pass loads a control word.
			uint control = 1u;
			if (compressedSize == 0 || length == 0)
			{
				return;
			}
			// An output of three bytes or fewer skips the control word and is copied straight
			// through.
			if (destIndex >= literalLimit)
			{
				sourceIndex += 4;
				while (destIndex < destEnd)
				{
					destination[destIndex++] = source[sourceIndex++];
				}
				return;
			}
			while (true)
			{
				if (control == 1u)
				{
					control = StringTable.ReadUnsigned(source, sourceIndex, 4);
					sourceIndex += 4;
				}
				uint fetch = StringTable.ReadUnsigned(source, sourceIndex, 4);
				// Set bit: a token whose low bits in fetch pick either a back-reference form or a
				// byte run.
				if ((control & 1u) == 1u)
				{
					control >>= 1;
					// Bits 00: a one-byte token with distance 0 to 63 and length 3; token 0x14
					// gives distance 5.
					if ((fetch & 3u) == 0u)
					{
						uint distance = (fetch & 255u) >> 2;
						StringTable.CopyBytes(destination, destIndex - (int)distance, destination, destIndex, 3);
						destIndex += 3;
						sourceIndex++;
					} else if ((fetch & 2u) == 0u) {
						int distance = (int)((fetch & 65535u) >> 2);
						StringTable.CopyBytes(destination, destIndex - distance, destination, destIndex, 3);
						destIndex += 3;
						sourceIndex += 2;
					} else if ((fetch & 1u) == 0u) {
						int distance = (int)((fetch & 65535u) >> 6);
						int count = (int)(((fetch >> 2 & 15u) + 3u));
						StringTable.CopyBytes(destination, destIndex - distance, destination, destIndex, count);
						destIndex += count;
						sourceIndex += 2;
					} else if ((fetch & 4u) == 0u) {
						int distance = (int)((fetch & 16777215u) >> 8);
						int count = (int)(((fetch >> 3 & 31u) + 3u));
						StringTable.CopyBytes(destination, destIndex - distance, destination, destIndex, count);
						destIndex += count;
						sourceIndex += 3;
					} else if ((fetch & 8u) == 0u) {
						int distance = (int)(fetch >> 15);
						int count;
						if (distance != 0)
						{
							count = (int)(((fetch >> 4 & 2047u) + 3u));
							sourceIndex += 4;
						}
						else
						{
							count = (int)StringTable.ReadUnsigned(source, sourceIndex + 4, 4);
							distance = (int)StringTable.ReadUnsigned(source, sourceIndex + 8, 4);
							sourceIndex += 12;
						}
						StringTable.CopyBytes(destination, destIndex - distance, destination, destIndex, count);
						destIndex += count;
					}
					else
					{
						// Bits 1111: repeats the byte in bits 16-23, and a zero count in bits 4-15
						// means a 32-bit count follows the three-byte token.
						byte fill = (byte)(fetch >> 16);
						uint count = fetch >> 4 & 4095u;
						if (count != 0u)
						{
							sourceIndex += 3;
						}
						else
						{
							count = StringTable.ReadUnsigned(source, sourceIndex + 3, 4);
							sourceIndex += 7;
						}
						for (int i = 0; i < (long)((ulong)count); i++)
						{
							destination[destIndex++] = fill;
						}
					}
				}
				else
				{
					// Clear bit: copies four bytes, then advances only past the run of clear
					// control bits, 1 to 4, so later writes replace the rest.
					StringTable.CopyBytes(source, sourceIndex, destination, destIndex, 4);
					// For example, low control bits 1000 give skip 3, and 0000 give skip 4.
					int bits = ((int)control & 15);
					int skip = 0;
					if (bits % 2 == 0)
					{
						bits /= 2;
						if (bits % 2 > 0)
						{
							skip = 1;
						}
						else
						{
							bits /= 2;
							skip = ((bits % 2 > 0) ? 2
									: ((bits == 0) ? 4 : 3));
						}
					}
					destIndex += skip;
					sourceIndex += skip;
					control >>= skip;
					// The main loop exits only here, leaving at most three bytes for the tail
					// loop.
					if (destIndex >= literalLimit)
					{
						break;
					}
				}
			}
			while (destIndex < destEnd)
			{
				// When the flags are used up, the next control word is stepped over unread, and
				// 0x80000000 then lasts 31 shifts before reaching 1.
				if (control == 1u)
				{
					sourceIndex += 4;
					control = 2147483648u;
				}
				if (1 > destinationOffset + length - destIndex)
				{
					return;
				}
				destination[destIndex++] = source[sourceIndex++];
				control >>= 1;
			}
		}

		/// <summary>
		/// Returns size, or 0 when the size is zero or the flag byte is unrecognised.
		/// </summary>
		internal static int DecompressBlock(byte[] source, int sourceOffset, byte[] destination, int destinationOffset)
		{
			int compressedSize = StringTable.GetCompressedSize(source, sourceOffset);
			int size = StringTable.GetDecompressedSize(source, sourceOffset);
			int result;
			if (size == 0)
			{
				result = 0;
			}
			else if (StringTable.ReadUnsigned(source, sourceOffset, 4) == 961696590u)
			{
				// Marker layout: the payload starts at byte 32, and a field at byte 16 equal to 1
				// means LZ-coded.
				if (StringTable.ReadUnsigned(source, sourceOffset + 16, 4) != 1u)
				{
					StringTable.CopyBytes(source, sourceOffset + 32, destination, destinationOffset, size);
				}
				else
				{
					StringTable.DecodeLz(source, sourceOffset + 32, compressedSize, destination, destinationOffset, size);
				}
				result = size;
			}
			else if ((source[sourceOffset] & 252) != 0)
			{
				result = 0;
			}
			else
			{
				int headerFieldSize = ((source[sourceOffset] & 2) == 2) ? 4 : 1;
				// The header is the flag byte plus two size fields: 3 bytes, or 9 with four-byte
				// fields.
				int headerLength = 2 * headerFieldSize + 1;
				if ((source[sourceOffset] & 1) == 1)
				{
					StringTable.DecodeLz(source, sourceOffset + headerLength, compressedSize, destination, destinationOffset, size);
				}
				else
				{
					StringTable.CopyBytes(source, sourceOffset + headerLength, destination, destinationOffset, size);
				}
				result = size;
			}
			return result;
		}
	}
}
