/*
 * Assembles a report made of one header element and a list of rows. Each row is identified by a
 * key string and holds numeric counters stored as text. InitElements creates the root, header and
 * list, and must run first. SetHeaderAttributes fills the header and UpdateAttribute adjusts it.
 * IncrementValue and ApplyRowValues create rows on demand, then add to one counter or to the
 * height, width and depth counters. Save, called once at the end, attaches the header and then the
 * rows under the root and writes the file at FilePath.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Export.Data;

namespace App.Importing
{
    /// <summary>
    /// Builds an XML report with a header element and keyed row elements.
    /// </summary>
    internal class XmlReport : IDisposable
    {
        #region Instance Variables
        /// <summary>
        /// Read through FilePath by Save.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Kept apart from the root until Save, so its attributes can still be changed up to that
        /// point.
        /// </summary>
        private XElement _ReportElement;
        /// <summary>
        /// Rows in creation order, which is also the order they are written in. The list is exposed
        /// live through Rows.
        /// </summary>
        private List<XElement> _XElementList;
        /// <summary>
        /// Root element that receives the header and rows only in Save.
        /// </summary>
        private XElement _DataTableElement;
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes the root, header and row elements.
        /// </summary>
        internal void InitElements()
        {
            // Calling this again discards the header values and every row.
            _DataTableElement = new XElement(ImportMessages.DataTable);
            _ReportElement = new XElement(ImportMessages.ReportElement);
            _XElementList = new List<XElement>();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Sets the summary attributes of the header element.
        /// </summary>
        internal void SetHeaderAttributes(bool success, int totalCount, string source, string target, bool option, string start, string end, string title)
        {
            // Each call overwrites all eight attributes. The bool and int values are stored as
            // their ToString text, for example True, False or 42.
            _ReportElement.SetAttributeValue(ImportMessages.TitleAttribute, title);
            _ReportElement.SetAttributeValue(ImportMessages.StartAttribute, start);
            _ReportElement.SetAttributeValue(ImportMessages.EndAttribute, end);
            _ReportElement.SetAttributeValue(ImportMessages.OptionAttribute, option.ToString());
            _ReportElement.SetAttributeValue(ImportMessages.TargetAttribute, target);
            _ReportElement.SetAttributeValue(ImportMessages.SourceAttribute, source);
            _ReportElement.SetAttributeValue(ImportMessages.TotalCountAttribute, totalCount.ToString());
            _ReportElement.SetAttributeValue(ImportMessages.SuccessAttribute, success.ToString());
        }

        /// <summary>
        /// Updates the value of an existing header attribute.
        /// </summary>
        internal void UpdateAttribute(string name, string value)
        {
            if (_ReportElement != null)
            {
                // Only an existing attribute is changed. The string converts to an XName with no
                // namespace, and a name not yet set, for example before SetHeaderAttributes, is
                // ignored rather than added.
                IEnumerable<XAttribute> _matches = _ReportElement.Attributes().Where(attribute => attribute.Name == name);
                if (_matches.Count() > 0)
                {
                    _matches.First().Value = value;
                }
            }
        }

        /// <summary>
        /// Increments a counter of the row with the given key, creating the row when missing.
        /// </summary>
        internal void IncrementValue(string key, string attributeName, double amount = 0d, double secondAmount = 0d)
        {
            try
            {
                if (_XElementList != null)
                {
                    // Keys are compared ordinally and case-sensitively. A row without a Key
                    // attribute makes this throw, and the empty catch below swallows the exception
                    // with nothing counted.
                    IEnumerable<XElement> _matches = _XElementList.Where(row => string.Equals(row.Attribute(ImportMessages.KeyAttribute).Value, key));
                    // An unknown key creates a row, which CreateRowElement also appends to the
                    // list. This happens even when attributeName then turns out not to exist on
                    // the row.
                    XElement _row = _matches.Count() > 0 ? _matches.First() : CreateRowElement(key);
                    if (_row.Attribute(attributeName) != null)
                    {
                        // Values are parsed and written with the current culture, so the stored
                        // text round-trips only while the culture stays the same.
                        double _value = double.Parse(_row.Attribute(attributeName).Value);
                        // Only the Amount counter adds amount, and every other attribute goes up
                        // by exactly one no matter what amount is passed. For example, FirstCount
                        // 2 becomes 3, and Amount 1.5 with amount 2 becomes 3.5.
                        if (string.Equals(attributeName, ImportMessages.AmountAttribute, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _value += amount;
                        }
                        else
                        {
                            _value++;
                        }
                        _row.SetAttributeValue(attributeName, _value.ToString());
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Creates a row element with zeroed counters and adds it to the rows.
        /// </summary>
        internal XElement CreateRowElement(string key)
        {
            XElement _row = null;
            try
            {
                // Key is the first attribute, which HasRow relies on. All counters start at the
                // ZeroValue constant, so IncrementValue and AddToAttribute must be able to parse
                // that value as a double.
                _row = new XElement(ImportMessages.RowElement,
                    new XAttribute(ImportMessages.KeyAttribute, key),
                    new XAttribute(ImportMessages.HeightAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.WidthAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.DepthAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.FirstCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.SecondCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.ThirdCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.FourthCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.FifthCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.SixthCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.AmountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.SeventhCountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.TypeAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.EighthCountAttribute, ImportMessages.ZeroValue));
                // If InitElements has not run, the list is null and Add throws. The error is
                // swallowed, and the row is returned without being stored.
                _XElementList.Add(_row);
            }
            catch
            {
            }
            return _row;
        }

        /// <summary>
        /// Adds the metrics to the row with the given key, creating the row when missing.
        /// </summary>
        internal void ApplyRowValues(string key, Metrics metrics)
        {
            try
            {
                if (_XElementList != null)
                {
                    IEnumerable<XElement> _matches = _XElementList.Where(row => string.Equals(row.Attribute(ImportMessages.KeyAttribute).Value, key));
                    // Same lookup as IncrementValue: an ordinal key match, with a new row created
                    // and stored when none is found.
                    XElement _row = _matches.Count() > 0 ? _matches.First() : CreateRowElement(key);
                    AddMetrics(_row, metrics);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Writes the header and rows to the file path.
        /// </summary>
        internal void Save()
        {
            // The header goes in first, then the rows in list order. There is no try here, so a
            // missing InitElements call or a bad path throws to the caller.
            _DataTableElement.Add(_ReportElement);
            foreach (XElement _row in _XElementList)
            {
                _DataTableElement.Add(_row);
            }
            _DataTableElement.Save(FilePath);
        }

        /// <summary>
        /// Checks whether a row with the given key exists.
        /// </summary>
        internal bool HasRow(string key)
        {
            bool _found = false;
            try
            {
                if (_XElementList != null)
                {
                    // Matches on each row's first attribute rather than on Key by name, which for
                    // rows from CreateRowElement is the Key attribute. Any error, such as a row
                    // with no attributes, is swallowed and reported as not found.
                    if (_XElementList.Where(row => string.Equals(row.FirstAttribute.Value, key)).Count() > 0)
                    {
                        _found = true;
                    }
                }
            }
            catch
            {
            }
            return _found;
        }

        /// <summary>
        /// Adds the metrics' Height, Width and Depth to the row counters of the same names.
        /// </summary>
        private void AddMetrics(XElement row, Metrics metrics)
        {
            AddToAttribute(row, ImportMessages.HeightAttribute, metrics.Height);
            AddToAttribute(row, ImportMessages.WidthAttribute, metrics.Width);
            AddToAttribute(row, ImportMessages.DepthAttribute, metrics.Depth);
        }

        private void AddToAttribute(XElement row, string attributeName, double value)
        {
            // Counters missing from the row are skipped silently.
            if (row.Attribute(attributeName) != null)
            {
                // Parses and formats with the current culture, like IncrementValue.
                double _current = double.Parse(row.Attribute(attributeName).Value);
                _current += value;
                row.SetAttributeValue(attributeName, _current.ToString());
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets the header element
        /// </summary>
        public XElement HeaderElement
        {
            // Live element, so changes made through it appear in the saved file.
            get { return _ReportElement; }
        }

        /// <summary>
        /// Gets the row elements
        /// </summary>
        public List<XElement> Rows
        {
            // Live list, so rows added or removed here change what lookups find and what Save
            // writes.
            get { return _XElementList; }
        }

        /// <summary>
        /// Gets and sets the FilePath
        /// </summary>
        public string FilePath
        {
            get { return this._filePath; }
            set { this._filePath = value; }
        }
        #endregion

        public void Dispose()
        {
            // Only suppresses finalization. No elements or file state are released.
            GC.SuppressFinalize(this);
        }
    }
}
