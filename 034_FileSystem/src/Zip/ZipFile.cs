using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace FileSystem {

    /// <summary>
    /// A zip package read from its central directory (Open XML and OpenDocument files, .zip).
    /// Entries are listed in directory order and extracted on demand from the stream.
    /// </summary>
    public sealed class ZipFile : IDisposable {
        private const uint EndOfCentralDirectorySignature = 0x06054b50;
        private const uint CentralDirectorySignature = 0x02014b50;
        private const uint LocalHeaderSignature = 0x04034b50;

        private readonly Stream _stream;
        private readonly List<ZipEntry> _entries = new List<ZipEntry>();
        private readonly List<string> _names = new List<string>();

        private ZipFile(Stream stream) {
            _stream = stream;
        }

        /// <summary>
        /// True when the file starts with a local file header signature.
        /// </summary>
        public static bool IsZipFile(string fileName) {
            if (!File.Exists(fileName)) {
                return false;
            }
            using (FileStream stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)) {
                byte[] signature = new byte[4];
                return stream.Read(signature, 0, 4) == 4 && BitConverter.ToUInt32(signature, 0) == LocalHeaderSignature;
            }
        }

        public static ZipFile ReadZipFile(Stream stream) {
            ZipFile file = new ZipFile(stream);
            file.ReadCentralDirectory();
            return file;
        }

        private void ReadCentralDirectory() {
            BinaryReader reader = new BinaryReader(_stream, Encoding.UTF8);
            long end = FindEndOfCentralDirectory();
            _stream.Position = end + 10;
            int count = reader.ReadUInt16();
            reader.ReadUInt32();
            _stream.Position = reader.ReadUInt32();
            for (int i = 0; i < count; i++) {
                if (reader.ReadUInt32() != CentralDirectorySignature) {
                    throw new InvalidDataException("The zip central directory is damaged.");
                }
                reader.ReadUInt16();
                reader.ReadUInt16();
                ushort flags = reader.ReadUInt16();
                short method = reader.ReadInt16();
                ushort time = reader.ReadUInt16();
                ushort date = reader.ReadUInt16();
                reader.ReadUInt32();
                long compressedSize = reader.ReadUInt32();
                long uncompressedSize = reader.ReadUInt32();
                int nameLength = reader.ReadUInt16();
                int extraLength = reader.ReadUInt16();
                int commentLength = reader.ReadUInt16();
                reader.ReadBytes(8);
                long localHeaderOffset = reader.ReadUInt32();
                byte[] name = reader.ReadBytes(nameLength);
                _stream.Position += extraLength + commentLength;
                Encoding encoding = (flags & 0x800) != 0 ? Encoding.UTF8 : Encoding.GetEncoding(437);
                ZipEntry entry = new ZipEntry(this, encoding.GetString(name), method, ToDateTime(date, time),
                    compressedSize, uncompressedSize, localHeaderOffset);
                _entries.Add(entry);
                _names.Add(entry.FileName);
            }
        }

        private long FindEndOfCentralDirectory() {
            byte[] buffer = new byte[4];
            for (long position = _stream.Length - 22; position >= Math.Max(0, _stream.Length - 22 - 65535); position--) {
                _stream.Position = position;
                if (_stream.Read(buffer, 0, 4) == 4 && BitConverter.ToUInt32(buffer, 0) == EndOfCentralDirectorySignature) {
                    return position;
                }
            }
            throw new InvalidDataException("The stream is not a zip package.");
        }

        private static DateTime ToDateTime(ushort date, ushort time) {
            try {
                return new DateTime(1980 + (date >> 9), (date >> 5) & 15, date & 31, time >> 11, (time >> 5) & 63, (time & 31) * 2);
            } catch (ArgumentOutOfRangeException) {
                return DateTime.MinValue;
            }
        }

        /// <summary>
        /// The entry names in directory order.
        /// </summary>
        public List<string> EntryFileNames {
            get { return _names; }
        }

        public int Count {
            get { return _entries.Count; }
        }

        public ZipEntry this[int index] {
            get { return _entries[index]; }
        }

        /// <summary>
        /// The entry of that name, or null.
        /// </summary>
        public ZipEntry this[string fileName] {
            get {
                int index = _names.IndexOf(fileName);
                return index < 0 ? null : _entries[index];
            }
        }

        internal void Extract(ZipEntry entry, Stream output) {
            BinaryReader reader = new BinaryReader(_stream);
            _stream.Position = entry.LocalHeaderOffset;
            if (reader.ReadUInt32() != LocalHeaderSignature) {
                throw new InvalidDataException("The zip entry header is damaged.");
            }
            _stream.Position = entry.LocalHeaderOffset + 26;
            int nameLength = reader.ReadUInt16();
            int extraLength = reader.ReadUInt16();
            _stream.Position += nameLength + extraLength;
            byte[] data = reader.ReadBytes((int)entry.CompressedSize);
            if (entry.CompressionMethod == 0) {
                output.Write(data, 0, data.Length);
            } else if (entry.CompressionMethod == 8) {
                using (DeflateStream inflater = new DeflateStream(new MemoryStream(data), CompressionMode.Decompress)) {
                    inflater.CopyTo(output);
                }
            } else {
                throw new NotSupportedException("Zip compression method " + entry.CompressionMethod + " is not read.");
            }
        }

        public void Dispose() {
            _stream.Dispose();
        }
    }

    public sealed class ZipEntry {
        private readonly ZipFile _file;

        internal ZipEntry(ZipFile file, string fileName, short compressionMethod, DateTime lastModified,
            long compressedSize, long uncompressedSize, long localHeaderOffset) {
            _file = file;
            FileName = fileName;
            CompressionMethod = compressionMethod;
            LastModified = lastModified;
            CompressedSize = compressedSize;
            UncompressedSize = uncompressedSize;
            LocalHeaderOffset = localHeaderOffset;
        }

        public string FileName { get; private set; }

        /// <summary>
        /// 0 stored, 8 deflated.
        /// </summary>
        public short CompressionMethod { get; private set; }

        public DateTime LastModified { get; private set; }

        public long CompressedSize { get; private set; }

        public long UncompressedSize { get; private set; }

        internal long LocalHeaderOffset { get; private set; }

        /// <summary>
        /// The saving in percent of the uncompressed size.
        /// </summary>
        public double CompressionRatio {
            get { return UncompressedSize == 0 ? 0 : 100.0 * (1.0 - (double)CompressedSize / UncompressedSize); }
        }

        /// <summary>
        /// Writes the uncompressed content of the entry to the stream.
        /// </summary>
        public void Extract(Stream output) {
            _file.Extract(this, output);
        }
    }
}
