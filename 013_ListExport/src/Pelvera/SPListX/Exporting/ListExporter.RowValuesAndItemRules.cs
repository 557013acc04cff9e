/*
 * Decides whether a list, a folder, a list item or a file is exported by checking a one-row
 * DataTable against rule filter expressions. Each public decision method first loads the object's
 * properties into shared fields through MtVniZ, ny or helpers such as pXiaR, ZOFov and oa. Next,
 * nr writes the built-in values and ns or FillRuleRow writes the configured column values into the
 * shared pending row qFzLeZ. Last, nt adds that row to RuleConditionTable and runs
 * DataTable.Select with the rule filter, and the Satisfied or NotSatisfied outcome is combined
 * with the matching ExportIfRuleSatisfied setting. Every decision reuses qFzLeZ and the property
 * fields, so one decision's steps must finish before the next one starts; nx separately turns a
 * DateRangeEnum into start and end days.
 */
using System;
using System.Data;
using System.Xml;
using System.Web;
using System.IO;
using System.Xml.Linq;
using System.Globalization;
using System.Collections.Generic;

using Microsoft.SharePoint.Client;
using System.Security.Principal;
using System.Security.Cryptography;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Interfaces;
using Pelvera.SPListX;
using static Pelvera.SPListX.Exporting.Model.Constants;



namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// Writes the built-in properties into the pending row, creating the row if needed. It does
        /// nothing unless hd is set and RuleConditionTable exists.
        /// </summary>
        private void nr(System.DateTime created, System.DateTime modified, double size, string name, string author, string extension, string baseName, string editor, string modifiedBy, string createdBy, string baseType, string template, bool isFolder, string siteUrl, double level, string listTitle, string listUrl, string contentType, string versionLabel, string itemId)
        {
            // The two date locals stay MinValue unless the row is actually filled, and they are
            // only used to produce the date-only text columns below.
            System.DateTime createdDay = System.DateTime.MinValue;
            System.DateTime modifiedDay = System.DateTime.MinValue;
            // When hd is false or RuleConditionTable is null, nothing is written, so nt later sees
            // whatever qFzLeZ already holds, including null.
            if (hd)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        // The pending row is shared with ns, FillRuleRow and nt, and whichever of
                        // them runs first creates it. It stays detached from the table until nt
                        // adds it.
                        if (qFzLeZ == null)
                        {
                            qFzLeZ = RuleConditionTable.NewRow();
                        }
                        // Each timestamp is converted to local time and cut to its calendar day.
                        // ToShortDateString formats that day in the current culture, so the text
                        // in the date-only columns depends on the machine's regional settings,
                        // while the neighbouring columns keep the full DateTime values.
                        createdDay = created.ToLocalTime().Date;
                        modifiedDay = modified.ToLocalTime().Date;
                        qFzLeZ[bg.aax()] = createdDay.ToShortDateString();
                        qFzLeZ[bg.bew()] = created;
                        qFzLeZ[bg.Й()] = modifiedDay.ToShortDateString();
                        qFzLeZ[bg.bex()] = modified;
                        qFzLeZ[bg.Ш()] = size;
                        // Both name columns are emptied first and only one is filled below, so a
                        // reused row never keeps a stale name in the other column. Example:
                        // isFolder true with name "Docs" leaves the bg.awl() column empty and sets
                        // the bg.bey() column to "Docs".
                        qFzLeZ[bg.awl()] = string.Empty;
                        qFzLeZ[bg.bey()] = string.Empty;
                        qFzLeZ[bg.bez()] = siteUrl;
                        qFzLeZ[bg.bfa()] = level;
                        if (isFolder)
                        {
                            qFzLeZ[bg.bey()] = name;
                        }
                        else
                        {
                            qFzLeZ[bg.awl()] = name;
                        }
                        // Values are stored under whatever column name each bg accessor returns.
                        // If the table lacks one of these columns, the DataRow indexer throws
                        // ArgumentException, the catch logs it, and every assignment after it is
                        // skipped.
                        qFzLeZ[bg.bfb()] = author;
                        qFzLeZ[bg.avc()] = createdBy;
                        qFzLeZ[bg.avb()] = modifiedBy;
                        qFzLeZ[bg.bfc()] = extension;
                        qFzLeZ[bg.bfd()] = baseName;
                        qFzLeZ[bg.bfe()] = editor;
                        qFzLeZ[bg.bff()] = baseType;
                        qFzLeZ[bg.bfg()] = template;
                        qFzLeZ[bg.bfh()] = listTitle;
                        qFzLeZ[bg.bfi()] = listUrl;
                        qFzLeZ[bg.bfj()] = contentType;
                        qFzLeZ[bg.bfk()] = versionLabel;
                        // The last argument lands here. ShouldExportItem and ShouldExportFile pass
                        // the object version string, while nv and nw pass bg.aps().
                        qFzLeZ[bg.а()] = itemId;
                    }
                }
                catch (System.Exception ex)
                {
                    // A failure is logged and swallowed, leaving the row partly filled; callers
                    // still go on to nt with it.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bfl(), ex.Message);
                }
            }
        }

        private void ns(RemoteSiteModel.DocumentRecord item)
        {
            // Copies the current item's value for each configured rule column into qFzLeZ,
            // converting it by the list field's type; empty or null values become DBNull in every
            // branch.
            System.DateTime parsedDate = System.DateTime.MinValue;
            string columnName = string.Empty;
            string value = string.Empty;
            if (hd)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (qFzLeZ == null)
                        {
                            qFzLeZ = RuleConditionTable.NewRow();
                        }
                        // This is a nested scan, so the cost is the number of configured field
                        // names times the number of list fields. If a display name matches several
                        // list fields, each of their internal-name columns is written.
                        foreach (FieldNameCollection field in hw.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.RemoteListField column in currentList.GetListFields())
                            {
                                // Display names are compared ignoring case under the invariant
                                // culture. The list field whose internal name equals bg.г() is
                                // always skipped, even when its display name matches.
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && column.GetInternalName() != bg.г())
                                {
                                    columnName = column.GetInternalName();
                                    // Convert.ToString turns a null property value into an empty
                                    // string, which the branches below store as DBNull. The row
                                    // column is addressed by internal name, so RuleConditionTable
                                    // must have a column of that name; otherwise the indexer
                                    // throws and the catch ends the whole scan.
                                    value = System.Convert.ToString(item.GetListItemProperties()[columnName]);
                                    if (column.GetFieldTypeName() == bg.alj())
                                    {
                                        // The text is read as UTC and kept in UTC. Then the offset
                                        // currentList.b3xyB() in minutes is subtracted before the date
                                        // is taken. Example: 00:30 UTC with an offset of 60
                                        // becomes 23:30, so the previous day's date is stored.
                                        if (!string.IsNullOrEmpty(value) && System.DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            qFzLeZ[columnName] = parsedDate.AddMinutes(-currentList.b3xyB()).ToShortDateString();
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.alk())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // double.Parse uses the current culture, so "1,5"
                                            // gives 1.5 under a comma-decimal culture but 15 under
                                            // en-US, where the comma is a group separator. Text
                                            // that does not parse throws FormatException; the
                                            // outer catch logs it, and this column and every later
                                            // one in this call stay unwritten.
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.avn())
                                    {
                                        // A second numeric field type gets the same
                                        // culture-dependent parse, with the same FormatException
                                        // behaviour on bad text.
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.ali())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // A non-empty value equal to bg.aek() becomes
                                            // bg.bcq(), and any other non-empty value becomes
                                            // bg.azu(). The column therefore only ever holds one
                                            // of these two strings or DBNull.
                                            if (value == bg.aek())
                                            {
                                                qFzLeZ[columnName] = bg.bcq();
                                            }
                                            else
                                            {
                                                qFzLeZ[columnName] = bg.azu();
                                            }
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aoe())
                                    {
                                        // For this field type the raw text comes from the item's
                                        // XML element rather than the property bag. The attribute
                                        // name is bg.beu() plus the internal name, HTML-decoded.
                                        // When the attribute is missing, value keeps the property
                                        // text read above.
                                        XmlElement element = item.fW64OZ();
                                        var attributeName = HttpUtility.HtmlDecode(bg.beu() + column.GetInternalName());
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            // Only the text after the first bg.ъ() is kept. When
                                            // that text is absent, IndexOf returns -1, so
                                            // Substring(0) keeps the whole attribute value.
                                            // Example: if the separator starts at index 3, the
                                            // stored text begins at index 4.
                                            value = value.Substring(value.IndexOf(bg.ъ()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = value;
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aaj() || column.GetFieldTypeName() == bg.aoc() || column.GetFieldTypeName() == bg.aod() || column.GetFieldTypeName() == bg.ª() || column.GetFieldTypeName() == bg.aob())
                                    {
                                        // These five field types are passed through b.f.bn, and
                                        // its result is stored unchanged; empty text still becomes
                                        // DBNull without calling it.
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = b.f.bn(value);
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(value))
                                    {
                                        qFzLeZ[columnName] = value;
                                    }
                                    else
                                    {
                                        qFzLeZ[columnName] = System.DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Any failure stops the scan. Columns already written keep their new values,
                    // and columns not reached keep what the row held before, which matters when
                    // the same row is reused.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bev(), ex.Message);
                }
            }
        }

        private void ns(RemoteSiteModel.LibraryFolder folder)
        {
            // Same type handling as ns(DocumentRecord), but it reads the folder's list item
            // properties and the folder's XML element. A change to one overload's conversion rules
            // should be applied to all three.
            System.DateTime parsedDate = System.DateTime.MinValue;
            string columnName = string.Empty;
            string value = string.Empty;
            if (hd)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (qFzLeZ == null)
                        {
                            qFzLeZ = RuleConditionTable.NewRow();
                        }
                        foreach (FieldNameCollection field in hw.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.RemoteListField column in currentList.GetListFields())
                            {
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && column.GetInternalName() != bg.г())
                                {
                                    columnName = column.GetInternalName();
                                    value = System.Convert.ToString(folder.GetListItemProperties()[columnName]);
                                    if (column.GetFieldTypeName() == bg.alj())
                                    {
                                        // Date values are parsed as UTC, moved back by
                                        // currentList.b3xyB() minutes and reduced to a short date
                                        // string, exactly as in the item overload.
                                        if (!string.IsNullOrEmpty(value) && System.DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            qFzLeZ[columnName] = parsedDate.AddMinutes(-currentList.b3xyB()).ToShortDateString();
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.alk())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.avn())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.ali())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            if (value == bg.aek())
                                            {
                                                qFzLeZ[columnName] = bg.bcq();
                                            }
                                            else
                                            {
                                                qFzLeZ[columnName] = bg.azu();
                                            }
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aoe())
                                    {
                                        // The attribute lookup uses the folder's XML element in
                                        // place of the item's; the separator trimming that follows
                                        // is the same.
                                        XmlElement element = folder.__na9167ef792f304e3461429b5();
                                        var attributeName = HttpUtility.HtmlDecode(bg.beu() + column.GetInternalName());
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            value = value.Substring(value.IndexOf(bg.ъ()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = value;
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aaj() || column.GetFieldTypeName() == bg.aoc() || column.GetFieldTypeName() == bg.aod() || column.GetFieldTypeName() == bg.ª() || column.GetFieldTypeName() == bg.aob())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = b.f.bn(value);
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(value))
                                    {
                                        qFzLeZ[columnName] = value;
                                    }
                                    else
                                    {
                                        qFzLeZ[columnName] = System.DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // The same log accessor pair is used by all three fill methods, so the log
                    // entry alone does not show which overload failed.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bev(), ex.Message);
                }
            }
        }

        private void FillRuleRow(RemoteSiteModel.ExportItem file)
        {
            // File counterpart of ns, used by ShouldExportFile. The type handling is identical;
            // the properties and XML come from the ExportItem.
            System.DateTime parsedDate = System.DateTime.MinValue;
            string columnName = string.Empty;
            string value = string.Empty;
            if (hd)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (qFzLeZ == null)
                        {
                            qFzLeZ = RuleConditionTable.NewRow();
                        }

                        foreach (FieldNameCollection field in hw.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.RemoteListField column in currentList.GetListFields())
                            {
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && column.GetInternalName() != bg.г())
                                {
                                    columnName = column.GetInternalName();
                                    value = System.Convert.ToString(file.GetListItemProperties()[columnName]);
                                    if (column.GetFieldTypeName() == bg.alj())
                                    {
                                        // The offset is subtracted, so a negative offset moves the
                                        // time forward. Example: 23:30 UTC with an offset of -60
                                        // becomes 00:30 the next day, and that later date is
                                        // stored.
                                        if (!string.IsNullOrEmpty(value) && System.DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            qFzLeZ[columnName] = parsedDate.AddMinutes(-currentList.b3xyB()).ToShortDateString();
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.alk())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.avn())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = System.Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.ali())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            if (value == bg.aek())
                                            {
                                                qFzLeZ[columnName] = bg.bcq();
                                            }
                                            else
                                            {
                                                qFzLeZ[columnName] = bg.azu();
                                            }
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aoe())
                                    {
                                        // file.OLJY9() supplies the XML element for the attribute
                                        // lookup; the rest of this branch matches the other
                                        // overloads.
                                        XmlElement element = file.OLJY9();
                                        var attributeName = HttpUtility.HtmlDecode(bg.beu() + column.GetInternalName());
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            value = value.Substring(value.IndexOf(bg.ъ()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = value;
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldTypeName() == bg.aaj() || column.GetFieldTypeName() == bg.aoc() || column.GetFieldTypeName() == bg.aod() || column.GetFieldTypeName() == bg.ª() || column.GetFieldTypeName() == bg.aob())
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            qFzLeZ[columnName] = b.f.bn(value);
                                        }
                                        else
                                        {
                                            qFzLeZ[columnName] = System.DBNull.Value;
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(value))
                                    {
                                        qFzLeZ[columnName] = value;
                                    }
                                    else
                                    {
                                        qFzLeZ[columnName] = System.DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Exceptions from double.Parse, a missing row column or a null XML element all
                    // end here, and the row keeps whatever was written before the failure.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bev(), ex.Message);
                }
            }
        }

        private MetadataRuleValidationResult nt(out string error, string filter, string alternateFilter)
        {
            // If RuleConditionTable is null, nothing is evaluated and the result stays ErrorOccurred with an
            // empty error text.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            error = "";
            if (RuleConditionTable != null)
            {
                try
                {
                    // Clearing first keeps the table at zero or one row. A Select result of
                    // exactly one row therefore means the pending row itself matched.
                    RuleConditionTable.Rows.Clear();
                    // When qFzLeZ is null, the table stays empty and a non-empty filter gives
                    // NotSatisfied rather than an error.
                    if (qFzLeZ != null)
                    {
                        // The row was built with RuleConditionTable.NewRow() and is not yet part of the table.
                        // It has to be added here before Select can see it.
                        RuleConditionTable.Rows.Add(qFzLeZ);
                        qFzLeZ.AcceptChanges();
                    }
                    // An empty filter means there is no condition, so the result is Satisfied
                    // without a Select. A null filter is not equal to string.Empty and therefore
                    // goes to Select.
                    if (filter != string.Empty)
                    {
                        DataRow[] rows = null;
                        // When hasDatePlaceholders is set, alternateFilter is used instead of filter. Callers
                        // pass the rule's matching alternate (hj, hk) or null.
                        if (hasDatePlaceholders)
                        {
                            rows = RuleConditionTable.Select(alternateFilter);
                        }
                        else
                        {
                            rows = RuleConditionTable.Select(filter);
                        }
                        // After the Clear above, rows.Length can only be 0 or 1 here.
                        if (rows != null && rows.Length == 1)
                        {
                            result = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            result = MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                    else
                    {
                        result = MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (System.Exception ex)
                {
                    // Select throws on an invalid expression or on a comparison between
                    // incompatible column types. The result becomes ErrorOccurred, which each
                    // caller in this class treats as not exported, and error receives bg.bes()
                    // followed by the exception message.
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    error = bg.bes() + ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bet(), ex.Message, he);
                }
            }
            return result;
        }

        public bool ShouldExportItem(RemoteSiteModel.DocumentRecord item, string targetPath, string fileName, double fileSize)
        {
            // Decides for one list item. The result starts as false and becomes true only when no
            // item rule applies, or when the rule outcome agrees with ExportIfRuleSatisfied.
            bool export = false;
            // MtVniZ must run first, because it fills the fields handed to nr below.
            MtVniZ(item);
            // With io set, hi is cleared before the check, so item rules are evaluated even if hi
            // had been set.
            if (io && hi)
            {
                hi = false;
            }
            bool isEmptyValue = false;
            try
            {

                // Rules are bypassed, giving true, when export conditions are off, when there are
                // no item rules, or when hi is still set.
                if (hw.ItemRuleSettings.ApplyExportCondition && hw.ItemMetadataRules.Count > 0 && !hi)
                {
                    // When hl is non-empty, no rule is evaluated and the result stays false. This
                    // differs from the bypass branch below, which exports.
                    if (string.IsNullOrEmpty(hl))
                    {
                        pXiaR(item);
                        // Arguments match nr by position: WHr13Z created, gr modified, jc size, gq
                        // name, gv author, y0wycZ extension, hc base name, hb editor, PjDBl and
                        // BP2AZ the two account slots, false for isFolder, then the list fields,
                        // with hOgfZZ and the version string in the last two slots.
                        nr(WHr13Z, gr, jc, gq, gv, y0wycZ, hc, hb, PjDBl, BP2AZ, listBaseType, listTemplateId, false, gw, gz, gy, oAwdGZ, gx, hOgfZZ, item.GetObjectVersion().ToString());
                        string error = string.Empty;
                        ns(item);
                        // This reads the row column named by b.f.bt(hg) after ns has filled it.
                        // Convert.ToString maps DBNull to an empty string, so a missing value
                        // counts as empty. A column name the table lacks throws, and the catch
                        // makes the result false.
                        if (qFzLeZ != null && !String.IsNullOrEmpty(hg))
                        {
                            isEmptyValue = string.IsNullOrEmpty(System.Convert.ToString(qFzLeZ[b.f.bt(hg)]));
                        }
                        var result = nt(out error, hg, hj);
                        if (result == MetadataRuleValidationResult.Satisfied && hw.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            export = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied && !hw.ItemRuleSettings.ExportIfRuleSatisfied && !isEmptyValue)
                        {
                            // An inverted rule still excludes items whose tested column is empty.
                            // Example: ExportIfRuleSatisfied is false, nt returns NotSatisfied and
                            // the column is DBNull, so isEmptyValue is true and the item is not
                            // exported. The same item with a non-empty value that fails the filter
                            // is exported.
                            export = true;
                        }

                    }
                }
                else
                {
                    export = true;
                }
            }
            catch (System.Exception ex)
            {
                // An exception leaves export at its value when thrown, which is normally false.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bdn(), bg.ber(), ex.Message);
            }
            finally
            {
                // The pending row is always dropped here, so the next decision builds a fresh row.
                qFzLeZ = null;
            }
            return export;
        }

        public bool ShouldExportFile(RemoteSiteModel.ExportItem file, string targetPath, string fileName, double fileSize, bool forceExport)
        {
            // Same decision as ShouldExportItem, applied to files, with two differences.
            // forceExport bypasses every rule, and there is no empty-value check, so an inverted
            // rule exports a file whose tested column is empty.
            bool export = false;
            // ZOFov runs before the fields handed to nr are read.
            ZOFov(file);
            if (io && hi)
            {
                hi = false;
            }
            try
            {
                // forceExport takes precedence even over a set hi or a non-empty hl.
                if (forceExport)
                {
                    export = true;
                }
                else if (hw.ItemRuleSettings.ApplyExportCondition && hw.ItemMetadataRules.Count > 0 && !hi)
                {
                    // As for items, a non-empty hl leaves the result false.
                    if (string.IsNullOrEmpty(hl))
                    {
                        pXiaR(file);
                        string error = string.Empty;
                        nr(WHr13Z, gr, jc, gq, gv, y0wycZ, hc, hb, PjDBl, BP2AZ, listBaseType, listTemplateId, false, gw, gz, gy, oAwdGZ, gx, hOgfZZ, file.GetObjectVersion().ToString());
                        FillRuleRow(file);
                        var result = nt(out error, hg, hj);
                        if (result == MetadataRuleValidationResult.Satisfied && hw.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            export = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied && !hw.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            // NotSatisfied exports when ExportIfRuleSatisfied is off;
                            // ErrorOccurred matches neither branch and gives false.
                            export = true;
                        }

                    }
                }
                else
                {
                    export = true;
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bdn(), bg.beq(), ex.Message);
            }
            finally
            {
                // The row is only discarded when logColumnTable is set. Otherwise the next object reuses
                // the row and keeps any values not overwritten.
                if (logColumnTable != null)
                {
                    qFzLeZ = null;
                }
            }
            return export;
        }

        public bool nv(RemoteSiteModel.SiteList list)
        {
            // List-level decision using ListRuleSettings and the list filter he. Unlike the item
            // and folder paths, it checks neither hi nor hl.
            bool export = false;
            // ny resets and reloads the list fields before nr reads them.
            ny(list);
            try
            {

                if (hw.ListRuleSettings.ApplyExportCondition && hw.MetadataRules.Count > 0)
                {
                    pXiaR();
                    // Both timestamps are the current time and size is 1. The name comes from
                    // list.BYp5WZ() and the author from the root folder, while the root folder's
                    // GetLastModifiedBy fills both account slots.
                    nr(System.DateTime.Now, System.DateTime.Now, 1, list.BYp5WZ(), list.RootFolder().__na9ab47c819acd40444456dc7(), y0wycZ, hc, hb, list.RootFolder().GetLastModifiedBy(), list.RootFolder().GetLastModifiedBy(), listBaseType, listTemplateId, false, gw, gz, gy, oAwdGZ, gx, hOgfZZ, bg.aps());
                    var error = string.Empty;
                    // nt receives he as the filter and no alternate filter.
                    MetadataRuleValidationResult result = nt(out error, he, null);
                    if (result == MetadataRuleValidationResult.Satisfied && hw.ListRuleSettings.ExportIfRuleSatisfied)
                    {
                        export = true;
                    }
                    else if (result == MetadataRuleValidationResult.NotSatisfied && !hw.ListRuleSettings.ExportIfRuleSatisfied)
                    {
                        export = true;
                    }

                }
                else
                {
                    export = true;
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bdn(), bg.bep(), ex.Message);
            }
            finally
            {
                // Only the local parameter is set to null here. qFzLeZ is left as built, so the
                // next decision starts from the list's row and overwrites the columns it writes.
                if (list != null)
                {
                    list = null;
                }
            }
            return export;
        }

        public bool nw(RemoteSiteModel.LibraryFolder folder, string targetFolder, double size, System.Guid listId)
        {
            // Folder decision. Rules are evaluated as for items; then, whatever the result, a
            // folder whose content type id starts with bg.apd() may get a package folder and a
            // metadata file.
            bool export = false;
            // oa(folder) runs before the fields handed to nr are read.
            oa(folder);
            // When io is set, hh is cleared so that the folder rules are still applied.
            if (io && hh)
            {
                hh = false;
            }
            try
            {
                if (hw.FolderRuleSettings.ApplyExportCondition && hw.FolderMetadataRules.Count > 0 && !hh)
                {
                    if (string.IsNullOrEmpty(hl))
                    {
                        pXiaR(folder);
                        var error = string.Empty;
                        // isFolder is true, so gp lands in the folder-name column. Size is 0, and
                        // the last slot gets bg.aps().
                        nr(itemCreatedDate, gs, 0, gp, gt, y0wycZ, hc, ha, modifiedByAccount, gu, listBaseType, listTemplateId, true, gw, gz, gy, oAwdGZ, gx, hOgfZZ, bg.aps());
                        ns(folder);
                        MetadataRuleValidationResult result = nt(out error, hf, hk);
                        if (result == MetadataRuleValidationResult.Satisfied && hw.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            export = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied && !hw.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            export = true;
                        }

                    }
                }
                else
                {
                    export = true;
                }
                // A folder without a content type leaves iy unchanged, so an id set by an earlier
                // folder is tested. If iy is null, StartsWith throws and the catch logs it without
                // changing export.
                if (folder.GetContentType() != null)
                {
                    iy = folder.GetContentType().Id;
                }
                // gp serves both as the folder name in the rule row and as the last path segment
                // of folderPath.
                var folderPath = System.IO.Path.Combine(targetFolder, gp);
                if (iy.StartsWith(bg.apd(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // With ExportPhysicalFile true, CreateTopLevelFolderForEmptyListItems false
                    // and a base type of 1, this block is skipped entirely. Flipping any one of
                    // the three enables it. Creating the package folder also needs
                    // ExportPhysicalFile true, so with it false only the metadata file can be
                    // written.
                    if (hw.FolderOptions.CreateTopLevelFolderForEmptyListItems || !hw.FileOptions.ExportPhysicalFile || currentList.__n44743630dc4ac83e8f128480() != 1)
                    {
                        // The package folder is only created once. packageFolderCreated records that it was
                        // created here.
                        if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableDocumentSetPackaging && !a.l.dt(folderPath) && hw.FileOptions.ExportPhysicalFile)
                        {
                            a.l.lDpGfZ(folderPath);
                            packageFolderCreated = true;
                        }
                        if (hw.Metadata.CreateMetadataFile)
                        {
                            // The metadata file goes to folderPath whether or not the folder was
                            // created just above, and whether or not export is true.
                            ob(folder, listId, folderPath);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Errors in the packaging step do not reset export, which is already settled by
                // then. An error during rule evaluation leaves it false.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bdn(), bg.beo(), ex.Message);
            }
            finally
            {
                // As in ShouldExportFile, the row is dropped only when logColumnTable is set.
                if (logColumnTable != null)
                {
                    qFzLeZ = null;
                }
            }
            return export;
        }
        private void nx(DateRangeEnum range, out System.DateTime rangeStart, out System.DateTime rangeEnd)
        {
            // Both outputs start at DateTime.MinValue and are computed from DateTime.Today, local
            // midnight. Any output a branch does not set, or both outputs for an enum value not
            // handled below, stays MinValue.
            System.DayOfWeek weekDay;
            System.DateTime currentDate;
            System.DateTime startDate = System.DateTime.MinValue;
            System.DateTime endDate = System.DateTime.MinValue;
            if (range == DateRangeEnum.WithinThisWeek)
            {
                System.DateTime today = System.DateTime.Today;
                endDate = today.Date;
                weekDay = endDate.DayOfWeek;
                try
                {
                    // Weeks start on Sunday: startDate goes back as many days as today's DayOfWeek
                    // number. Example: on a Wednesday (3), the start is three days back, which is
                    // the Sunday.
                    switch (weekDay)
                    {
                        case System.DayOfWeek.Sunday:
                            startDate = endDate;
                            break;
                        case System.DayOfWeek.Monday:
                            startDate = endDate.AddDays(-1);
                            break;
                        case System.DayOfWeek.Tuesday:
                            startDate = endDate.AddDays(-2);
                            break;
                        case System.DayOfWeek.Wednesday:
                            startDate = endDate.AddDays(-3);
                            break;
                        case System.DayOfWeek.Thursday:
                            startDate = endDate.AddDays(-4);
                            break;
                        case System.DayOfWeek.Friday:
                            startDate = endDate.AddDays(-5);
                            break;
                        case System.DayOfWeek.Saturday:
                            startDate = endDate.AddDays(-6);
                            break;
                        default:
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.beg(), bg.beh());
                            break;
                    }
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.beg(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    endDate = System.DateTime.Today.Date;
                    // Going back Day - 1 days lands on the 1st. Example: on the 17th, AddDays(-16)
                    // gives the 1st of the current month.
                    startDate = endDate.AddDays((double)-(endDate.Day - 1));
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bei(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.WithinLastWeek)
            {
                System.DateTime todayDate = System.DateTime.Today;
                currentDate = todayDate.Date;
                weekDay = currentDate.DayOfWeek;
                try
                {
                    // endDate becomes the latest Saturday strictly before today. Sunday goes back
                    // 1 day and Saturday goes back 7, so on a Saturday the previous week's
                    // Saturday is used.
                    switch (weekDay)
                    {
                        case System.DayOfWeek.Sunday:
                            endDate = currentDate.AddDays(-1);
                            break;
                        case System.DayOfWeek.Monday:
                            endDate = currentDate.AddDays(-2);
                            break;
                        case System.DayOfWeek.Tuesday:
                            endDate = currentDate.AddDays(-3);
                            break;
                        case System.DayOfWeek.Wednesday:
                            endDate = currentDate.AddDays(-4);
                            break;
                        case System.DayOfWeek.Thursday:
                            endDate = currentDate.AddDays(-5);
                            break;
                        case System.DayOfWeek.Friday:
                            endDate = currentDate.AddDays(-6);
                            break;
                        case System.DayOfWeek.Saturday:
                            endDate = currentDate.AddDays(-7);
                            break;
                    }
                    // Six days before that Saturday is a Sunday, so the range is a full
                    // Sunday-to-Saturday week.
                    startDate = endDate.AddDays(-6);
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bej(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    currentDate = System.DateTime.Today.Date;
                    // Going back Day days gives the last day of the previous month. Example: on
                    // the 5th of a month that follows a 30-day month, end is the 30th, and going
                    // back 29 more days gives the start, the 1st of that month.
                    endDate = currentDate.AddDays((double)-currentDate.Day);
                    startDate = endDate.AddDays((double)-(endDate.Day - 1));
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bek(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only endDate is set for this single-day range; startDate stays MinValue.
                    endDate = System.DateTime.Today.Date;
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bel(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    // Yesterday is the only day set; startDate again stays MinValue.
                    endDate = System.DateTime.Today.Date.AddDays(-1);
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bem(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    endDate = System.DateTime.Today.Date;
                    // Today and the six days before it form seven calendar days.
                    startDate = endDate.AddDays(-6);
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ben(), ex.Message);
                }
            }
            else if (range == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    endDate = System.DateTime.Today.Date;
                    // Going thirteen days back gives fourteen days, today included.
                    startDate = endDate.AddDays(-13);
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bri(), ex.Message);
                }
            }
            // Unhandled enum values reach here with both outputs still at MinValue.
            rangeStart = startDate;
            rangeEnd = endDate;
        }

        private void ny(RemoteSiteModel.SiteList list)
        {
            // Template id and base type are emptied first. A null list or a failure leaves them
            // empty, while the other list fields keep their earlier values.
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            try
            {
                if (list != null)
                {
                    listTemplateId = list.GetListTemplateId().ToString();
                    listBaseType = list.__n44743630dc4ac83e8f128480().ToString();
                    // oAwdGZ and gw both receive the root folder's relative URL. hOgfZZ and gx are
                    // cleared, so nv passes empty strings in those nr slots.
                    oAwdGZ = list.RootFolder().RelativeUrl;
                    gy = list.BYp5WZ();
                    gw = list.RootFolder().RelativeUrl;
                    hOgfZZ = string.Empty;
                    gx = string.Empty;
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bee(), bg.bef(), ex.Message);
            }
        }

        /// <summary>
        /// Reads the item's properties into the fields used by nr. The date fields default to now,
        /// and they are only set from the item when item.ObjectExists() is true.
        /// </summary>
        private void MtVniZ(RemoteSiteModel.DocumentRecord item)
        {
            // Only some fields are reset here. gq, hc, jc, gy, hOgfZZ and oAwdGZ are not, so when
            // ObjectExists() is false they keep the previous object's values.
            y0wycZ = string.Empty;
            WHr13Z = System.DateTime.Now;
            gr = System.DateTime.Now;
            BP2AZ = string.Empty;
            PjDBl = string.Empty;
            gv = string.Empty;
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            hb = string.Empty;
            try
            {
                if (item.ObjectExists())
                {
                    WHr13Z = item.GetTimeCreated();
                    gr = item.GetTimeModified();
                    gq = item.RpBinZ();
                    // The extension is the text after the last dot, and hc is the text before it.
                    // Example: "plan.v2.docx" gives extension "docx" and base "plan.v2", and
                    // ".config" gives "config" with an empty base. With no dot, the extension
                    // stays empty and hc is not updated.
                    int dotIndex = gq.LastIndexOf('.');
                    if (dotIndex > -1)
                    {
                        y0wycZ = gq.Substring(dotIndex + 1, gq.Length - (dotIndex + 1));
                        hc = gq.Remove(dotIndex);
                    }
                    gv = item.__na9ab47c819acd40444456dc7();
                    hb = item.__n4c7869d08b6753c8fb8f4e0c();
                    jc = item.GetObjectSize();
                    // gy, the template id and the base type come from the item's own list,
                    // replacing what ny set for the list.
                    gy = item.GetList().BYp5WZ();
                    listTemplateId = item.GetList().GetListTemplateId().ToString();
                    listBaseType = item.GetList().__n44743630dc4ac83e8f128480().ToString();
                    hOgfZZ = item.GetObjectUrl();
                    oAwdGZ = item.__nd8854e557838932bfe799d76().RelativeUrl;
                    BP2AZ = item.wnHs5Z();
                    PjDBl = item.__nfbb4381c5839b645d20d1643();
                }
            }
            catch (System.Exception ex)
            {
                // A failure partway leaves the fields assigned so far, and the reset defaults
                // above for the rest.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.bdn(), bg.bed(), ex.Message);
            }
        }
    }
}
