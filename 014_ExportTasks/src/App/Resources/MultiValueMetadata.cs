/*
 * Turns a multi-value metadata string into one formatted export value. GetMetadataValueCollection
 * splits DefaultValue into entries and keeps the marked ones as key/value pairs. ResolveWithFormat
 * passes each pair through SplitValueMetadata.ApplyFormat, while GetDefaultMetadataValue joins
 * only the keys. Both results have trailing ';' trimmed and fall back to DefaultValue when their
 * own catch runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    class MultiValueMetadata : MetadataResolver
    {
        #region constructors
        internal MultiValueMetadata(ExportApi.ExportContext2 clientContext, string metadataValue, Guid groupId)
            : base(clientContext, metadataValue, groupId)
        {
        }
        #endregion
        #region methods
        #region internal methods

        /// <summary>
        /// Each formatted pair is put in front of the text built so far, so pairs come out in
        /// reverse enumeration order. For example, pairs A then B give fmt(B) + sep + fmt(A) + sep
        /// before trimming. An empty collection yields an empty string, not DefaultValue.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats exportTimeZoneFormat)
        {
            string metadataString = string.Empty;
            try
            {
                Dictionary<string, string> metadataValueCollection = GetMetadataValueCollection();
                if (metadataValueCollection.Count > 0)
                {
                    foreach (KeyValuePair<string, string> values in metadataValueCollection)
                    {
                        string displayName = values.Key;
                        metadataString = SplitValueMetadata.ApplyFormat(displayName, values.Value, exportTimeZoneFormat.customFormat)
                            + StringTable.DecodeAt8610Len2() + metadataString;
                    }
                }
                // Only ';' characters are trimmed from the end, so any other trailing characters
                // of the separator stay in the result.
                return metadataString.TrimEnd(new char[] { ';' });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt4256Len50(), new string[2] { StringTable.DecodeAt1042Len22(), ex.Message });
            }
            return DefaultValue;
        }
        /// <summary>
        /// Appends only the keys, in enumeration order, each followed by the separator; the values
        /// are ignored.
        /// </summary>
        protected override string GetDefaultMetadataValue()
        {
            string metadataString = string.Empty;
            try
            {
                Dictionary<string, string> metadataValueCollection = GetMetadataValueCollection();
                if (metadataValueCollection.Count > 0)
                {
                    foreach (KeyValuePair<string, string> values in metadataValueCollection)
                    {
                        metadataString = metadataString + values.Key + StringTable.DecodeAt8610Len2();
                    }
                }
                return metadataString.TrimEnd(new char[] { ';' });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt4256Len50(), new string[2] { StringTable.DecodeAt356Len46(), ex.Message });

            }
            return DefaultValue;

        }
        #endregion

        #region private methods

        /// <summary>
        /// Builds the map that both callers read. Entries from SplitValues without the marker are
        /// skipped. For the others, the text before the first '|' becomes the key and the text
        /// after it the value; any further parts are dropped. A repeated key makes Dictionary.Add
        /// throw, and the catch then returns only the pairs added so far. Failures give a partial
        /// or empty map, never null.
        /// </summary>
        private Dictionary<string,string> GetMetadataValueCollection()
        {
            Dictionary<string, string> metadataValueCollection = new Dictionary<string, string>();
            try
            {
                string[] metadataStringArray = MetadataResolver.SplitValues(DefaultValue);
                if (metadataStringArray != null && metadataStringArray.Count() > 0)
                {
                    foreach (var metadataString in metadataStringArray)
                    {
                        if (metadataString.Contains(StringTable.ReadText020()))
                        {
                            string[] resultArray = metadataString.Split(new char[] { '|' });
                            if (resultArray.Count() > 0)
                            {
                                metadataValueCollection.Add(resultArray[0], resultArray[1]);
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt4256Len50(), new string[2] { StringTable.DecodeAt2864Len52(), ex.Message });

            }
            return metadataValueCollection;
        }

        #endregion
        #endregion
    }

}
