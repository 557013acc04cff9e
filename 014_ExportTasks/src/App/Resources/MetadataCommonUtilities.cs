/*
 * Turns a raw SharePoint list column value into the text written to an export, choosing a
 * formatter per column and optionally applying a user-defined custom format. Create inspects the
 * column's internal name, field type name and SharePoint field kind, and returns the first
 * matching MetadataResolver subclass, with PassThroughMetadata as the fallback. Resolve then reads
 * the task-wide custom format list held in ExportTasks.SharePointListExporter.TaskSettings. With
 * no matching format it calls the subclass's GetDefaultMetadataValue; otherwise it calls
 * ResolveWithFormat. Multi-value columns pass through SplitValues first, and many steps catch
 * exceptions, log them through DiagnosticLogger and return a fallback value.
 */
using System;
using Pelvera.SPListX.Exporting.Model;
using System.Collections.Generic;
using Diagnostics2;
using ExportApi;
using System.Collections.Concurrent;

namespace App.Resources
{
    public abstract partial class MetadataResolver
    {
        /// <summary>
        /// Display name of the column; together with FieldType it is the key Resolve passes to
        /// FindCustomFormat.
        /// </summary>
        protected readonly string ColumnName;
        protected readonly string FieldType;
        protected readonly string DefaultValue;
        /// <summary>
        /// Column handler that subclasses query for choices, the percentage flag and the owning
        /// list, and whose internal name labels log entries.
        /// </summary>
        protected readonly ExportContext2 Field;
        /// <summary>
        /// Written into each error entry an instance logs, tying the entry to its export task; the
        /// static helpers log with Guid.Empty instead.
        /// </summary>
        protected readonly Guid TaskId;
        /// <summary>
        /// Reads the display name, field type name and hooks from the handler once, so later
        /// resolving works from these cached values; headerHandler must be non-null because its
        /// methods are called directly.
        /// </summary>
        protected internal MetadataResolver(ExportContext2 headerHandler, string defaultValue, Guid taskId)
        {
            ColumnName = string.Empty;
            FieldType = string.Empty;
            DefaultValue = string.Empty;
            Field = headerHandler;
            this.ListHooks = headerHandler.GetHooks();
            ColumnName = headerHandler.GetDisplayName();
            FieldType = headerHandler.GetFieldTypeName();
            DefaultValue = defaultValue;
            TaskId = taskId;
        }

        /// <summary>
        /// The tests run in a fixed order and the first match wins, so moving a test changes which
        /// resolver a column matching two tests gets. siteId, targetTimeZoneInfo and
        /// prefixCharacterForNumericValue reach only DateTimeMetadata, and termStore and
        /// cachedTaxonomyItems reach only PageTitleMetadata and LookupResolver.
        /// </summary>
        internal static MetadataResolver Create(ExportContext2 headerHandler, string defaultValue, int siteId, TimeZoneInfo targetTimeZoneInfo, string prefixCharacterForNumericValue, Dictionary<string, int> termStore, ConcurrentDictionary<int, ItemDetails> cachedTaxonomyItems, Guid taskId)
        {
            try
            {
                // Either of two internal names selects date handling, or the tested type name
                // combined with the DateTime kind; that type name alone is not enough.
                if (string.Equals(headerHandler.GetInternalName(), StringTable.DecodeAt33358Len38(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(headerHandler.GetInternalName(), StringTable.DecodeAt32464Len36(), StringComparison.InvariantCultureIgnoreCase) || (headerHandler.GetFieldTypeName() == StringTable.ReadText416() && headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.DateTime))
                {
                    return new DateTimeMetadata(headerHandler, defaultValue, siteId, targetTimeZoneInfo, prefixCharacterForNumericValue, taskId);
                }
                // Type-name tests use ==, which is ordinal and case-sensitive, unlike the
                // case-insensitive internal-name tests above.
                if (headerHandler.GetFieldTypeName() == StringTable.α())
                {
                    return new PageTitleMetadata(headerHandler, termStore, cachedTaxonomyItems, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.DecodeAt88Len18())
                {
                    return new LookupResolver(headerHandler, termStore, cachedTaxonomyItems, defaultValue, taskId);
                }
                // From here on several branches test only the SharePoint FieldType kind and ignore
                // the type name.
                if (headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.OutcomeChoice)
                {
                    return new IndexPositionResolver(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.WorkflowStatus || headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.ModStat)
                {
                    return new IndexedItemMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.Choice)
                {
                    return new IndexMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.MultiChoice)
                {
                    return new IndexedResolver(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.DecodeAt718Len34())
                {
                    return new SplitValueMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.DecodeAt25692Len44())
                {
                    return new MultiValueMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.ReadText420())
                {
                    return new CurrencyMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.Boolean)
                {
                    return new DateFormatMetadata(headerHandler, defaultValue, taskId);
                }
                // Needs both the type name and the Note kind; a Note column with another type name
                // falls through to the later tests.
                if (headerHandler.GetFieldTypeName() == StringTable.Г() && headerHandler.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.Note)
                {
                    return new FormattingResolver(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.А())
                {
                    return new PairMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.DecodeAt4136Len22())
                {
                    return new PairListMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.DecodeAt19694Len24())
                {
                    return new TermPathMetadata(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.ReadText419())
                {
                    return new PercentResolver(headerHandler, defaultValue, taskId);
                }
                if (headerHandler.GetFieldTypeName() == StringTable.ReadText290())
                {
                    return new ListValueMetadata(headerHandler, defaultValue, taskId);
                }
            }
            catch (Exception exc2)
            {
                // An exception while testing or constructing is logged against the column's
                // internal name, and the column then gets PassThroughMetadata like an unmatched
                // one.
                DiagnosticLogger.GetActiveLogWriter().WriteError(taskId, headerHandler.GetInternalName(), StringTable.DecodeAt24388Len40(), new string[] { StringTable.DecodeAt23328Len28(), exc2.Message });
            }
            // Reached by any column that no test matched, as well as after a logged failure.
            return new PassThroughMetadata(headerHandler, defaultValue, taskId);
        }

        /// <summary>
        /// Each subclass implements this to render the value with a format found by
        /// FindCustomFormat; Resolve calls it only with a non-null format.
        /// </summary>
        internal abstract string ResolveWithFormat(MetadataFormats formatDetails);
        /// <summary>
        /// The format list comes from the static task settings on every call, so all resolvers in a
        /// task share it. An empty list skips the lookup, and a non-empty list with no entry for
        /// this column's name and type gives the same result as an empty one.
        /// </summary>
        internal string Resolve()
        {
            if (HasCustomFormats())
            {
                MetadataFormats metadataFormats = FindCustomFormat(ColumnName, FieldType);
                if (metadataFormats == null)
                {
                    return GetDefaultMetadataValue();
                }
                return ResolveWithFormat(metadataFormats);
            }
            return GetDefaultMetadataValue();
        }
        /// <summary>
        /// Subclasses override this to reformat the raw value when no custom format applies; the
        /// base returns the stored value unchanged.
        /// </summary>
        protected virtual string GetDefaultMetadataValue()
        {
            return DefaultValue;
        }
        /// <summary>
        /// Maps the column type to one canonical format type key, then returns the first configured
        /// format whose type equals that key and whose column name equals columnName, both compared
        /// case-insensitively. The columnType tests themselves use ==, so they are case-sensitive.
        /// Several column types share a key. The result is null when no branch matches, when no
        /// entry matches, or when the search throws; only the last case is logged.
        /// </summary>
        internal static MetadataFormats FindCustomFormat(string columnName, string columnType)
        {
            MetadataFormats result = null;
            try
            {
                // Covers the type name Create sends to FormattingResolver plus one more, both
                // searched under the first value.
                if (columnType == StringTable.Г() || columnType == StringTable.DecodeAt22670Len8())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Г(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.В() || columnType == StringTable.DecodeAt3074Len22())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.В(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.ReadText416() || columnType == StringTable.Б())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Б(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.А() || columnType == StringTable.DecodeAt4136Len22())
                {
                    // The types Create sends to PairMetadata and PairListMetadata share this one
                    // key.
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.А(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.Џ() || columnType == StringTable.ReadText421())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Џ(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.α() || columnType == StringTable.DecodeAt88Len18() || columnType == StringTable.Ў())
                {
                    // The types Create sends to PageTitleMetadata and LookupResolver, plus a
                    // third, are all searched under that third value.
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Ў(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.Ќ() || columnType == StringTable.DecodeAt10920Len26())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Ќ(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.DecodeAt718Len34() || columnType == StringTable.DecodeAt25692Len44() || columnType == StringTable.Ћ())
                {
                    // The types Create sends to SplitValueMetadata and MultiValueMetadata, plus a
                    // third, are all searched under that third value.
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Ћ(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.Њ())
                {
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Њ(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
                else if (columnType == StringTable.DecodeAt19694Len24())
                {
                    // Unlike the other branches, the key searched for here is not one of the
                    // values tested against columnType.
                    result = ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Find((MetadataFormats e) => e.columnType.Equals(StringTable.Љ(), StringComparison.InvariantCultureIgnoreCase) && e.columnName.Equals(columnName, StringComparison.InvariantCultureIgnoreCase));
                }
            }
            catch (Exception exc)
            {
                // Logged with an empty task id because this static method has none.
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt24388Len40(), StringTable.DecodeAt19840Len30(), new string[] { exc.Message });
            }
            return result;
        }
        /// <summary>
        /// True when the task settings hold at least one custom format for any column; whether one
        /// fits this column is decided later by FindCustomFormat.
        /// </summary>
        private bool HasCustomFormats()
        {
            return ExportTasks.SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Count > 0;
        }
        /// <summary>
        /// True only when the string both starts and ends with the delimiter SplitBracketed splits
        /// on; sampleString must not be null.
        /// </summary>
        protected static bool IsBracketed(string sampleString)
        {
            if (sampleString.StartsWith(StringTable.DecodeAt8702Len4()) && sampleString.EndsWith(StringTable.DecodeAt8702Len4()))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Splits on the delimiter checked by IsBracketed and rebuilds segments. A piece ending in
        /// the separator marker stays in the builder and joins the following piece, while any other
        /// piece closes the current segment. Whitespace-only segments, such as the empty pieces the
        /// outer delimiters produce, are dropped, so a split giving "", "x", "" returns just "x".
        /// </summary>
        protected static string[] SplitBracketed(string sampleString)
        {
            string segment = string.Empty;
            List<string> list = new List<string>();
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            string[] array = sampleString.Split(new string[] { StringTable.DecodeAt8702Len4() }, StringSplitOptions.None);
            foreach (string text in array)
            {
                try
                {
                    // The piece is appended before the check so that a closing segment carries any
                    // text held over from earlier marked pieces.
                    if (!text.EndsWith(StringTable.DecodeAt8610Len2()))
                    {
                        stringBuilder.Append(text);
                        segment = stringBuilder.ToString();
                        if (string.IsNullOrWhiteSpace(segment))
                        {
                            stringBuilder.Clear();
                        }
                        else
                        {
                            list.Add(segment);
                            stringBuilder.Clear();
                        }
                    }
                    else
                    {
                        // Kept in the builder rather than added, so the marked piece becomes the
                        // start of the next segment.
                        stringBuilder.AppendFormat(StringTable.DecodeAt19234Len8(), text);
                    }
                }
                catch (Exception exc)
                {
                    // A failure on one piece is logged and the loop goes on with the next piece.
                    DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt24388Len40(), StringTable.DecodeAt19068Len50(), new string[] { sampleString, exc.Message });
                }
            }
            // Flushes text still held from marked pieces, so a trailing marked piece isn't lost.
            segment = stringBuilder.ToString();
            if (!string.IsNullOrWhiteSpace(segment))
            {
                list.Add(segment);
            }
            return list.ToArray();
        }
        /// <summary>
        /// Uses the bracketed parser when the value is wrapped in the delimiter. Otherwise it
        /// splits on ';' and drops empty entries, so "a;;b" gives "a" and "b"; whitespace-only
        /// entries such as " " are kept on this path.
        /// </summary>
        internal static string[] SplitValues(string sampleString)
        {
            if (IsBracketed(sampleString))
            {
                return SplitBracketed(sampleString);
            }
            return sampleString.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
        }
    }
    /// <summary>
    /// Renders multi-choice values, pairing each selected value with its position in the column's
    /// choice list.
    /// </summary>
    internal class IndexedResolver : MetadataResolver
    {
        internal IndexedResolver(ExportContext2 headerHandler, string defaultValue, Guid taskId) : base(headerHandler, defaultValue, taskId)
        {
        }
        /// <summary>
        /// Formats each value with IndexMetadata.ReplaceTokens and puts it in front of the text
        /// built so far, so with values A then B the output holds B's text before A's. Trailing ';'
        /// characters are cut after each step. Any exception returns the raw stored value.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats formatDetails)
        {
            try
            {
                Dictionary<string, int> dictionary = BuildIndexMap();
                string text = string.Empty;
                foreach (KeyValuePair<string, int> keyValuePair in dictionary)
                {
                    text = IndexMetadata.ReplaceTokens(keyValuePair.Key, keyValuePair.Value.ToString(), formatDetails.customFormat) + StringTable.DecodeAt8610Len2() + text + StringTable.DecodeAt8610Len2();
                    text = text.TrimEnd(new char[] { ';' });
                }
                // TrimEnd with an empty array removes trailing whitespace, not separators.
                return text.TrimEnd(Array.Empty<char>());
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt18166Len46(), new string[] { StringTable.DecodeAt1042Len22(), exc.Message });
            }
            return DefaultValue;
        }
        /// <summary>
        /// Joins the selected values in enumeration order and trims ';' from both ends; with no
        /// values the result is an empty string rather than the stored value.
        /// </summary>
        protected override string GetDefaultMetadataValue()
        {
            Dictionary<string, int> dictionary = BuildIndexMap();
            string text = string.Empty;
            try
            {
                foreach (KeyValuePair<string, int> keyValuePair in dictionary)
                {
                    text = text + keyValuePair.Key + StringTable.DecodeAt8610Len2();
                }
                return text.Trim(new char[] { ';' });
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt18166Len46(), new string[] { StringTable.DecodeAt356Len46(), exc.Message });
            }
            return DefaultValue;
        }
        /// <summary>
        /// Splits the stored value and maps each piece to its choice position plus one, so the
        /// first choice maps to 1. Dictionary.Add throws on a repeated piece; the catch logs it and
        /// keeps the first occurrence, so "Red;Red" yields one entry.
        /// </summary>
        private Dictionary<string, int> BuildIndexMap()
        {
            Dictionary<string, int> dictionary = new Dictionary<string, int>();
            string[] array = MetadataResolver.SplitValues(DefaultValue);
            if (array != null && array.Length != 0)
            {
                string[] array2 = array;
                foreach (string text in array2)
                {
                    try
                    {
                        int num = Field.GetChoices().IndexOf(text) + 1;
                        dictionary.Add(text, num);
                    }
                    catch (Exception exc2)
                    {
                        DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt18166Len46(), new string[] { StringTable.DecodeAt17244Len36(), exc2.Message });
                    }
                }
            }
            return dictionary;
        }
    }
    /// <summary>
    /// Renders lookup columns by turning the numeric ids in the stored value into item titles,
    /// using the ItemsById and TitleIds members of PageTitleMetadata.
    /// </summary>
    internal sealed class LookupResolver : PageTitleMetadata
    {
        internal LookupResolver(ExportContext2 headerHandler, Dictionary<string, int> termStore, ConcurrentDictionary<int, ItemDetails> cachedTaxonomyItems, string defaultValue, Guid taskId) : base(headerHandler, termStore, cachedTaxonomyItems, defaultValue, taskId)
        {
        }

        /// <summary>
        /// Returns the raw value when no id resolves to a title. Otherwise each title is formatted
        /// with PageTitleMetadata.FormatSingleUser and placed before the text built so far, so
        /// entries come out last-first, and trailing ';' characters are trimmed after each step and
        /// at the end.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats formatDetails)
        {
            try
            {
                Dictionary<string, int> titleMap = BuildTitleMap();
                string text = string.Empty;
                if (titleMap.Count > 0)
                {
                    foreach (KeyValuePair<string, int> keyValuePair in titleMap)
                    {
                        text = PageTitleMetadata.FormatSingleUser(keyValuePair.Key, keyValuePair.Value.ToString(), formatDetails.customFormat, ItemsById) + StringTable.DecodeAt8610Len2() + text + StringTable.DecodeAt8610Len2();
                        text = text.TrimEnd(new char[] { ';' });
                    }
                }
                else
                {
                    return DefaultValue;
                }
                return text.TrimEnd(new char[] { ';' });
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt16730Len42(), new string[] { StringTable.DecodeAt1042Len22(), exc.Message });
            }
            return DefaultValue;
        }

        /// <summary>
        /// Lists the resolved titles in enumeration order and trims trailing ';'. An empty map
        /// returns the raw value, whereas IndexedResolver returns empty text in that case.
        /// </summary>
        protected override string GetDefaultMetadataValue()
        {
            try
            {
                Dictionary<string, int> titleMap = BuildTitleMap();
                string text = string.Empty;
                if (titleMap.Count > 0)
                {
                    foreach (KeyValuePair<string, int> keyValuePair in titleMap)
                    {
                        text = text + keyValuePair.Key + StringTable.DecodeAt8610Len2();
                    }
                }
                else
                {
                    return DefaultValue;
                }
                return text.TrimEnd(new char[] { ';' });
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt16730Len42(), new string[] { StringTable.DecodeAt356Len46(), exc.Message });
            }
            return DefaultValue;
        }
        /// <summary>
        /// Builds pairs of title and id, and resolves nothing unless TitleIds holds at least one
        /// entry. Each piece is trimmed of '#' at both ends and parsed; TryParse leaves 0 on
        /// failure, and only a positive id found in ItemsById is kept. When the plain ';' split is
        /// used, "12;#Alice" gives "12" and "#Alice": 12 is looked up, and "Alice" fails to parse
        /// and is skipped.
        /// </summary>
        private Dictionary<string, int> BuildTitleMap()
        {
            Dictionary<string, int> dictionary = new Dictionary<string, int>();
            IEnumerable<string> enumerable = Iterate(MetadataResolver.SplitValues(DefaultValue));
            if (enumerable != null && TitleIds != null && TitleIds.Count > 0)
            {
                foreach (string text in enumerable)
                {
                    try
                    {
                        int num = 0;
                        int.TryParse(text.Trim(new char[] { '#' }), out num);
                        if (num > 0 && ItemsById.ContainsKey(num))
                        {
                            ItemDetails t = ItemsById[num];
                            // Two ids with the same title make Add throw; the catch logs it and
                            // keeps the first id.
                            dictionary.Add(t.Title, num);
                        }
                    }
                    catch (Exception exc2)
                    {
                        DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, StringTable.DecodeAt16730Len42(), StringTable.DecodeAt5336Len22(), new string[] { Field.GetInternalName(), exc2.Message });
                    }
                }
            }
            return dictionary;
        }
        /// <summary>
        /// Wraps the array in a lazily evaluated sequence whose items are produced one at a time as
        /// the loop in BuildTitleMap asks for them.
        /// </summary>
        private static IEnumerable<T> Iterate<T>(IEnumerable<T> source)
        {
            foreach (T item in source)
            {
                yield return item;
            }
        }
    }
    /// <summary>
    /// Handles the Note-kind columns selected in Create, returning the text either as stored or
    /// with angle-bracket tags removed, depending on markers in the custom format.
    /// </summary>
    internal class FormattingResolver : MetadataResolver
    {
        internal FormattingResolver(ExportContext2 headerHandler, string defaultValue, Guid taskId) : base(headerHandler, defaultValue, taskId)
        {
        }
        /// <summary>
        /// Any failure returns the raw stored value.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats formatDetails)
        {
            try
            {
                return ApplyFormatting(DefaultValue, formatDetails.customFormat);
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt15704Len32(), new string[] { StringTable.DecodeAt1042Len22(), exc.Message });
            }
            return DefaultValue;
        }

        /// <summary>
        /// Checks the format for two markers with case-sensitive Contains. The first keeps the
        /// value as stored and the second strips tags; when both occur the second wins because it
        /// runs last. When neither occurs the result is an empty string, and an exception, such as
        /// one from a null format, is logged and also leaves the empty string.
        /// </summary>
        internal static string ApplyFormatting(string columnValue, string customFormat)
        {
            string result = string.Empty;
            try
            {
                if (customFormat.Contains(StringTable.DecodeAt15092Len42()))
                {
                    result = columnValue;
                }
                if (customFormat.Contains(StringTable.DecodeAt13934Len48()))
                {
                    result = StripAngleBrackets(columnValue);
                }
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt15704Len32(), StringTable.DecodeAt1972Len14(), new string[] { exc.Message });
            }
            return result;
        }

        /// <summary>
        /// Copies each character outside '&lt;'...'&gt;' runs into a buffer of the input's length,
        /// which is enough because the output is never longer. '&lt;' starts skipping and '&gt;'
        /// ends it, and both are dropped. So "&lt;b&gt;Hi&lt;/b&gt; there" gives "Hi there", an
        /// unclosed "&lt;a" drops everything after it, and "a&gt;b" gives "ab".
        /// </summary>
        internal static string StripAngleBrackets(string str)
        {
            char[] array = new char[str.Length];
            int num = 0;
            try
            {
                bool flag = false;
                for (int i = 0; i < str.Length; i++)
                {
                    char c = str[i];
                    if (c == '<')
                    {
                        flag = true;
                    }
                    else if (c == '>')
                    {
                        flag = false;
                    }
                    else if (!flag)
                    {
                        array[num] = c;
                        num++;
                    }
                }
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt15704Len32(), StringTable.DecodeAt1692Len36(), new string[] { exc.Message });
            }
            return new string(array, 0, num);
        }
    }
    /// <summary>
    /// Scales a stored fraction by 100 for columns the handler reports as percentages.
    /// </summary>
    internal class PercentResolver : MetadataResolver
    {
        internal PercentResolver(ExportContext2 headerHandler, string defaultValue, Guid taskId) : base(headerHandler, defaultValue, taskId)
        {
        }
        /// <summary>
        /// Custom formats have no effect on this type: the raw value is returned as stored.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats formatDetails)
        {
            return DefaultValue;
        }
        /// <summary>
        /// Non-percentage columns return the raw value. For percentages a whole number is tried
        /// first and then a double, so "1" becomes 100 and "0.25" becomes 25, each formatted with
        /// the web's culture and wrapped by a format string. A value that parses as neither, or any
        /// exception, yields an empty string.
        /// </summary>
        protected override string GetDefaultMetadataValue()
        {
            try
            {
                // Blocks on the async LCID call with .Result. Because this runs before the
                // percentage check, a failure here returns an empty string even for a
                // non-percentage column. User overrides are off, so output follows the culture's
                // standard settings.
                System.Globalization.CultureInfo cultureInfo = new System.Globalization.CultureInfo(Field.GetOwnerList().GetWeb().GetLcidAsync().Result, false);
                if (Field.IsPercentage())
                {
                    double result = 0.0;
                    int result2 = 0;
                    // Both TryParse calls parse with the current thread culture; cultureInfo only
                    // shapes the output.
                    if (int.TryParse(DefaultValue, out result2))
                    {
                        result2 *= 100;
                        return string.Format(StringTable.DecodeAt12110Len8(), result2.ToString(StringTable.DecodeAt132Len2(), cultureInfo));
                    }
                    if (double.TryParse(DefaultValue, out result))
                    {
                        result *= 100.0;
                        return string.Format(StringTable.DecodeAt12110Len8(), result.ToString(StringTable.DecodeAt132Len2(), cultureInfo));
                    }
                }
                else
                {
                    return DefaultValue;
                }
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt11974Len36(), new string[] { StringTable.DecodeAt356Len46(), exc.Message });
            }
            return string.Empty;
        }
    }
    /// <summary>
    /// Formats outcome-choice values using their one-based position in the choice list.
    /// </summary>
    internal class IndexPositionResolver : MetadataResolver
    {
        internal IndexPositionResolver(ExportContext2 headerHandler, string defaultValue, Guid taskId) : base(headerHandler, defaultValue, taskId)
        {
        }
        /// <summary>
        /// Passes the position and the raw value to ReplacePlaceholders, so a value equal to the
        /// second choice gets position "2". Any failure returns the raw value.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats formatDetails)
        {
            try
            {
                int num = 0;
                string text = DefaultValue;
                IEnumerable<string> choices = Field.GetChoices();
                foreach (string text2 in choices)
                {
                    // The counter goes up before the comparison, so the result is one-based. When
                    // nothing matches, the result is 0 (set below), as with no choices.
                    num++;
                    if (text == text2)
                    {
                        break;
                    }
                }
                if (!Field.GetChoices().Contains(text)) num = 0;
                // The comparison above is ordinal and case-sensitive, so a stored value that
                // differs from a choice only in case takes the not-found 0.
                return ReplacePlaceholders(num.ToString(), text, formatDetails.customFormat);
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt10916Len50(), new string[] { StringTable.DecodeAt1042Len22(), exc.Message });
            }
            return DefaultValue;
        }

        /// <summary>
        /// Substitutes termIndex and metadataValue for two placeholder tokens in the format,
        /// replacing every occurrence; a token absent from the format leaves it as it was. If a
        /// step throws, the error is logged and the format is returned with whatever replacements
        /// were already made.
        /// </summary>
        internal static string ReplacePlaceholders(string termIndex, string metadataValue, string customFormat)
        {
            try
            {
                if (customFormat.Contains(StringTable.DecodeAt2338Len14()))
                {
                    customFormat = customFormat.Replace(StringTable.DecodeAt2338Len14(), termIndex);
                }
                if (customFormat.Contains(StringTable.ReadText306()))
                {
                    customFormat = customFormat.Replace(StringTable.ReadText306(), metadataValue);
                }
            }
            catch (Exception exc)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt10916Len50(), StringTable.DecodeAt10218Len28(), new string[] { exc.Message });
            }
            return customFormat;
        }
    }
}
