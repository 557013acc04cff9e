/*
 * Keeps an in-memory XML tree of records, each with primary, secondary and amount balances, and
 * moves quantities from a record's remaining balances into named counter attributes. InitDocument
 * must run first to create the root. AddRecord then appends records whose remaining values start
 * equal to their totals and whose counters start at the ZeroValue constant. Both AdjustAmount
 * overloads find a record by id, parse its current values with the invariant culture, shift the
 * amounts and write them back. Save writes the tree to the path held by OutputPath or SavePath,
 * while errors in adding and adjusting are logged rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Export.Data;

namespace App.Importing
{
    /// <summary>
    /// Builds an XML document of records with amounts that are adjusted over time.
    /// </summary>
    internal class AmountXmlBuilder : IDisposable
    {
        #region Instance Variables
        /// <summary>
        /// Target of Save. OutputPath and SavePath both read and write this one field, so setting
        /// either one changes where the document goes, and it stays empty until one of them is set.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Null until InitDocument runs. Before that, AddRecord and AdjustAmount hit an exception
        /// that their handlers log, and Save throws.
        /// </summary>
        private XElement _RootElement;
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes the root element.
        /// </summary>
        internal void InitDocument()
        {
            // Calling this again replaces the root and drops every record added so far.
            _RootElement = new XElement(ImportMessages.AmountRoot);
        }
        #endregion

        #region Methods

        /// <summary>
        /// Adds a record element with its initial amounts.
        /// </summary>
        internal void AddRecord(int recordId, string name, string type, double total, double secondaryTotal, string startValue, string endValue, double amount, string firstText, string typeValue, string lastText)
        {
            // Any exception while building the element, such as a null string argument given to an
            // XAttribute, is logged and the record is not added.
            try
            {
                // Remaining starts at total, SecondaryRemaining at secondaryTotal and
                // RemainingAmount at amount, while the used, consumed and amount counters start at
                // ZeroValue. AdjustAmount later moves values out of the remaining attributes into
                // these counters. LINQ to XML writes the doubles in culture-invariant form, which
                // matches the invariant parsing in AdjustAmount.
                XElement _record = new XElement(ImportMessages.RecordElement,
                    new XAttribute(ImportMessages.RecordIdAttribute, recordId),
                    new XAttribute(ImportMessages.RecordNameAttribute, name),
                    new XAttribute(ImportMessages.RecordTypeAttribute, type),
                    new XAttribute(ImportMessages.TotalAttribute, total),
                    new XAttribute(ImportMessages.UsedAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.ConsumedAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.RemainingAttribute, total),
                    new XAttribute(ImportMessages.SecondaryTotalAttribute, secondaryTotal),
                    new XAttribute(ImportMessages.SecondaryUsedAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.SecondaryConsumedAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.SecondaryRemainingAttribute, secondaryTotal),
                    new XAttribute(ImportMessages.AmountAttribute, amount),
                    new XAttribute(ImportMessages.RemainingAmountAttribute, amount),
                    new XAttribute(ImportMessages.ConsumedAmountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.UsedAmountAttribute, ImportMessages.ZeroValue),
                    new XAttribute(ImportMessages.StartValueAttribute, startValue),
                    new XAttribute(ImportMessages.EndValueAttribute, endValue),
                    new XAttribute(ImportMessages.FirstTextAttribute, firstText),
                    new XAttribute(ImportMessages.TypeAttribute, typeValue),
                    new XAttribute(ImportMessages.LastTextAttribute, lastText));
                // Ids are not checked for uniqueness. If two records share an id, AdjustAmount
                // only ever changes the first one in document order.
                _RootElement.Add(_record);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.AmountLogCategory, ImportMessages.AddRecordFailed, ex.Message);
            }
        }

        /// <summary>
        /// Moves an amount from the remaining value of a record to the given attribute.
        /// </summary>
        internal void AdjustAmount(int recordId, string attributeName, double amount, bool isPrimary, double secondaryAmount)
        {
            double _attributeValue = 0d;
            double _remaining = 0d;
            // Stays 0 when isPrimary is false, because the remaining amount is read only in the
            // primary branch.
            double _remainingAmount = 0d;
            double _total = 0d;
            try
            {
                // Each record id is parsed with int.Parse under the current culture. A record with
                // no id attribute or a non-integer id throws while counting, which sends the whole
                // call to the catch below before anything is written.
                IEnumerable<XElement> _matches = _RootElement.Elements().Where(record => int.Parse(record.Attribute(ImportMessages.RecordIdAttribute).Value) == recordId);
                // An unknown id is a silent no-op: nothing is changed and nothing is logged.
                if (_matches.Count() > 0)
                {
                    XElement _record = _matches.First();
                    // attributeName must name an existing numeric attribute of the record. If it
                    // is missing, reading Value throws and the call is logged with nothing
                    // written.
                    _attributeValue = double.Parse(_record.Attribute(attributeName).Value, CultureInfo.InvariantCulture);
                    // isPrimary picks which balance the amount is taken from: Remaining (together
                    // with RemainingAmount) or SecondaryRemaining.
                    if (isPrimary)
                    {
                        _remainingAmount = double.Parse(_record.Attribute(ImportMessages.RemainingAmountAttribute).Value, CultureInfo.InvariantCulture);
                        _remaining = double.Parse(_record.Attribute(ImportMessages.RemainingAttribute).Value, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        _remaining = double.Parse(_record.Attribute(ImportMessages.SecondaryRemainingAttribute).Value, CultureInfo.InvariantCulture);
                    }
                    // Example with isPrimary true: Remaining 100, Consumed 0, RemainingAmount 50
                    // and ConsumedAmount 0, with amount 30, secondaryAmount 5 and attributeName
                    // Consumed, give Remaining 70, Consumed 30, RemainingAmount 45 and
                    // ConsumedAmount 5.
                    _remaining -= amount;
                    _attributeValue += amount;
                    // When isPrimary is false this difference is never written back, so
                    // secondaryAmount does not change the record in that case.
                    _remainingAmount -= secondaryAmount;
                    if (isPrimary)
                    {
                        _record.SetAttributeValue(ImportMessages.RemainingAttribute, _remaining);
                        _record.SetAttributeValue(ImportMessages.RemainingAmountAttribute, _remainingAmount);
                        // The amount counter is chosen by name. ConsumedAmount is used when
                        // attributeName equals Consumed ignoring case, and UsedAmount is used for
                        // every other attributeName.
                        string _totalAttribute = string.Equals(attributeName, ImportMessages.ConsumedAttribute, StringComparison.InvariantCultureIgnoreCase)
                            ? ImportMessages.ConsumedAmountAttribute
                            : ImportMessages.UsedAmountAttribute;
                        // Remaining and RemainingAmount are already written at this point. If this
                        // parse fails, they keep their new values while the counters stay
                        // unchanged.
                        _total = double.Parse(_record.Attribute(_totalAttribute).Value, CultureInfo.InvariantCulture);
                        _total += secondaryAmount;
                        _record.SetAttributeValue(_totalAttribute, _total);
                    }
                    else
                    {
                        _record.SetAttributeValue(ImportMessages.SecondaryRemainingAttribute, _remaining);
                    }
                    // The target attribute is written last, after the balance it was taken from
                    // has been updated.
                    _record.SetAttributeValue(attributeName, _attributeValue);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.AmountLogCategory, ImportMessages.AdjustAmountFailed, ex.Message);
            }
        }

        /// <summary>
        /// Moves amounts from the primary and secondary remaining values of a record to the given attributes.
        /// </summary>
        internal void AdjustAmount(int recordId, string attributeName, double amount, string secondaryAttributeName, double secondaryValue, double secondaryAmount)
        {
            double _attributeValue = 0d;
            double _remaining = 0d;
            double _remainingAmount = 0d;
            double _total = 0d;
            try
            {
                // Same lookup as the other overload: every record id is parsed with
                // current-culture int.Parse, and an unknown id leaves the record untouched.
                IEnumerable<XElement> _matches = _RootElement.Elements().Where(record => int.Parse(record.Attribute(ImportMessages.RecordIdAttribute).Value) == recordId);
                if (_matches.Count() > 0)
                {
                    XElement _record = _matches.First();
                    _attributeValue = double.Parse(_record.Attribute(attributeName).Value, CultureInfo.InvariantCulture);
                    _remaining = double.Parse(_record.Attribute(ImportMessages.RemainingAttribute).Value, CultureInfo.InvariantCulture);
                    _remainingAmount = double.Parse(_record.Attribute(ImportMessages.RemainingAmountAttribute).Value, CultureInfo.InvariantCulture);
                    // Primary half: amount moves from Remaining to attributeName, and
                    // secondaryAmount moves from RemainingAmount to ConsumedAmount or UsedAmount.
                    // For example, Remaining 100, Used 0, RemainingAmount 50 and UsedAmount 0,
                    // with amount 20, secondaryAmount 4 and attributeName Used, give Remaining 80,
                    // Used 20, RemainingAmount 46 and UsedAmount 4.
                    _remaining -= amount;
                    _attributeValue += amount;
                    _remainingAmount -= secondaryAmount;
                    _record.SetAttributeValue(attributeName, _attributeValue);
                    // Same choice as the other overload: ConsumedAmount only when attributeName
                    // equals Consumed ignoring case, otherwise UsedAmount.
                    string _totalAttribute = string.Equals(attributeName, ImportMessages.ConsumedAttribute, StringComparison.InvariantCultureIgnoreCase)
                        ? ImportMessages.ConsumedAmountAttribute
                        : ImportMessages.UsedAmountAttribute;
                    _total = double.Parse(_record.Attribute(_totalAttribute).Value, CultureInfo.InvariantCulture);
                    _total += secondaryAmount;
                    _record.SetAttributeValue(_totalAttribute, _total);
                    _record.SetAttributeValue(ImportMessages.RemainingAttribute, _remaining);
                    _record.SetAttributeValue(ImportMessages.RemainingAmountAttribute, _remainingAmount);

                    // The secondary half uses secondaryValue, not secondaryAmount. For example,
                    // SecondaryRemaining 10 and secondaryValue 3 give SecondaryRemaining 7 and add
                    // 3 to secondaryAttributeName. A missing or unparseable secondary attribute
                    // throws here, after the primary half has already been written.
                    _attributeValue = double.Parse(_record.Attribute(secondaryAttributeName).Value, CultureInfo.InvariantCulture);
                    _remaining = double.Parse(_record.Attribute(ImportMessages.SecondaryRemainingAttribute).Value, CultureInfo.InvariantCulture);
                    _remaining -= secondaryValue;
                    _attributeValue += secondaryValue;
                    _record.SetAttributeValue(secondaryAttributeName, _attributeValue);
                    _record.SetAttributeValue(ImportMessages.SecondaryRemainingAttribute, _remaining);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.AmountLogCategory, ImportMessages.AdjustAmountFailed, ex.Message);
            }
        }

        /// <summary>
        /// Saves the document to the file path.
        /// </summary>
        internal void Save()
        {
            // Unlike the other methods, this has no try. A null root (InitDocument not called) or
            // an empty or unusable path surfaces to the caller as an exception.
            _RootElement.Save(_filePath);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets and sets the output path
        /// </summary>
        public string OutputPath
        {
            get { return this._filePath; }
            set { this._filePath = value; }
        }

        /// <summary>
        /// Gets and sets the save path
        /// </summary>
        public string SavePath
        {
            // Same field as OutputPath, so the two properties are interchangeable.
            get { return this._filePath; }
            set { this._filePath = value; }
        }
        #endregion

        /// <summary>
        /// Holds no resources. Disposing does nothing and leaves the tree usable.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
