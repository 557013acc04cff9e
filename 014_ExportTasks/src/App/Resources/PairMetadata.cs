/*
 * Handles a value that holds a single key/value pair. SplitPair takes the first two parts from
 * SplitValues as key and value. ResolveWithFormat substitutes both into the custom format through
 * ReplacePlaceholders, which PairListMetadata also uses. GetDefaultMetadataValue returns only the
 * value.
 */
using System;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class PairMetadata : MetadataResolver
    {
        internal PairMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            try
            {
                string key = string.Empty;
                var value = SplitPair(ref key);
                return ReplacePlaceholders(key, value, customFormat.customFormat);
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt29730Len36(), new string[] { StringTable.DecodeAt1042Len22(), ex.Message }); }
            return DefaultValue;
        }

        protected override string GetDefaultMetadataValue()
        {
            try
            {
                var key = string.Empty;

                return SplitPair(ref key);
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt29730Len36(), new string[] { StringTable.DecodeAt356Len46(), ex.Message }); }
            return DefaultValue;
        }

        /// <summary>
        /// Returns the value and hands the key back through the ref parameter. With fewer than two
        /// parts, key keeps whatever the caller set and DefaultValue is returned whole.
        /// </summary>
        string SplitPair(ref string key)
        {
            try
            {
                var parts = SplitValues(DefaultValue);
                if (parts != null && parts.Count() > 1)
                {
                    // Only the value has '#' trimmed; the key is taken as split. PairListMetadata,
                    // by contrast, trims both.
                    key = parts[0];
                    return parts[1].Trim('#');
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt29730Len36(), new string[] { StringTable.DecodeAt28966Len28(), ex.Message }); }
            return DefaultValue;
        }

        internal static string ReplacePlaceholders(string key, string value, string format)
        {
            try
            {
                // The key token is replaced first. A key that itself contains the value token
                // therefore has that text replaced by the value in the second step.
                if (format.Contains(StringTable.DecodeAt2338Len14()))
                {
                    format = format.Replace(StringTable.DecodeAt2338Len14(), key);
                }
                if (format.Contains(StringTable.ReadText306()))
                {
                    format = format.Replace(StringTable.ReadText306(), value);
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt29730Len36(), StringTable.DecodeAt28346Len44(), new string[] { ex.Message }); }

            return format;
        }
    }
}
