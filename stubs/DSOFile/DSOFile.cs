// Stand-in for the DSOFile COM library (document properties of Office files). It reads the summary, document
// summary and custom properties of real files: OLE compound files (.doc, .xls, .ppt, .msg, …) through OpenMcdf
// and the property-set streams in them, Office Open XML packages (.docx, .xlsx, .pptx, …) through
// DocumentFormat.OpenXml; any other file opens with empty property sets. Saving writes back the properties of Open
// XML packages; OLE property sets are read-only here (Save throws NotSupportedException for them).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using DocumentFormat.OpenXml.Packaging;
using OpenMcdf;

namespace DSOFile
{
    public class OleDocumentPropertiesClass : OleDocumentProperties
    {
        private static readonly Guid SummaryFormatId = new Guid("F29F85E0-4FF9-1068-AB91-08002B27B3D9");
        private static readonly Guid DocumentSummaryFormatId = new Guid("D5CDD502-2E9C-101B-9397-08002B2CF9AE");
        private static readonly Guid UserDefinedFormatId = new Guid("D5CDD505-2E9C-101B-9397-08002B2CF9AE");
        private static readonly XNamespace CustomNs = "http://schemas.openxmlformats.org/officeDocument/2006/custom-properties";
        private static readonly XNamespace VtNs = "http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes";
        private static readonly XNamespace AppNs = "http://schemas.openxmlformats.org/officeDocument/2006/extended-properties";

        private string _fileName;
        private bool _readOnly;
        private bool _isOle;
        private bool _isOpen;
        private bool _dirty;
        private string _clsid;
        private Summary _summary;
        private CustomPropertyList _custom;

        public void Open(string sFileName, bool ReadOnly, dsoFileOpenOptions Options)
        {
            if (_isOpen)
                throw new InvalidOperationException("A document is already open.");
            if (!System.IO.File.Exists(sFileName))
                throw new FileNotFoundException("The file does not exist.", sFileName);
            _fileName = System.IO.Path.GetFullPath(sFileName);
            _readOnly = ReadOnly;
            _summary = new Summary(this);
            _custom = new CustomPropertyList(this);
            _isOle = IsCompoundFile(_fileName);
            if (_isOle)
                ReadCompoundFile();
            else if (IsPackage(_fileName))
                ReadOpenXmlPackage();
            // Any other file (plain text, images …) opens with empty property sets, as DSOFile opens it on NTFS.
            _dirty = false;
            _isOpen = true;
        }

        public void Close(bool SaveBeforeClose)
        {
            if (_isOpen && SaveBeforeClose && _dirty)
                Save();
            _isOpen = false;
            _fileName = null;
            _summary = null;
            _custom = null;
        }

        public void Save()
        {
            EnsureOpen();
            if (_readOnly)
                throw new UnauthorizedAccessException("The document was opened read-only.");
            if (_isOle)
                throw new NotSupportedException("Writing OLE property sets is not supported by this stand-in.");
            WriteOpenXmlPackage();
            _dirty = false;
        }

        public SummaryProperties SummaryProperties { get { EnsureOpen(); return _summary; } }
        public CustomProperties CustomProperties { get { EnsureOpen(); return _custom; } }
        public object Icon { get { return null; } }
        public string Name { get { EnsureOpen(); return System.IO.Path.GetFileName(_fileName); } }
        public string Path { get { EnsureOpen(); return System.IO.Path.GetDirectoryName(_fileName) + System.IO.Path.DirectorySeparatorChar; } }
        public bool IsReadOnly { get { EnsureOpen(); return _readOnly; } }
        public bool IsDirty { get { EnsureOpen(); return _dirty; } }
        public bool IsOleFile { get { EnsureOpen(); return _isOle; } }
        public string CLSID { get { EnsureOpen(); return _clsid; } }
        public string ProgID { get { return null; } }
        public string OleDocumentFormat { get { return null; } }
        public string OleDocumentType { get { return null; } }

        internal void MarkDirty()
        {
            _dirty = true;
        }

        private void EnsureOpen()
        {
            if (!_isOpen)
                throw new InvalidOperationException("No document is open.");
        }

        private static bool IsCompoundFile(string fileName)
        {
            byte[] signature = { 0xD0, 0xCF, 0x11, 0xE0, 0xA1, 0xB1, 0x1A, 0xE1 };
            using (var stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                var header = new byte[8];
                return stream.Read(header, 0, 8) == 8 && header.SequenceEqual(signature);
            }
        }

        private static bool IsPackage(string fileName)
        {
            using (var stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                var header = new byte[4];
                return stream.Read(header, 0, 4) == 4 && header.SequenceEqual(new byte[] { 0x50, 0x4B, 0x03, 0x04 });
            }
        }

        #region OLE property sets

        private void ReadCompoundFile()
        {
            using (var stream = new FileStream(_fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (var root = RootStorage.Open(stream, StorageModeFlags.LeaveOpen))
            {
                _clsid = root.EntryInfo.CLSID == Guid.Empty ? null : root.EntryInfo.CLSID.ToString("B").ToUpperInvariant();
                foreach (var section in ReadPropertySet(root, "\u0005SummaryInformation"))
                {
                    if (section.FormatId == SummaryFormatId)
                        _summary.LoadSummaryInformation(section.Values);
                }
                foreach (var section in ReadPropertySet(root, "\u0005DocumentSummaryInformation"))
                {
                    if (section.FormatId == DocumentSummaryFormatId)
                        _summary.LoadDocumentSummaryInformation(section.Values);
                    else if (section.FormatId == UserDefinedFormatId)
                    {
                        foreach (var pair in section.Names)
                        {
                            object value;
                            if (section.Values.TryGetValue(pair.Key, out value))
                                _custom.Load(pair.Value, value);
                        }
                    }
                }
            }
        }

        private sealed class PropertySection
        {
            public Guid FormatId;
            public readonly Dictionary<uint, object> Values = new Dictionary<uint, object>();
            public readonly SortedDictionary<uint, string> Names = new SortedDictionary<uint, string>();
        }

        private static List<PropertySection> ReadPropertySet(RootStorage root, string streamName)
        {
            var sections = new List<PropertySection>();
            if (!root.EnumerateEntries().Any(e => e.Name == streamName))
                return sections;
            byte[] data;
            using (var stream = root.OpenStream(streamName))
            using (var buffer = new MemoryStream())
            {
                stream.CopyTo(buffer);
                data = buffer.ToArray();
            }
            if (data.Length < 28)
                return sections;
            int sectionCount = BitConverter.ToInt32(data, 24);
            for (int s = 0; s < sectionCount && 28 + s * 20 + 20 <= data.Length; s++)
            {
                var formatId = new Guid(data.Skip(28 + s * 20).Take(16).ToArray());
                int sectionOffset = BitConverter.ToInt32(data, 28 + s * 20 + 16);
                sections.Add(ReadSection(data, sectionOffset, formatId));
            }
            return sections;
        }

        private static PropertySection ReadSection(byte[] data, int offset, Guid formatId)
        {
            var section = new PropertySection { FormatId = formatId };
            int count = BitConverter.ToInt32(data, offset + 4);
            var entries = new List<KeyValuePair<uint, int>>();
            for (int i = 0; i < count; i++)
                entries.Add(new KeyValuePair<uint, int>(BitConverter.ToUInt32(data, offset + 8 + i * 8), BitConverter.ToInt32(data, offset + 12 + i * 8)));
            int codePage = 1252;
            foreach (var entry in entries.Where(e => e.Key == 1))
                codePage = (ushort)BitConverter.ToInt16(data, offset + entry.Value + 4);
            foreach (var entry in entries)
            {
                int position = offset + entry.Value;
                if (entry.Key == 0)
                    ReadDictionary(data, position, codePage, section.Names);
                else if (entry.Key != 1)
                {
                    object value;
                    if (TryReadValue(data, position, codePage, out value))
                        section.Values[entry.Key] = value;
                }
            }
            return section;
        }

        private static void ReadDictionary(byte[] data, int position, int codePage, IDictionary<uint, string> names)
        {
            int count = BitConverter.ToInt32(data, position);
            position += 4;
            for (int i = 0; i < count; i++)
            {
                uint id = BitConverter.ToUInt32(data, position);
                int length = BitConverter.ToInt32(data, position + 4);
                position += 8;
                if (codePage == 1200)
                {
                    names[id] = Encoding.Unicode.GetString(data, position, length * 2).TrimEnd('\0');
                    position += length * 2;
                    position += (4 - position % 4) % 4;
                }
                else
                {
                    names[id] = GetEncoding(codePage).GetString(data, position, length).TrimEnd('\0');
                    position += length;
                }
            }
        }

        private static bool TryReadValue(byte[] data, int position, int codePage, out object value)
        {
            ushort type = BitConverter.ToUInt16(data, position);
            position += 4;
            switch (type)
            {
                case 2: value = (int)BitConverter.ToInt16(data, position); return true;               // VT_I2
                case 3: case 22: value = BitConverter.ToInt32(data, position); return true;           // VT_I4, VT_INT
                case 19: case 23: value = (int)BitConverter.ToUInt32(data, position); return true;    // VT_UI4, VT_UINT
                case 4: value = (double)BitConverter.ToSingle(data, position); return true;           // VT_R4
                case 5: value = BitConverter.ToDouble(data, position); return true;                   // VT_R8
                case 7: value = DateTime.FromOADate(BitConverter.ToDouble(data, position)); return true; // VT_DATE
                case 11: value = BitConverter.ToInt16(data, position) != 0; return true;              // VT_BOOL
                case 30:                                                                              // VT_LPSTR
                    {
                        int length = BitConverter.ToInt32(data, position);
                        value = codePage == 1200
                            ? Encoding.Unicode.GetString(data, position + 4, length).TrimEnd('\0')
                            : GetEncoding(codePage).GetString(data, position + 4, length).TrimEnd('\0');
                        return true;
                    }
                case 31:                                                                              // VT_LPWSTR
                    {
                        int length = BitConverter.ToInt32(data, position);
                        value = Encoding.Unicode.GetString(data, position + 4, length * 2).TrimEnd('\0');
                        return true;
                    }
                case 64:                                                                              // VT_FILETIME
                    {
                        long ticks = BitConverter.ToInt64(data, position);
                        value = ticks;
                        return true;
                    }
                case 71:                                                                              // VT_CF
                    {
                        int length = BitConverter.ToInt32(data, position);
                        value = data.Skip(position + 4).Take(length).ToArray();
                        return true;
                    }
                default:
                    value = null;
                    return false;
            }
        }

        private static Encoding GetEncoding(int codePage)
        {
            try
            {
                return Encoding.GetEncoding(codePage);
            }
            catch (Exception)
            {
                return Encoding.Default;
            }
        }

        #endregion

        #region Open XML packages

        private OpenXmlPackage OpenPackage(bool editable)
        {
            string extension = System.IO.Path.GetExtension(_fileName).ToLowerInvariant();
            if (extension.StartsWith(".xl"))
                return SpreadsheetDocument.Open(_fileName, editable);
            if (extension.StartsWith(".pp") || extension.StartsWith(".po"))
                return PresentationDocument.Open(_fileName, editable);
            return WordprocessingDocument.Open(_fileName, editable);
        }

        private static OpenXmlPart FindPart(OpenXmlPackage package, string relationshipType)
        {
            return package.Parts.Where(p => p.OpenXmlPart.RelationshipType == relationshipType).Select(p => p.OpenXmlPart).FirstOrDefault();
        }

        private static XDocument LoadPart(OpenXmlPart part)
        {
            if (part == null)
                return null;
            using (var stream = part.GetStream(FileMode.Open, FileAccess.Read))
                return XDocument.Load(stream);
        }

        private void ReadOpenXmlPackage()
        {
            using (var package = OpenPackage(false))
            {
                var core = package.PackageProperties;
                _summary.LoadCore(core.Title, core.Subject, core.Creator, core.Keywords, core.Description, core.LastModifiedBy,
                    core.Revision, core.Created, core.Modified, core.LastPrinted, core.Category);
                var app = LoadPart(package.Parts.Select(p => p.OpenXmlPart).OfType<ExtendedFilePropertiesPart>().FirstOrDefault());
                if (app != null)
                    _summary.LoadExtended(app.Root.Elements().ToDictionary(e => e.Name.LocalName, e => e.Value));
                var custom = LoadPart(package.Parts.Select(p => p.OpenXmlPart).OfType<CustomFilePropertiesPart>().FirstOrDefault());
                if (custom != null)
                {
                    foreach (var property in custom.Root.Elements(CustomNs + "property"))
                    {
                        var valueElement = property.Elements().FirstOrDefault();
                        if (valueElement != null)
                            _custom.Load((string)property.Attribute("name"), ParseVariant(valueElement));
                    }
                }
            }
        }

        private static object ParseVariant(XElement element)
        {
            string text = element.Value;
            switch (element.Name.LocalName)
            {
                case "i1": case "i2": case "i4": case "int": case "ui1": case "ui2": case "ui4": case "uint":
                    return int.Parse(text, CultureInfo.InvariantCulture);
                case "i8": case "ui8": case "r4": case "r8": case "decimal":
                    return double.Parse(text, CultureInfo.InvariantCulture);
                case "bool":
                    return text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase);
                case "filetime": case "date":
                    return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal);
                default:
                    return text;
            }
        }

        private void WriteOpenXmlPackage()
        {
            using (var package = OpenPackage(true))
            {
                var core = package.PackageProperties;
                core.Title = _summary.Title;
                core.Subject = _summary.Subject;
                core.Creator = _summary.Author;
                core.Keywords = _summary.Keywords;
                core.Description = _summary.Comments;
                core.LastModifiedBy = _summary.LastSavedBy;
                core.Category = _summary.Category;

                var root = new XElement(CustomNs + "Properties", new XAttribute(XNamespace.Xmlns + "vt", VtNs));
                int pid = 2;
                foreach (CustomProperty property in _custom)
                {
                    object value = property.get_Value();
                    XElement valueElement;
                    switch (property.Type)
                    {
                        case dsoFilePropertyType.dsoPropertyTypeLong: valueElement = new XElement(VtNs + "i4", Convert.ToInt32(value, CultureInfo.InvariantCulture)); break;
                        case dsoFilePropertyType.dsoPropertyTypeDouble: valueElement = new XElement(VtNs + "r8", Convert.ToDouble(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)); break;
                        case dsoFilePropertyType.dsoPropertyTypeBool: valueElement = new XElement(VtNs + "bool", (bool)value ? "true" : "false"); break;
                        case dsoFilePropertyType.dsoPropertyTypeDate: valueElement = new XElement(VtNs + "filetime", ((DateTime)value).ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture)); break;
                        default: valueElement = new XElement(VtNs + "lpwstr", Convert.ToString(value, CultureInfo.InvariantCulture)); break;
                    }
                    root.Add(new XElement(CustomNs + "property",
                        new XAttribute("fmtid", "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"),
                        new XAttribute("pid", pid++),
                        new XAttribute("name", property.Name),
                        valueElement));
                }

                OpenXmlPart customPart = package.Parts.Select(p => p.OpenXmlPart).OfType<CustomFilePropertiesPart>().FirstOrDefault();
                if (customPart == null)
                {
                    if (_custom.Count == 0)
                        return;
                    var word = package as WordprocessingDocument;
                    var sheet = package as SpreadsheetDocument;
                    var slides = package as PresentationDocument;
                    customPart = word != null ? (OpenXmlPart)word.AddCustomFilePropertiesPart()
                        : sheet != null ? (OpenXmlPart)sheet.AddCustomFilePropertiesPart()
                        : slides.AddCustomFilePropertiesPart();
                }
                using (var stream = customPart.GetStream(FileMode.Create, FileAccess.Write))
                    new XDocument(root).Save(stream);
            }
        }

        #endregion

        /// <summary>
        /// The summary and document summary properties of the open file.
        /// </summary>
        private sealed class Summary : SummaryProperties
        {
            private readonly OleDocumentPropertiesClass _owner;
            private string _title, _subject, _author, _keywords, _comments, _lastSavedBy, _category, _manager, _company;

            public Summary(OleDocumentPropertiesClass owner)
            {
                _owner = owner;
            }

            internal void LoadSummaryInformation(IDictionary<uint, object> values)
            {
                _title = Text(values, 2);
                _subject = Text(values, 3);
                _author = Text(values, 4);
                _keywords = Text(values, 5);
                _comments = Text(values, 6);
                Template = Text(values, 7);
                _lastSavedBy = Text(values, 8);
                RevisionNumber = Text(values, 9);
                object editTime;
                if (values.TryGetValue(10, out editTime) && editTime is long)
                    TotalEditTime = (int)TimeSpan.FromTicks((long)editTime).TotalMinutes;
                DateLastPrinted = Date(values, 11);
                DateCreated = Date(values, 12);
                DateLastSaved = Date(values, 13);
                PageCount = Number(values, 14);
                WordCount = Number(values, 15);
                CharacterCount = Number(values, 16);
                object thumbnail;
                if (values.TryGetValue(17, out thumbnail))
                    Thumbnail = thumbnail;
                ApplicationName = Text(values, 18);
                DocumentSecurity = Number(values, 19);
            }

            internal void LoadDocumentSummaryInformation(IDictionary<uint, object> values)
            {
                _category = Text(values, 2);
                PresentationFormat = Text(values, 3);
                ByteCount = Number(values, 4);
                LineCount = Number(values, 5);
                ParagraphCount = Number(values, 6);
                SlideCount = Number(values, 7);
                NoteCount = Number(values, 8);
                HiddenSlideCount = Number(values, 9);
                MultimediaClipCount = Number(values, 10);
                _manager = Text(values, 14);
                _company = Text(values, 15);
                CharacterCountWithSpaces = Number(values, 17);
                object shared;
                if (values.TryGetValue(19, out shared) && shared is bool)
                    SharedDocument = (bool)shared;
                object version;
                if (values.TryGetValue(23, out version) && version is int)
                    Version = ((int)version >> 16) + "." + ((int)version & 0xFFFF);
                object signature;
                if (values.TryGetValue(24, out signature))
                    DigitalSignature = signature;
            }

            internal void LoadCore(string title, string subject, string creator, string keywords, string description, string lastModifiedBy,
                string revision, DateTime? created, DateTime? modified, DateTime? lastPrinted, string category)
            {
                _title = title;
                _subject = subject;
                _author = creator;
                _keywords = keywords;
                _comments = description;
                _lastSavedBy = lastModifiedBy;
                RevisionNumber = revision;
                DateCreated = created.HasValue ? (object)created.Value.ToLocalTime() : null;
                DateLastSaved = modified.HasValue ? (object)modified.Value.ToLocalTime() : null;
                DateLastPrinted = lastPrinted.HasValue ? (object)lastPrinted.Value.ToLocalTime() : null;
                _category = category;
            }

            internal void LoadExtended(IDictionary<string, string> values)
            {
                Func<string, int> number = name =>
                {
                    string text;
                    int result;
                    return values.TryGetValue(name, out text) && int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out result) ? result : 0;
                };
                Func<string, string> text2 = name =>
                {
                    string text;
                    return values.TryGetValue(name, out text) ? text : null;
                };
                Template = text2("Template");
                TotalEditTime = number("TotalTime");
                PageCount = number("Pages");
                WordCount = number("Words");
                CharacterCount = number("Characters");
                ApplicationName = text2("Application");
                DocumentSecurity = number("DocSecurity");
                PresentationFormat = text2("PresentationFormat");
                LineCount = number("Lines");
                ParagraphCount = number("Paragraphs");
                SlideCount = number("Slides");
                NoteCount = number("Notes");
                HiddenSlideCount = number("HiddenSlides");
                MultimediaClipCount = number("MMClips");
                _manager = text2("Manager");
                _company = text2("Company");
                CharacterCountWithSpaces = number("CharactersWithSpaces");
                SharedDocument = string.Equals(text2("SharedDoc"), "true", StringComparison.OrdinalIgnoreCase);
                Version = text2("AppVersion");
            }

            private static string Text(IDictionary<uint, object> values, uint id)
            {
                object value;
                return values.TryGetValue(id, out value) ? value as string : null;
            }

            private static int Number(IDictionary<uint, object> values, uint id)
            {
                object value;
                return values.TryGetValue(id, out value) && value is int ? (int)value : 0;
            }

            private static object Date(IDictionary<uint, object> values, uint id)
            {
                object value;
                if (!values.TryGetValue(id, out value) || !(value is long) || (long)value == 0)
                    return null;
                return DateTime.FromFileTimeUtc((long)value).ToLocalTime();
            }

            private string Set(string value)
            {
                _owner.MarkDirty();
                return value;
            }

            public string Title { get { return _title; } set { _title = Set(value); } }
            public string Subject { get { return _subject; } set { _subject = Set(value); } }
            public string Author { get { return _author; } set { _author = Set(value); } }
            public string Keywords { get { return _keywords; } set { _keywords = Set(value); } }
            public string Comments { get { return _comments; } set { _comments = Set(value); } }
            public string Template { get; private set; }
            public string LastSavedBy { get { return _lastSavedBy; } set { _lastSavedBy = Set(value); } }
            public string RevisionNumber { get; private set; }
            public int TotalEditTime { get; private set; }
            public object DateLastPrinted { get; private set; }
            public object DateCreated { get; private set; }
            public object DateLastSaved { get; private set; }
            public int PageCount { get; private set; }
            public int WordCount { get; private set; }
            public int CharacterCount { get; private set; }
            public object Thumbnail { get; private set; }
            public string ApplicationName { get; private set; }
            public int DocumentSecurity { get; private set; }
            public string Category { get { return _category; } set { _category = Set(value); } }
            public string PresentationFormat { get; private set; }
            public int ByteCount { get; private set; }
            public int LineCount { get; private set; }
            public int ParagraphCount { get; private set; }
            public int SlideCount { get; private set; }
            public int NoteCount { get; private set; }
            public int HiddenSlideCount { get; private set; }
            public int MultimediaClipCount { get; private set; }
            public string Manager { get { return _manager; } set { _manager = Set(value); } }
            public string Company { get { return _company; } set { _company = Set(value); } }
            public int CharacterCountWithSpaces { get; private set; }
            public bool SharedDocument { get; private set; }
            public string Version { get; private set; }
            public object DigitalSignature { get; private set; }
        }

        /// <summary>
        /// The custom (user-defined) properties of the open file, by name without regard to case.
        /// </summary>
        private sealed class CustomPropertyList : CustomProperties
        {
            private readonly OleDocumentPropertiesClass _owner;
            private readonly List<Entry> _items = new List<Entry>();

            public CustomPropertyList(OleDocumentPropertiesClass owner)
            {
                _owner = owner;
            }

            internal void Load(string name, object value)
            {
                if (name != null && value != null)
                    _items.Add(new Entry(this, name, value));
            }

            public CustomProperty Add(string sPropName, ref object Value)
            {
                if (Find(sPropName) != null)
                    throw new ArgumentException("A custom property of this name exists.", "sPropName");
                var item = new Entry(this, sPropName, Value);
                _items.Add(item);
                _owner.MarkDirty();
                return item;
            }

            public int Count { get { return _items.Count; } }

            public CustomProperty this[object Index]
            {
                get
                {
                    if (Index is int)
                        return _items[(int)Index - 1];
                    var item = Find(Convert.ToString(Index, CultureInfo.InvariantCulture));
                    if (item == null)
                        throw new ArgumentException("The custom property does not exist.", "Index");
                    return item;
                }
            }

            public IEnumerator GetEnumerator()
            {
                return _items.ToList().GetEnumerator();
            }

            private Entry Find(string name)
            {
                return _items.FirstOrDefault(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
            }

            private sealed class Entry : CustomProperty
            {
                private readonly CustomPropertyList _list;
                private object _value;

                public Entry(CustomPropertyList list, string name, object value)
                {
                    _list = list;
                    Name = name;
                    _value = value;
                }

                public string Name { get; private set; }

                public dsoFilePropertyType Type
                {
                    get
                    {
                        if (_value is string) return dsoFilePropertyType.dsoPropertyTypeString;
                        if (_value is int || _value is short || _value is long) return dsoFilePropertyType.dsoPropertyTypeLong;
                        if (_value is double || _value is float || _value is decimal) return dsoFilePropertyType.dsoPropertyTypeDouble;
                        if (_value is bool) return dsoFilePropertyType.dsoPropertyTypeBool;
                        if (_value is DateTime) return dsoFilePropertyType.dsoPropertyTypeDate;
                        return dsoFilePropertyType.dsoPropertyTypeUnknown;
                    }
                }

                public object get_Value()
                {
                    return _value;
                }

                public void set_Value(ref object pvValue)
                {
                    _value = pvValue;
                    _list._owner.MarkDirty();
                }

                public void Remove()
                {
                    _list._items.Remove(this);
                    _list._owner.MarkDirty();
                }
            }
        }
    }
}
