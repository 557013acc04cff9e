using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using FileSystem;

namespace Pelvera.Windows.Parser {

    /// <summary>
    /// Reads PDF objects from a byte buffer starting at a given position.
    /// </summary>
    internal sealed class PDFLexer {
        private readonly byte[] _data;
        public int Position;

        public PDFLexer(byte[] data, int position) {
            _data = data;
            Position = position;
        }

        private static bool IsWhite(int c) {
            return c == 0 || c == 9 || c == 10 || c == 12 || c == 13 || c == 32;
        }

        private static bool IsDelimiter(int c) {
            return c == '(' || c == ')' || c == '<' || c == '>' || c == '[' || c == ']' || c == '{' || c == '}' || c == '/' || c == '%';
        }

        public void SkipWhite() {
            while (Position < _data.Length) {
                int c = _data[Position];
                if (IsWhite(c)) {
                    Position++;
                } else if (c == '%') {
                    while (Position < _data.Length && _data[Position] != 10 && _data[Position] != 13) {
                        Position++;
                    }
                } else {
                    break;
                }
            }
        }

        /// <summary>
        /// Reads one object; "n g R" becomes a PDFReference, and a dictionary followed by
        /// "stream" becomes a PDFStream whose data is taken with /Length.
        /// </summary>
        public PDFOriginalObject ReadObject(PDFFile file) {
            PDFOriginalObject token = ReadToken(file);
            PDFInteger number = token as PDFInteger;
            if (number != null) {
                int saved = Position;
                PDFInteger generation = ReadToken(file) as PDFInteger;
                if (generation != null) {
                    PDFOperator keyword = ReadToken(file) as PDFOperator;
                    if (keyword != null && keyword.RawValue == "R") {
                        return new PDFReference(number.IntValue, generation.IntValue);
                    }
                }
                Position = saved;
                return number;
            }
            PDFDictionary dictionary = token as PDFDictionary;
            if (dictionary != null) {
                int saved = Position;
                PDFOperator keyword = ReadToken(file) as PDFOperator;
                if (keyword != null && keyword.RawValue == "stream") {
                    return ReadStream(file, dictionary);
                }
                Position = saved;
            }
            return token;
        }

        private PDFStream ReadStream(PDFFile file, PDFDictionary dictionary) {
            if (Position < _data.Length && _data[Position] == 13) {
                Position++;
            }
            if (Position < _data.Length && _data[Position] == 10) {
                Position++;
            }
            PDFStream stream = new PDFStream();
            foreach (KeyValuePair<string, PDFOriginalObject> item in dictionary.Items) {
                stream.Items.Add(item.Key, item.Value);
            }
            int length = file == null ? -1 : file.GetInt(stream["Length"], -1);
            if (length < 0 || Position + length > _data.Length || !FollowedByEndStream(Position + length)) {
                length = IndexOf("endstream", Position) - Position;
                while (length > 0 && (_data[Position + length - 1] == 10 || _data[Position + length - 1] == 13)) {
                    length--;
                }
            }
            stream.Data = new byte[length];
            Buffer.BlockCopy(_data, Position, stream.Data, 0, length);
            Position += length;
            SkipWhite();
            if (MatchKeyword("endstream")) {
                Position += 9;
            }
            return stream;
        }

        private bool FollowedByEndStream(int position) {
            int saved = Position;
            Position = position;
            SkipWhite();
            bool result = MatchKeyword("endstream");
            Position = saved;
            return result;
        }

        private bool MatchKeyword(string keyword) {
            if (Position + keyword.Length > _data.Length) {
                return false;
            }
            for (int i = 0; i < keyword.Length; i++) {
                if (_data[Position + i] != keyword[i]) {
                    return false;
                }
            }
            return true;
        }

        public int IndexOf(string text, int start) {
            byte[] pattern = Encoding.ASCII.GetBytes(text);
            for (int i = start; i <= _data.Length - pattern.Length; i++) {
                int j = 0;
                while (j < pattern.Length && _data[i + j] == pattern[j]) {
                    j++;
                }
                if (j == pattern.Length) {
                    return i;
                }
            }
            return _data.Length;
        }

        /// <summary>
        /// Reads one token; arrays and dictionaries are read whole. Returns null at the end.
        /// </summary>
        public PDFOriginalObject ReadToken(PDFFile file) {
            SkipWhite();
            if (Position >= _data.Length) {
                return null;
            }
            int c = _data[Position];
            switch (c) {
                case '/':
                    return ReadName();
                case '(':
                    return ReadLiteralString();
                case '[': {
                    Position++;
                    PDFArray array = new PDFArray();
                    while (true) {
                        SkipWhite();
                        if (Position >= _data.Length) {
                            return array;
                        }
                        if (_data[Position] == ']') {
                            Position++;
                            return array;
                        }
                        array.Items.Add(ReadObject(file));
                    }
                }
                case '<':
                    if (Position + 1 < _data.Length && _data[Position + 1] == '<') {
                        Position += 2;
                        PDFDictionary dictionary = new PDFDictionary();
                        while (true) {
                            SkipWhite();
                            if (Position >= _data.Length) {
                                return dictionary;
                            }
                            if (_data[Position] == '>') {
                                Position += 2;
                                return dictionary;
                            }
                            PDFName key = ReadToken(file) as PDFName;
                            if (key == null) {
                                continue;
                            }
                            dictionary[key.RawValue] = ReadObject(file);
                        }
                    }
                    return ReadHexString();
                case ']':
                case '>':
                case ')':
                case '{':
                case '}':
                    Position++;
                    return new PDFOperator(((char)c).ToString());
            }
            int start = Position;
            while (Position < _data.Length && !IsWhite(_data[Position]) && !IsDelimiter(_data[Position])) {
                Position++;
            }
            string word = Encoding.ASCII.GetString(_data, start, Position - start);
            int integer;
            if (int.TryParse(word, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out integer)) {
                return new PDFInteger(integer);
            }
            double real;
            if (word.Length > 0 && (char.IsDigit(word[0]) || word[0] == '-' || word[0] == '+' || word[0] == '.')
                && double.TryParse(word, NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out real)) {
                return new PDFNumber(real);
            }
            switch (word) {
                case "true": return new PDFBoolean(true);
                case "false": return new PDFBoolean(false);
                case "null": return PDFNull.Instance;
            }
            return new PDFOperator(word);
        }

        private PDFName ReadName() {
            Position++;
            StringBuilder name = new StringBuilder();
            while (Position < _data.Length && !IsWhite(_data[Position]) && !IsDelimiter(_data[Position])) {
                int c = _data[Position++];
                if (c == '#' && Position + 1 < _data.Length) {
                    c = Convert.ToInt32(Encoding.ASCII.GetString(_data, Position, 2), 16);
                    Position += 2;
                }
                name.Append((char)c);
            }
            return new PDFName(name.ToString());
        }

        private PDFString ReadHexString() {
            Position++;
            List<byte> bytes = new List<byte>();
            int high = -1;
            while (Position < _data.Length && _data[Position] != '>') {
                int digit = HexValue(_data[Position++]);
                if (digit < 0) {
                    continue;
                }
                if (high < 0) {
                    high = digit;
                } else {
                    bytes.Add((byte)(high * 16 + digit));
                    high = -1;
                }
            }
            if (high >= 0) {
                bytes.Add((byte)(high * 16));
            }
            Position++;
            return new PDFString(bytes.ToArray());
        }

        private static int HexValue(int c) {
            if (c >= '0' && c <= '9') return c - '0';
            if (c >= 'a' && c <= 'f') return c - 'a' + 10;
            if (c >= 'A' && c <= 'F') return c - 'A' + 10;
            return -1;
        }

        private PDFString ReadLiteralString() {
            Position++;
            MemoryStream bytes = new MemoryStream();
            int depth = 1;
            while (Position < _data.Length) {
                int c = _data[Position++];
                if (c == '(') {
                    depth++;
                } else if (c == ')') {
                    if (--depth == 0) {
                        break;
                    }
                } else if (c == '\\' && Position < _data.Length) {
                    c = _data[Position++];
                    switch (c) {
                        case 'n': c = 10; break;
                        case 'r': c = 13; break;
                        case 't': c = 9; break;
                        case 'b': c = 8; break;
                        case 'f': c = 12; break;
                        case 13:
                            if (Position < _data.Length && _data[Position] == 10) {
                                Position++;
                            }
                            continue;
                        case 10:
                            continue;
                        default:
                            if (c >= '0' && c <= '7') {
                                int value = c - '0';
                                for (int i = 0; i < 2 && Position < _data.Length && _data[Position] >= '0' && _data[Position] <= '7'; i++) {
                                    value = value * 8 + (_data[Position++] - '0');
                                }
                                c = value & 0xFF;
                            }
                            break;
                    }
                }
                bytes.WriteByte((byte)c);
            }
            return new PDFString(bytes.ToArray());
        }
    }
}
