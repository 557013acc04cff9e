using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace Pelvera.Windows.Parser {

    /// <summary>
    /// Base of every object read from a PDF file (numbers, strings, names, arrays, dictionaries,
    /// streams, references).
    /// </summary>
    public abstract class PDFOriginalObject {
        public virtual int CompareTo(PDFOriginalObject obj) {
            return string.CompareOrdinal(ToString(), obj == null ? null : obj.ToString());
        }
    }

    public interface IPDFNormalObject<T> {
        T RawValue { get; }
    }

    public interface IPDFNumber : IPDFNormalObject<double> {
        double DoubleValue { get; }
        float FloatValue { get; }
        int IntValue { get; }
    }

    /// <summary>
    /// A direct object that holds one plain value.
    /// </summary>
    public abstract class PDFNormalObject<T> : PDFOriginalObject, IPDFNormalObject<T> {
        public T RawValue { get; protected internal set; }

        public virtual object Value {
            get { return RawValue; }
            protected set { RawValue = (T)value; }
        }

        public override string ToString() {
            return Convert.ToString(Value, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>
    /// A real number; also holds the comparison rules shared by all numeric objects.
    /// </summary>
    public sealed class PDFNumber : PDFNormalObject<double>, IPDFNumber {
        public PDFNumber(double value) {
            RawValue = value;
        }

        public double DoubleValue { get { return RawValue; } }
        public float FloatValue { get { return (float)RawValue; } }
        public int IntValue { get { return (int)RawValue; } }

        public override int CompareTo(PDFOriginalObject obj) { return Compare(this, obj); }
        public override bool Equals(object obj) { return Equal(this, obj); }
        public override int GetHashCode() { return GetHashCode(this); }

        public static int Compare(IPDFNumber number, PDFOriginalObject obj) {
            IPDFNumber other = obj as IPDFNumber;
            if (other == null) {
                return 1;
            }
            return number.DoubleValue.CompareTo(other.DoubleValue);
        }

        public static bool Equal(IPDFNumber number, object obj) {
            IPDFNumber other = obj as IPDFNumber;
            return other != null && number.DoubleValue == other.DoubleValue;
        }

        public static int GetHashCode(IPDFNumber number) {
            return number.DoubleValue.GetHashCode();
        }
    }

    public sealed class PDFBoolean : PDFNormalObject<bool> {
        public PDFBoolean(bool value) { RawValue = value; }
    }

    public sealed class PDFNull : PDFOriginalObject {
        public static readonly PDFNull Instance = new PDFNull();
        public override string ToString() { return "null"; }
    }

    public sealed class PDFName : PDFNormalObject<string> {
        public PDFName(string value) { RawValue = value; }
    }

    /// <summary>
    /// A keyword of the file or of a content stream (obj, R, xref, an operator).
    /// </summary>
    public sealed class PDFOperator : PDFNormalObject<string> {
        public PDFOperator(string value) { RawValue = value; }
    }

    /// <summary>
    /// A literal or hexadecimal string; RawValue holds its bytes.
    /// </summary>
    public class PDFString : PDFNormalObject<byte[]> {
        public PDFString() { }

        public PDFString(byte[] value) { RawValue = value; }

        public override object Value {
            get { return PDFEncoding.Decode(RawValue); }
            protected set { RawValue = PDFEncoding.Encode((string)value); }
        }
    }

    /// <summary>
    /// Text strings are PDFDocEncoding (taken as Latin-1) or UTF-16BE behind a byte order mark.
    /// </summary>
    public static class PDFEncoding {
        public static string Decode(byte[] value) {
            if (value == null) {
                return null;
            }
            if (value.Length >= 2 && value[0] == 0xFE && value[1] == 0xFF) {
                return Encoding.BigEndianUnicode.GetString(value, 2, value.Length - 2);
            }
            if (value.Length >= 3 && value[0] == 0xEF && value[1] == 0xBB && value[2] == 0xBF) {
                return Encoding.UTF8.GetString(value, 3, value.Length - 3);
            }
            return Encoding.GetEncoding(28591).GetString(value);
        }

        public static byte[] Encode(string value) {
            if (value == null) {
                return null;
            }
            foreach (char c in value) {
                if (c > 0xFF) {
                    byte[] text = Encoding.BigEndianUnicode.GetBytes(value);
                    byte[] result = new byte[text.Length + 2];
                    result[0] = 0xFE;
                    result[1] = 0xFF;
                    Buffer.BlockCopy(text, 0, result, 2, text.Length);
                    return result;
                }
            }
            return Encoding.GetEncoding(28591).GetBytes(value);
        }
    }

    public sealed class PDFArray : PDFOriginalObject {
        public readonly List<PDFOriginalObject> Items = new List<PDFOriginalObject>();
    }

    public class PDFDictionary : PDFOriginalObject {
        public readonly Dictionary<string, PDFOriginalObject> Items = new Dictionary<string, PDFOriginalObject>();

        public PDFOriginalObject this[string key] {
            get {
                PDFOriginalObject value;
                return Items.TryGetValue(key, out value) ? value : null;
            }
            set { Items[key] = value; }
        }
    }

    /// <summary>
    /// A dictionary followed by stream data; Decode undoes FlateDecode and its PNG predictors.
    /// </summary>
    public sealed class PDFStream : PDFDictionary {
        public byte[] Data;

        public byte[] Decode(PDFFile file) {
            PDFOriginalObject filter = file.Resolve(this["Filter"]);
            PDFOriginalObject parms = file.Resolve(this["DecodeParms"]);
            if (filter is PDFArray) {
                PDFArray filters = (PDFArray)filter;
                filter = filters.Items.Count == 0 ? null : file.Resolve(filters.Items[0]);
                if (filters.Items.Count > 1) {
                    throw new NotSupportedException("Stream filter chains are not read.");
                }
            }
            if (parms is PDFArray) {
                PDFArray list = (PDFArray)parms;
                parms = list.Items.Count == 0 ? null : file.Resolve(list.Items[0]);
            }
            if (filter == null) {
                return Data;
            }
            string name = ((PDFName)filter).RawValue;
            if (name != "FlateDecode" && name != "Fl") {
                throw new NotSupportedException("Stream filter " + name + " is not read.");
            }
            byte[] data = Inflate(Data);
            PDFDictionary decodeParms = parms as PDFDictionary;
            if (decodeParms == null) {
                return data;
            }
            int predictor = file.GetInt(decodeParms["Predictor"], 1);
            int columns = file.GetInt(decodeParms["Columns"], 1);
            return predictor >= 10 ? Unpredict(data, columns) : data;
        }

        private static byte[] Inflate(byte[] data) {
            // Skips the two-byte zlib header; the Adler-32 trailer is left to DeflateStream.
            using (MemoryStream input = new MemoryStream(data, 2, data.Length - 2))
            using (DeflateStream inflater = new DeflateStream(input, CompressionMode.Decompress))
            using (MemoryStream output = new MemoryStream()) {
                try {
                    inflater.CopyTo(output);
                } catch (InvalidDataException) {
                    if (output.Length == 0) {
                        throw;
                    }
                }
                return output.ToArray();
            }
        }

        private static byte[] Unpredict(byte[] data, int columns) {
            int rowLength = columns + 1;
            int rows = data.Length / rowLength;
            byte[] result = new byte[rows * columns];
            byte[] previous = new byte[columns];
            for (int row = 0; row < rows; row++) {
                int type = data[row * rowLength];
                for (int i = 0; i < columns; i++) {
                    int raw = data[row * rowLength + 1 + i];
                    int left = i > 0 ? result[row * columns + i - 1] : 0;
                    int up = previous[i];
                    int upLeft = i > 0 ? previous[i - 1] : 0;
                    int value;
                    switch (type) {
                        case 1: value = raw + left; break;
                        case 2: value = raw + up; break;
                        case 3: value = raw + (left + up) / 2; break;
                        case 4: {
                            int p = left + up - upLeft;
                            int pa = Math.Abs(p - left), pb = Math.Abs(p - up), pc = Math.Abs(p - upLeft);
                            value = raw + (pa <= pb && pa <= pc ? left : pb <= pc ? up : upLeft);
                            break;
                        }
                        default: value = raw; break;
                    }
                    result[row * columns + i] = (byte)value;
                }
                Buffer.BlockCopy(result, row * columns, previous, 0, columns);
            }
            return result;
        }
    }

    public sealed class PDFReference : PDFOriginalObject {
        public readonly int Number;
        public readonly int Generation;

        public PDFReference(int number, int generation) {
            Number = number;
            Generation = generation;
        }

        public override string ToString() {
            return Number + " " + Generation + " R";
        }
    }
}
