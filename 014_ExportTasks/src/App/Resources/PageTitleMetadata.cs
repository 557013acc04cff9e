/*
 * Resolves a metadata value that points to a single item. The first entry of DefaultValue, as
 * split by SplitValues, is stripped of '#', parsed as an integer id and looked up in ItemsById to
 * get that item's Title. ResolveWithFormat passes the title and id to GetSingleUserMetadata, which
 * fills placeholder tokens in the custom format. GetDefaultMetadataValue returns the title alone.
 * Both return DefaultValue unchanged when no title is found.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    public partial class PageTitleMetadata : MetadataResolver
    {
        /// <summary>
        /// Only checked for being non-null and non-empty before a lookup; its entries are not read
        /// here.
        /// </summary>
        protected readonly Dictionary<string, int> TitleIds;
        /// <summary>
        /// Supplies Title for the resolved id and Email for the format placeholder.
        /// </summary>
        protected readonly ConcurrentDictionary<int, ExportApi.ItemDetails> ItemsById;

        internal PageTitleMetadata(ExportApi.ExportContext2 list, Dictionary<string, int> siteUserMappings,
            ConcurrentDictionary<int, ExportApi.ItemDetails> users, string metadataTypeCode, Guid viewId)
            : base(list, metadataTypeCode, viewId)
        {
            // Both dictionaries are kept by reference, so later changes by the caller are seen
            // here.
            TitleIds = siteUserMappings;
            ItemsById = users;
        }

        private KeyValuePair<string, int> GetSingleFieldValue()
        {
            try
            {
                string[] arrFieldValues = MetadataResolver.SplitValues(DefaultValue);
                if (arrFieldValues != null && arrFieldValues.Count() > 0 && TitleIds != null &&
                    TitleIds.Count() > 0)
                {
                    int userId = 0;
                    // Trim removes only leading and trailing '#', so "#12" parses to 12; a failed
                    // parse leaves userId at 0, which the check below rejects.
                    int.TryParse(arrFieldValues[0].Trim('#'), out userId);
                    if (userId > 0 && ItemsById.ContainsKey(userId))
                    {
                        return new KeyValuePair<string, int>(ItemsById[userId].Title, userId);
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is logged and swallowed, so control falls through to the empty pair.
                DiagnosticLogger.Instance().WriteError(TaskId, CallerInfo.GetMethodInfo(), StringTable.DecodeAt1824Len32(),
                    new string[] {StringTable.DecodeAt5336Len22(), ex.Message});
            }

            // The default pair has a null Key and a Value of 0; callers test the Key with
            // IsNullOrWhiteSpace to detect "not found".
            return new KeyValuePair<string, int>();
        }

        internal override string ResolveWithFormat(MetadataFormats metadataFormats)
        {
            var userInfo = GetSingleFieldValue();
            try
            {
                if (string.IsNullOrWhiteSpace(userInfo.Key))
                {
                    return DefaultValue;
                }
                // The id goes in as a string because GetSingleUserMetadata matches it against each
                // key's ToString() to find the email.
                return GetSingleUserMetadata(userInfo.Key, userInfo.Value.ToString(), metadataFormats.customFormat,
                    ItemsById);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(TaskId, CallerInfo.GetMethodInfo(), StringTable.DecodeAt1824Len32(),
                    new string[] {StringTable.DecodeAt1042Len22(), ex.Message});
            }

            // Reached only when an exception was logged above.
            return null;
        }

        protected override string GetDefaultMetadataValue()
        {
            var userInfo = GetSingleFieldValue();
            try
            {
                if (string.IsNullOrWhiteSpace(userInfo.Key))
                {
                    return DefaultValue;
                }
                return userInfo.Key;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(TaskId, CallerInfo.GetMethodInfo(), StringTable.DecodeAt1824Len32(),
                    new string[] {StringTable.DecodeAt356Len46(), ex.Message});
            }

            return null;
        }

        protected internal static string GetSingleUserMetadata(string name, string value, string pattern,
            ConcurrentDictionary<int, ExportApi.ItemDetails> users)
        {
            // For calls from this class, this is the item id in text form, such as "12".
            string loginName = value;
            try
            {
                if (pattern != null)
                {
                    // Each token is replaced only if present; the first and third tokens both take
                    // the name.
                    if (pattern.Contains(StringTable.DecodeAt1296Len18()))
                    {
                        pattern = pattern.Replace(StringTable.DecodeAt1296Len18(), name);
                    }

                    if (pattern.Contains(StringTable.DecodeAt24868Len14()))
                    {
                        pattern = pattern.Replace(StringTable.DecodeAt24868Len14(), loginName);
                    }

                    if (pattern.Contains(StringTable.DecodeAt566Len8()))
                    {
                        pattern = pattern.Replace(StringTable.DecodeAt566Len8(), name);
                    }

                    if (pattern.Contains(StringTable.DecodeAt488Len16()))
                    {
                        string email = string.Empty;
                        // The email lookup is skipped when the id text equals this fixed string,
                        // leaving the token empty.
                        if (loginName != StringTable.ReadText365())
                        {
                            // If this lookup throws, the catch logs it and the pattern is returned
                            // with only the replacements made before this point.
                            email = users.FirstOrDefault(x => x.Key.ToString() == loginName).Value.Email;
                        }
                        pattern = pattern.Replace(StringTable.DecodeAt488Len16(), email);
                    }

                    if (pattern.Contains(StringTable.DecodeAt272Len6()))
                    {
                        // This token is removed rather than filled.
                        pattern = pattern.Replace(StringTable.DecodeAt272Len6(), string.Empty);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.Empty, StringTable.DecodeAt1824Len32(), StringTable.DecodeAt82Len34(),
                    new string[] {ex.Message});
            }

            // A null pattern comes back as null; otherwise the pattern is returned with whatever
            // substitutions completed.
            return pattern;
        }
    }
}
