/*
 * Formats a single value stored as a display name and an email joined by '|'. GetUserDetails
 * parses DefaultValue into the two parts. ResolveWithFormat substitutes both into the custom
 * format through ApplyFormat, and GetDefaultMetadataValue returns only the display name.
 * ApplyFormat is static, and MultiValueMetadata also uses it for each of its pairs.
 */
using System;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    class SplitValueMetadata : MetadataResolver
    {
        #region constructors
        internal SplitValueMetadata(ExportApi.ExportContext2 clientContext, string metadataValue, Guid groupId)
            : base(clientContext, metadataValue, groupId)
        {
        }
        #endregion
        #region methods
        #region internal methods
        /// <summary>
        /// ApplyFormat catches its own errors and returns the partly replaced format. Only an
        /// exception outside it, such as a null format object, reaches this catch and returns
        /// DefaultValue.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats exportTimeZoneFormat)
        {
            try
            {
                string email = string.Empty;
                string displayName = GetUserDetails(ref email);
                // The arguments go in the order (displayName, email), matching the order ApplyFormat
                // takes, so each placeholder receives its own value.
                return ApplyFormat(displayName, email, exportTimeZoneFormat.customFormat);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt31880Len40(), new string[2] { StringTable.DecodeAt1042Len22(), ex.Message });
            }
            return DefaultValue;
        }



        /// <summary>
        /// Drops the email and returns only the display name. That name is the whole raw value when
        /// parsing gives an empty one.
        /// </summary>
        protected override string GetDefaultMetadataValue()
        {
            string email = string.Empty;
            try
            {
                return GetUserDetails(ref email);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt31880Len40(), new string[2] { StringTable.DecodeAt356Len46(), ex.Message });

            }
            return DefaultValue;
        }
        #endregion
        #region private methods
        /// <summary>
        /// The email is cleared first, so an unparsed value reports an empty email. A value with
        /// the marker is split on '|' into the display name (part 0) and the email (part 1). A
        /// value without it becomes the display name unchanged. Example: a marked 'A|b' gives 'A'
        /// and 'b'; a marked '|b' gives an empty name, so the display name falls back to '|b'.
        /// </summary>
        private string GetUserDetails(ref string email)
        {
            string displayName = string.Empty;
            try
            {
                email = string.Empty;
                string value = DefaultValue;
                if (value.Contains(StringTable.ReadText020()))
                {
                    string[] resultArray = value.Split(new char[] { '|' });
                    if (resultArray.Count() > 0)
                    {
                        displayName = resultArray[0];
                        email = resultArray[1];
                    }
                }
                if (string.IsNullOrEmpty(displayName))
                {
                    displayName = value;
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.DecodeAt31880Len40(), new string[2] { StringTable.DecodeAt5048Len32(), ex.Message });

            }
            return displayName;
        }
        /// <summary>
        /// Replaces three placeholder tokens in turn: the first with displayName, the second with
        /// email and the third with nothing. Because the method is static it has no task id, so
        /// errors are logged under Guid.Empty. A null format throws at the first Contains and null
        /// is returned.
        /// </summary>
        internal static string ApplyFormat(string displayName, string email, string exportTimeZoneFormatValue)
        {
            try
            {
                if (exportTimeZoneFormatValue.Contains(StringTable.DecodeAt6564Len14()))
                {
                    exportTimeZoneFormatValue = exportTimeZoneFormatValue.Replace(StringTable.DecodeAt6564Len14(), displayName);
                }
                if (exportTimeZoneFormatValue.Contains(StringTable.DecodeAt6384Len20()))
                {
                    exportTimeZoneFormatValue = exportTimeZoneFormatValue.Replace(StringTable.DecodeAt6384Len20(), email);
                }
                if (exportTimeZoneFormatValue.Contains(StringTable.DecodeAt5864Len36()))
                {
                    exportTimeZoneFormatValue = exportTimeZoneFormatValue.Replace(StringTable.DecodeAt5864Len36(), "");
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt31880Len40(), StringTable.DecodeAt5048Len44(), new string[] { ex.Message });
            }
            return exportTimeZoneFormatValue;
        }

        #endregion
        #endregion
    }
}
