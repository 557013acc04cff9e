using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using FileSystem;

namespace Pelvera.Windows.Parser {

    /// <summary>
    /// An opened PDF file: its header version, cross-reference table and trailer, and the
    /// Document that its catalog describes.
    /// </summary>
    public sealed class PDFFile {
        private readonly byte[] _data;
        private readonly Dictionary<int, int> _offsets = new Dictionary<int, int>();
        private readonly Dictionary<int, KeyValuePair<int, int>> _compressed = new Dictionary<int, KeyValuePair<int, int>>();
        private readonly Dictionary<int, PDFOriginalObject> _cache = new Dictionary<int, PDFOriginalObject>();
        private readonly PDFDictionary _trailer = new PDFDictionary();
        private Document _document;

        public PDFFile(string fileName) {
            _data = File.ReadAllBytes(fileName);
            FileName = fileName;
            Match header = Regex.Match(Encoding.ASCII.GetString(_data, 0, Math.Min(_data.Length, 1024)), @"%PDF-(\d+\.\d+)");
            if (!header.Success) {
                throw new InvalidDataException("The file has no PDF header.");
            }
            Version = new Version(header.Groups[1].Value);
            try {
                ReadCrossReferences();
            } catch (Exception) {
                _offsets.Clear();
                _compressed.Clear();
                _trailer.Items.Clear();
            }
            if (_trailer["Root"] == null) {
                ScanObjects();
            }
        }

        public string FileName { get; private set; }

        public Version Version { get; private set; }

        public PDFDictionary Trailer { get { return _trailer; } }

        public Document Document {
            get {
                if (_document == null) {
                    PDFDictionary catalog = Resolve(_trailer["Root"]) as PDFDictionary;
                    if (catalog == null) {
                        throw new InvalidDataException("The PDF file has no document catalog.");
                    }
                    _document = new Document(this, catalog);
                }
                return _document;
            }
        }

        private void ReadCrossReferences() {
            int startxref = LastIndexOf("startxref");
            PDFLexer lexer = new PDFLexer(_data, startxref + 9);
            int offset = ((PDFInteger)lexer.ReadToken(this)).IntValue;
            HashSet<int> seen = new HashSet<int>();
            while (offset > 0 && offset < _data.Length && seen.Add(offset)) {
                PDFDictionary trailer = ReadSection(offset);
                foreach (KeyValuePair<string, PDFOriginalObject> item in trailer.Items) {
                    if (!_trailer.Items.ContainsKey(item.Key)) {
                        _trailer.Items.Add(item.Key, item.Value);
                    }
                }
                PDFInteger stm = trailer["XRefStm"] as PDFInteger;
                if (stm != null && seen.Add(stm.IntValue)) {
                    ReadSection(stm.IntValue);
                }
                PDFInteger prev = trailer["Prev"] as PDFInteger;
                offset = prev == null ? 0 : prev.IntValue;
            }
        }

        /// <summary>
        /// Reads one classic "xref" table with its trailer, or one cross-reference stream.
        /// Entries already known from a newer section are kept.
        /// </summary>
        private PDFDictionary ReadSection(int offset) {
            PDFLexer lexer = new PDFLexer(_data, offset);
            PDFOriginalObject first = lexer.ReadToken(this);
            PDFOperator keyword = first as PDFOperator;
            if (keyword != null && keyword.RawValue == "xref") {
                while (true) {
                    PDFOriginalObject token = lexer.ReadToken(this);
                    PDFInteger start = token as PDFInteger;
                    if (start == null) {
                        break;
                    }
                    int count = ((PDFInteger)lexer.ReadToken(this)).IntValue;
                    for (int i = 0; i < count; i++) {
                        int entryOffset = ((PDFInteger)lexer.ReadToken(this)).IntValue;
                        lexer.ReadToken(this);
                        string type = ((PDFOperator)lexer.ReadToken(this)).RawValue;
                        int number = start.IntValue + i;
                        if (type == "n" && !_offsets.ContainsKey(number) && !_compressed.ContainsKey(number)) {
                            _offsets.Add(number, entryOffset);
                        }
                    }
                }
                return (PDFDictionary)lexer.ReadObject(this);
            }
            lexer.Position = offset;
            lexer.ReadToken(this);
            lexer.ReadToken(this);
            lexer.ReadToken(this);
            PDFStream stream = (PDFStream)lexer.ReadObject(this);
            int[] widths = ((PDFArray)stream["W"]).Items.ConvertAll(item => ((IPDFNumber)item).IntValue).ToArray();
            List<int> index = new List<int>();
            PDFArray indexArray = stream["Index"] as PDFArray;
            if (indexArray != null) {
                index.AddRange(indexArray.Items.ConvertAll(item => ((IPDFNumber)item).IntValue));
            } else {
                index.Add(0);
                index.Add(GetInt(stream["Size"], 0));
            }
            byte[] rows = stream.Decode(this);
            int rowLength = widths[0] + widths[1] + widths[2];
            int position = 0;
            for (int section = 0; section + 1 < index.Count; section += 2) {
                for (int i = 0; i < index[section + 1] && position + rowLength <= rows.Length; i++) {
                    long type = widths[0] == 0 ? 1 : Field(rows, position, widths[0]);
                    long field2 = Field(rows, position + widths[0], widths[1]);
                    long field3 = Field(rows, position + widths[0] + widths[1], widths[2]);
                    position += rowLength;
                    int number = index[section] + i;
                    if (_offsets.ContainsKey(number) || _compressed.ContainsKey(number)) {
                        continue;
                    }
                    if (type == 1) {
                        _offsets.Add(number, (int)field2);
                    } else if (type == 2) {
                        _compressed.Add(number, new KeyValuePair<int, int>((int)field2, (int)field3));
                    }
                }
            }
            return stream;
        }

        private static long Field(byte[] rows, int position, int width) {
            long value = 0;
            for (int i = 0; i < width; i++) {
                value = (value << 8) | rows[position + i];
            }
            return value;
        }

        /// <summary>
        /// Rebuilds the object offsets from "n g obj" markers when the cross references
        /// cannot be read, and takes the catalog from the last /Type /Catalog object.
        /// </summary>
        private void ScanObjects() {
            string text = Encoding.GetEncoding(28591).GetString(_data);
            foreach (Match match in Regex.Matches(text, @"(?<![0-9])(\d+)\s+(\d+)\s+obj\b")) {
                _offsets[int.Parse(match.Groups[1].Value)] = match.Index;
            }
            foreach (int number in new List<int>(_offsets.Keys)) {
                PDFDictionary dictionary = GetObject(number) as PDFDictionary;
                PDFName type = dictionary == null ? null : dictionary["Type"] as PDFName;
                if (type != null && type.RawValue == "Catalog") {
                    _trailer["Root"] = new PDFReference(number, 0);
                }
                if (dictionary != null && dictionary["Producer"] != null && _trailer["Info"] == null) {
                    _trailer["Info"] = new PDFReference(number, 0);
                }
            }
        }

        private int LastIndexOf(string text) {
            byte[] pattern = Encoding.ASCII.GetBytes(text);
            for (int i = _data.Length - pattern.Length; i >= 0; i--) {
                int j = 0;
                while (j < pattern.Length && _data[i + j] == pattern[j]) {
                    j++;
                }
                if (j == pattern.Length) {
                    return i;
                }
            }
            throw new InvalidDataException("The PDF file has no startxref.");
        }

        private PDFOriginalObject GetObject(int number) {
            PDFOriginalObject value;
            if (_cache.TryGetValue(number, out value)) {
                return value;
            }
            _cache[number] = PDFNull.Instance;
            int offset;
            KeyValuePair<int, int> location;
            if (_offsets.TryGetValue(number, out offset)) {
                PDFLexer lexer = new PDFLexer(_data, offset);
                lexer.ReadToken(this);
                lexer.ReadToken(this);
                lexer.ReadToken(this);
                value = lexer.ReadObject(this);
            } else if (_compressed.TryGetValue(number, out location)) {
                value = GetCompressedObject(location.Key, location.Value);
            }
            value = value ?? PDFNull.Instance;
            _cache[number] = value;
            return value;
        }

        private PDFOriginalObject GetCompressedObject(int streamNumber, int index) {
            PDFStream stream = GetObject(streamNumber) as PDFStream;
            if (stream == null) {
                return null;
            }
            byte[] data = stream.Decode(this);
            int count = GetInt(stream["N"], 0);
            int first = GetInt(stream["First"], 0);
            PDFLexer lexer = new PDFLexer(data, 0);
            int offset = -1;
            for (int i = 0; i < count; i++) {
                lexer.ReadToken(this);
                int objectOffset = ((PDFInteger)lexer.ReadToken(this)).IntValue;
                if (i == index) {
                    offset = objectOffset;
                }
            }
            if (offset < 0) {
                return null;
            }
            lexer.Position = first + offset;
            return lexer.ReadObject(this);
        }

        /// <summary>
        /// Follows an indirect reference to its object; other objects are returned as they are.
        /// </summary>
        public PDFOriginalObject Resolve(PDFOriginalObject value) {
            PDFReference reference = value as PDFReference;
            return reference == null ? value : GetObject(reference.Number);
        }

        public int GetInt(PDFOriginalObject value, int defaultValue) {
            IPDFNumber number = Resolve(value) as IPDFNumber;
            return number == null ? defaultValue : number.IntValue;
        }

        public string GetName(PDFOriginalObject value) {
            PDFName name = Resolve(value) as PDFName;
            return name == null ? null : name.RawValue;
        }
    }

    /// <summary>
    /// Base of the classes that present one dictionary of a PDFFile.
    /// </summary>
    public abstract class PDFObjectWrapper {
        protected PDFObjectWrapper(PDFFile file, PDFDictionary dictionary) {
            File = file;
            Dictionary = dictionary;
        }

        public PDFFile File { get; private set; }

        public PDFDictionary Dictionary { get; private set; }

        protected PDFOriginalObject Get(string key) {
            return File.Resolve(Dictionary[key]);
        }
    }

    public enum OrientationTypes {
        Portrait = 0,
        Landscape = 1
    }

    /// <summary>
    /// The document catalog: its version, page tree, page layout and page mode, and the
    /// document information dictionary of the trailer.
    /// </summary>
    public sealed class Document : PDFObjectWrapper {
        public enum PageLayoutTypes {
            SinglePage = 0,
            OneColumn = 1,
            TwoColumnLeft = 2,
            TwoColumnRight = 3,
            TwoPageLeft = 4,
            TwoPageRight = 5
        }

        public enum PageModeTypes {
            UseNone = 0,
            UseOutlines = 1,
            UseThumbs = 2,
            FullScreen = 3,
            UseOC = 4,
            UseAttachments = 5
        }

        private PageCollection _pages;
        private DocumentInfo _info;
        private PageLayoutTypes? _pageLayout;
        private PageModeTypes? _pageMode;

        internal Document(PDFFile file, PDFDictionary catalog) : base(file, catalog) { }

        /// <summary>
        /// The header version, or the catalog's /Version where that is later.
        /// </summary>
        public Version Version {
            get {
                string name = File.GetName(Dictionary["Version"]);
                Version catalogVersion;
                if (name != null && System.Version.TryParse(name, out catalogVersion) && catalogVersion > File.Version) {
                    return catalogVersion;
                }
                return File.Version;
            }
        }

        public DocumentInfo Info {
            get {
                if (_info == null) {
                    _info = new DocumentInfo(File, File.Resolve(File.Trailer["Info"]) as PDFDictionary ?? new PDFDictionary());
                }
                return _info;
            }
        }

        public PageCollection Pages {
            get {
                if (_pages == null) {
                    _pages = new PageCollection();
                    PDFDictionary root = Get("Pages") as PDFDictionary;
                    if (root != null) {
                        AddPages(root, null, null, null, new HashSet<PDFDictionary>());
                    }
                }
                return _pages;
            }
        }

        private void AddPages(PDFDictionary node, PDFOriginalObject mediaBox, PDFOriginalObject rotate, PDFOriginalObject resources, HashSet<PDFDictionary> seen) {
            if (!seen.Add(node)) {
                return;
            }
            mediaBox = node["MediaBox"] ?? mediaBox;
            rotate = node["Rotate"] ?? rotate;
            resources = node["Resources"] ?? resources;
            PDFArray kids = File.Resolve(node["Kids"]) as PDFArray;
            if (kids == null) {
                _pages.Add(new PDFPage(File, node, mediaBox, rotate, resources));
                return;
            }
            foreach (PDFOriginalObject kid in kids.Items) {
                PDFDictionary child = File.Resolve(kid) as PDFDictionary;
                if (child != null) {
                    AddPages(child, mediaBox, rotate, resources, seen);
                }
            }
        }

        public PageLayoutTypes PageLayout {
            get {
                if (_pageLayout.HasValue) {
                    return _pageLayout.Value;
                }
                string name = File.GetName(Dictionary["PageLayout"]);
                PageLayoutTypes value;
                return name != null && Enum.TryParse(name, out value) ? value : PageLayoutTypes.SinglePage;
            }
            set { _pageLayout = value; }
        }

        public PageModeTypes PageMode {
            get {
                if (_pageMode.HasValue) {
                    return _pageMode.Value;
                }
                string name = File.GetName(Dictionary["PageMode"]);
                PageModeTypes value;
                return name != null && Enum.TryParse(name, out value) ? value : PageModeTypes.UseNone;
            }
            set { _pageMode = value; }
        }
    }

    /// <summary>
    /// The document information dictionary. Values set here are kept in memory only.
    /// </summary>
    public sealed class DocumentInfo : PDFObjectWrapper {
        internal DocumentInfo(PDFFile file, PDFDictionary info) : base(file, info) { }

        private string GetText(string key) {
            PDFString value = Get(key) as PDFString;
            return value == null ? null : (string)value.Value;
        }

        private void SetText(string key, string value) {
            Dictionary[key] = value == null ? null : new PDFString(PDFEncoding.Encode(value));
        }

        /// <summary>
        /// Dates are read and written through PDFDate.
        /// </summary>
        private DateTime? GetDate(string key) {
            PDFString value = Get(key) as PDFString;
            if (value == null) {
                return null;
            }
            PDFDate date = new PDFDate();
            date.RawValue = value.RawValue;
            return (DateTime)date.Value;
        }

        private void SetDate(string key, DateTime? value) {
            Dictionary[key] = PDFDate.Get(value);
        }

        public string Title { get { return GetText("Title"); } set { SetText("Title", value); } }
        public string Author { get { return GetText("Author"); } set { SetText("Author", value); } }
        public string Subject { get { return GetText("Subject"); } set { SetText("Subject", value); } }
        public string Keywords { get { return GetText("Keywords"); } set { SetText("Keywords", value); } }
        public string Creator { get { return GetText("Creator"); } set { SetText("Creator", value); } }
        public string Producer { get { return GetText("Producer"); } set { SetText("Producer", value); } }
        public string Font { get { return GetText("Font"); } set { SetText("Font", value); } }
        public DateTime? CreationDate { get { return GetDate("CreationDate"); } set { SetDate("CreationDate", value); } }
        public DateTime? ModificationDate { get { return GetDate("ModDate"); } set { SetDate("ModDate", value); } }
    }

    public sealed class PageCollection : IEnumerable<PDFPage> {
        private readonly List<PDFPage> _pages = new List<PDFPage>();

        internal void Add(PDFPage page) { _pages.Add(page); }

        public int Count { get { return _pages.Count; } }

        public PDFPage this[int index] { get { return _pages[index]; } }

        public IEnumerator<PDFPage> GetEnumerator() { return _pages.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return _pages.GetEnumerator(); }
    }

    /// <summary>
    /// One leaf of the page tree, with the media box, rotation and resources it inherits.
    /// </summary>
    public sealed class PDFPage : PDFObjectWrapper {
        private readonly PDFOriginalObject _mediaBox;
        private readonly PDFOriginalObject _rotate;
        private readonly PDFOriginalObject _resources;

        internal PDFPage(PDFFile file, PDFDictionary page, PDFOriginalObject mediaBox, PDFOriginalObject rotate, PDFOriginalObject resources)
            : base(file, page) {
            _mediaBox = mediaBox;
            _rotate = rotate;
            _resources = resources;
        }

        /// <summary>
        /// The media box in points, turned by the page rotation.
        /// </summary>
        public SizeF Size {
            get {
                PDFArray box = File.Resolve(_mediaBox) as PDFArray;
                if (box == null || box.Items.Count < 4) {
                    return new SizeF(612, 792);
                }
                float[] values = new float[4];
                for (int i = 0; i < 4; i++) {
                    IPDFNumber number = File.Resolve(box.Items[i]) as IPDFNumber;
                    values[i] = number == null ? 0 : number.FloatValue;
                }
                SizeF size = new SizeF(Math.Abs(values[2] - values[0]), Math.Abs(values[3] - values[1]));
                int rotation = ((File.GetInt(_rotate, 0) % 360) + 360) % 360;
                return rotation == 90 || rotation == 270 ? new SizeF(size.Height, size.Width) : size;
            }
        }

        public OrientationTypes Orientation {
            get {
                SizeF size = Size;
                return size.Width > size.Height ? OrientationTypes.Landscape : OrientationTypes.Portrait;
            }
        }

        /// <summary>
        /// The first font of the page's resources, or null when the page names none.
        /// </summary>
        public PDFFont BaseFont {
            get {
                PDFDictionary resources = File.Resolve(_resources) as PDFDictionary;
                PDFDictionary fonts = resources == null ? null : File.Resolve(resources["Font"]) as PDFDictionary;
                if (fonts == null) {
                    return null;
                }
                foreach (PDFOriginalObject font in fonts.Items.Values) {
                    PDFDictionary dictionary = File.Resolve(font) as PDFDictionary;
                    if (dictionary != null) {
                        return new PDFFont(File, dictionary);
                    }
                }
                return null;
            }
        }

        public string FontName {
            get {
                PDFFont font = BaseFont;
                return font == null ? string.Empty : font.Name;
            }
        }
    }

    public sealed class PDFFont : PDFObjectWrapper {
        internal PDFFont(PDFFile file, PDFDictionary font) : base(file, font) { }

        /// <summary>
        /// The /BaseFont name as the file writes it.
        /// </summary>
        public string Name {
            get { return File.GetName(Dictionary["BaseFont"]) ?? string.Empty; }
        }

        /// <summary>
        /// The base font name without a subset tag ("ABCDEF+") and without a style suffix
        /// (",Bold"), as the font is named on a system.
        /// </summary>
        public string SystemFontName {
            get {
                string name = Regex.Replace(Name, "^[A-Z]{6}\\+", string.Empty);
                int comma = name.IndexOf(',');
                return comma < 0 ? name : name.Substring(0, comma);
            }
        }
    }
}
