/*
 * Handles a value that holds several key/value pairs, split by SplitValues into alternating key
 * and value parts. ParsePairs builds a dictionary from those parts. ResolveWithFormat renders each
 * pair through PairMetadata.ReplacePlaceholders and joins the results; GetDefaultMetadataValue
 * joins just the values. Both put a table-defined separator after each item.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class PairListMetadata : MetadataResolver
    {
        public PairListMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            string result = string.Empty;
            try
            {
                foreach (var pair in ParsePairs())
                {
                    var formatted = PairMetadata.ReplacePlaceholders(pair.Key, pair.Value, customFormat.customFormat);
                    // The separator follows every pair, including the last. TrimEnd below strips
                    // only trailing ';' characters from the joined text.
                    result = result + formatted + StringTable.DecodeAt8610Len2();
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt27632Len46(), new string[] { StringTable.DecodeAt1042Len22(), ex.Message }); }

            return result = result.TrimEnd(';');
        }

        protected override string GetDefaultMetadataValue()
        {
            string result = string.Empty;
            try
            {
                foreach (var pair in ParsePairs())
                {
                    result = result + pair.Value + StringTable.DecodeAt8610Len2();
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt27632Len46(), new string[] { StringTable.DecodeAt356Len46(), ex.Message }); }
            return result = result.TrimEnd(';');
        }

        Dictionary<string, string> ParsePairs()
        {
            var pairs = new Dictionary<string, string>();
            try
            {
                var parts = MetadataResolver.SplitValues(DefaultValue);
                int keyIndex = 0;
                int valueIndex = 1;

                string key = string.Empty;
                string value = string.Empty;
                // Fewer than two parts leaves the dictionary empty, so both render methods return
                // an empty string.
                if (parts != null && parts.Count() > 1)
                {
                    // Parts are read in pairs, key at the even index and value at the odd one,
                    // with '#' trimmed from both ends. With five parts, pairCount is 2 and the
                    // fifth part is dropped.
                    int pairCount = parts.Count() / 2;
                    for (int i = 0; i < pairCount; i++)
                    {
                        key = parts[keyIndex];
                        value = parts[valueIndex];
                        value = value.Trim('#');
                        key = key.Trim('#');
                        // Add throws on a repeated key. The catch logs it and returns the pairs
                        // read so far, so any later pairs are lost.
                        pairs.Add(key, value);

                        keyIndex += 2;
                        valueIndex += 2;
                    }
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt27632Len46(), new string[] { StringTable.DecodeAt26808Len56(), ex.Message }); }
            return pairs;
        }
    }
}
