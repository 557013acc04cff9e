/*
 * Static helpers for the update task. The main one, SetFieldInformationForMetadata, takes a column
 * filter of the form name, bracketed type, then method and value. It splits that text into a field
 * name, field type, update method and formatted value. SetFieldType maps the bracketed source type
 * to a field type, and FormatMetadataValue formats the value by field type. The class keeps static
 * state that every caller shares: ProcessCount, BIAS, SPRemotingObject, and the last destination
 * library name written by GetDestinationLibraryName. Most methods log failures instead of
 * throwing, so callers have to check the outputs.
 */
using System;
using System.IO;
using System.Web;
using Pelvera.Common.ExceptionManagement;
using Pelvera.Common.SystemHelper;
using Pelvera.DocKIT.AllList.Updating.Common.CSV;
using Pelvera.DocKIT.AllList.Updating.Common.Excel;
using Pelvera.DocKIT.AllList.Updating.Common.Replacement;
using Pelvera.DocKIT.AllList.Updating.Common.TaskEventArgs;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.CheckSum;

namespace Pelvera.DocKIT.AllList.Updating.Common
{
    /// <summary>
    /// Contains common utility functions.
    /// </summary>
    internal class SharedMethods
    {
        #region MEMBERS

        /// <summary>
        /// Read by SetFieldType: when it equals 1, text source types map to the rich text field
        /// type, and any other value maps them to the plain text type.
        /// </summary>
        private static int _processCount;
        /// <summary>
        /// Minutes subtracted from parsed date-time values in FormatMetadataValue before the date
        /// part is taken.
        /// </summary>
        private static int _bias;
        /// <summary>
        /// Used for the server version check in SetFieldInformationForMetadata and for user ID
        /// lookups in FormatMetadataValue, so it must be set before either runs.
        /// </summary>
        private static SPRemoting _spRemotingObject;
        /// <summary>
        /// Holds the result of the last GetDestinationLibraryName call across all callers. It
        /// starts empty, so DestinationLibraryName and GetDestinationLibraryNames return empty text
        /// until that method has run.
        /// </summary>
        private static string _destinationLibraryName = string.Empty;

        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// Returns the correct destination library name.
        /// </summary>
        /// <param name="destinationUrl">Destination url.</param>
        /// <returns>The destination library name.</returns>
        public static string GetDestinationLibraryName(string destinationUrl)
        {
            // A null destinationUrl makes Contains throw. The error is logged and the value stored
            // by an earlier call is returned unchanged.
            try
            {
                string folderLibrary = Labels.OpenFolderList;

                string docLibrary = Labels.OpenDocumentList;

                // Picks the folder list label when the URL contains it and the document list label
                // otherwise, and stores the choice in the static field for later reads.
                if (destinationUrl.Contains(folderLibrary))
                {
                    _destinationLibraryName = folderLibrary;
                }
                else
                {
                    _destinationLibraryName = docLibrary;
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SharedMethods > GetDestinationLibraryName", "Failed to get destination library name.", er.Message);
            }

            return _destinationLibraryName;
        }

        /// <summary>
        /// Splits the lookup value. 
        /// </summary>
        /// <param name="lookupValue">Lookup Value.</param>
        /// <returns>The splitted lookup values.</returns>
        public static string GetSplittedLookupValue(string lookupValue)
        {
            string splittedValue = string.Empty;
            string keyValue = lookupValue;
            string[] keyValues;

            // Splits on ';' and trims '#', spaces and ';' from each piece, dropping pieces that
            // become empty. For example, "1;#Red;#2;#Blue" gives "1", "Red", "2" and "Blue",
            // joined with Labels.SemiColonAndWhiteSpace. A null input throws here, since nothing
            // is caught.
            keyValues = keyValue.Split(new char[] { ';' });

            char[] charToTrim = new char[] { '#', ' ', ';' };

            if (keyValues.Length > 1)
            {
                foreach (string key in keyValues)
                {
                    if (!string.IsNullOrEmpty(key.Trim(charToTrim)))
                    {
                        splittedValue = splittedValue + key.Trim(charToTrim) + Labels.SemiColonAndWhiteSpace;
                    }
                }
                // Removes trailing '#', space and ';' characters, which cuts off the joiner after
                // the last piece as far as it consists of those characters.
                return splittedValue.TrimEnd(charToTrim);
            }
            else
            {
                // Text with no ';' is returned as given, untrimmed.
                return lookupValue;
            }
        }

        /// <summary>
        /// Removes the invalid batch path.
        /// </summary>
        /// <param name="filePath">Batch File Path.</param>
        /// <returns>Batch file path without invalid path string.</returns>
        public static string RemoveInvalidBatchPath(string filePath)
        {
            string folderLibrary = Labels.OpenFolderList;
            string docLibrary = Labels.OpenDocumentList;

            // The result is one of the two library labels, chosen by whether filePath contains
            // Labels.OpenTaskFolder; no part of filePath itself is returned.
            if (filePath.Contains(Labels.OpenTaskFolder))
            {
                return docLibrary;
            }
            else
            {
                return folderLibrary;
            }
        }

        /// <summary>
        /// Gets the last destination library name without enclosing spaces and parentheses.
        /// </summary>
        public static string DestinationLibraryName
        {
            get
            {
                // Trims only at both ends, so "(Docs)" gives "Docs", but parentheses or spaces
                // inside the name stay.
                return _destinationLibraryName.Trim(new char[] { ' ', '(', ')' });
            }
        }

        /// <summary>
        /// Returns the last destination library name as an array.
        /// </summary>
        /// <returns>The destination library names.</returns>
        public static string[] GetDestinationLibraryNames()
        {
            // A one-element array holding the last stored name, which is the empty string before
            // any GetDestinationLibraryName call.
            return new string[] { _destinationLibraryName };
        }

        /// <summary>
        /// Converts the reference file size in bytes (Sharepoint Server 2003).
        /// </summary>
        /// <param name="kilobyteValue">Kilobyte value.</param>
        /// <returns>File size in bytes.</returns>
        public static string ConvertKilobyteToBytes(string kilobyteValue)
        {
            string bytesValue = string.Empty;

            try
            {
                // Text that is not a number throws, gets logged, and the method returns an empty
                // string.
                double fileSize = Convert.ToDouble(kilobyteValue);

                // Zero or negative sizes leave the result empty. For "2.5", 2.5 × 1024 = 2560 and
                // "2560" is returned, formatted with the current culture.
                if (fileSize > 0)
                {
                    bytesValue = (fileSize * 1024).ToString();
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateTask > SharedMethods > ConvertKilobyteToBytes", "Failed to convert the reference kilobyte datatype to bytes.", e.Message);
            }

            return bytesValue;
        }

        /// <summary>
        /// Sets the metadata field information correspondingly.
        /// </summary>
        /// <param name="columnFilter">Column filter.</param>
        /// <param name="fieldName">Field name.</param>
        /// <param name="fieldTitle">Matched field name.</param>
        /// <param name="fieldType">Field type.</param>
        /// <param name="fieldValue">Field value.</param>
        /// <param name="method">Update method.</param>
        /// <param name="fieldInformation">Metadata field information.</param>
        public static void SetFieldInformationForMetadata(string columnFilter, ref string fieldName, ref string fieldTitle, ref string fieldType, ref string fieldValue, ref string method, MetadataFieldInformationCollection fieldInformation)
        {
            try
            {
                string mappedFieldType = string.Empty;
                string valueToUpdate = string.Empty;
                string sourceFieldType = string.Empty;

                // If either bracket is missing, IndexOf gives -1 and a later Substring throws. The
                // error is logged, and ref outputs assigned before the failure keep their new
                // values.
                int startIndex = columnFilter.IndexOf(Labels.OpenSquareBracket);
                int endIndex = columnFilter.IndexOf(Labels.CloseSquareBracket);

                // Strips hash marks, spaces, quotes and parentheses from the name and from both
                // ends of the value.
                char[] charToTrim = new char[] { '#', ' ', '\'', '(', ')' };

                #region FIELD NAME & TYPE

                // Gets the value part of the reference column 
                valueToUpdate = columnFilter.Substring(endIndex + 1).Trim();

                // Gets the field name of the reference column 
                fieldName = columnFilter.Substring(0, startIndex).Trim(charToTrim);

                // Gets the field datatype of the reference column 
                mappedFieldType = columnFilter.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                if (mappedFieldType.Contains(Labels.LookUpWithHash))
                    mappedFieldType = mappedFieldType.Replace(Labels.LookUpWithHash, "").Trim();
                else if (mappedFieldType.Contains(Labels.LookUpWithSpace))
                    mappedFieldType = mappedFieldType.Replace(Labels.LookUpWithSpace, "").Trim();

                // SetFieldType parses the bracket text again from columnFilter. It puts the raw
                // type in sourceFieldType, used below for the lookup check, and the mapped type in
                // mappedFieldType.
                SetFieldType(columnFilter, ref sourceFieldType, ref mappedFieldType);

                if (string.Equals(mappedFieldType, Labels.File, StringComparison.InvariantCultureIgnoreCase) || string.Equals(mappedFieldType, Labels.MultiLineText, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Dereferences the static remoting object. If SPRemotingObject was never set,
                    // the exception is caught and logged, and the field lookup and value parsing
                    // below are skipped.
                    if (_spRemotingObject.GetConnection().GetSPVersion() == SPVersionFamily.SPClient)
                    {
                        mappedFieldType = Labels.MultilineRichText;
                    }
                }

                // For each item, the display name is tested first and then the static name, both
                // ignoring case, and the first match ends the loop. With no match, fieldTitle and
                // fieldType keep the values the caller passed in.
                foreach (MetadataFieldInformation fieldInfo in fieldInformation)
                {
                    if (string.Equals(fieldInfo.FieldName, fieldName,
                        StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldTitle = fieldInfo.FieldName;
                        fieldType = fieldInfo.FieldType;
                        break;
                    }

                    if (string.Equals(fieldInfo.FieldStaticName, fieldName,
                            StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldTitle = fieldInfo.FieldName;
                        fieldType = fieldInfo.FieldType;
                        break;
                    }
                }

                #endregion

                #region FIELD VALUES

                // Gets the field value
                if (string.Equals(valueToUpdate, Labels.KeyNone) || string.Equals(valueToUpdate, Labels.OptionalNone))
                {
                    // Only an exact, case-sensitive match of the whole value part takes this
                    // branch; fieldValue is then left untouched.
                    method = valueToUpdate;
                }
                else
                {
                    // The method is the text before the first format marker. If there is no
                    // marker, IndexOf returns -1, Substring throws, and the exception is logged.
                    int startIndexOfFormat = valueToUpdate.IndexOf(Labels.OpenFormatString);
                    method = valueToUpdate.Substring(0, startIndexOfFormat);

                    // Compares the raw bracket type rather than the mapped one, so a None method
                    // on lookup sources is turned into MarkNone.
                    if (string.Equals(sourceFieldType, Labels.Lookup, StringComparison.InvariantCultureIgnoreCase) || string.Equals(sourceFieldType, Labels.LookupMulti, StringComparison.InvariantCultureIgnoreCase) || string.Equals(sourceFieldType, Labels.MultiLookup, StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (string.Equals(method, Labels.None))
                        {
                            method = Labels.MarkNone;
                        }
                    }

                    if (string.Equals(method, Labels.KeyAppend, StringComparison.InvariantCultureIgnoreCase) || string.Equals(method, Labels.KeyRemove, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Replace removes every occurrence of the method text, not only the
                        // leading one. The marker position is searched again because the removal
                        // moved the text.
                        valueToUpdate = valueToUpdate.Replace(method, "").Trim();
                        startIndexOfFormat = valueToUpdate.IndexOf(Labels.OpenFormatString);
                    }

                    int lengthOfFieldValue = valueToUpdate.Length - startIndexOfFormat;
                    // The value runs from the format marker to the end, with trailing trim
                    // characters removed here and leading ones removed in the next step.
                    fieldValue = valueToUpdate.Substring(startIndexOfFormat, lengthOfFieldValue).TrimEnd(charToTrim);

                    // Formats by the type and title taken from the collection match, or by the
                    // caller's incoming values when nothing matched.
                    fieldValue = FormatMetadataValue(fieldValue.TrimStart(charToTrim), fieldType, fieldTitle);
                }

                #endregion
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateTask > SharedMethods > SetFieldInformationForMetadata", "Failed to set the field information for metadata.", e.Message);
            }
        }

        /// <summary>
        /// Sets the field type given in the column filter and its mapped field type.
        /// </summary>
        /// <param name="columnFilter">Column Filter.</param>
        /// <param name="sourceFieldType">Field type as given in the column filter.</param>
        /// <param name="fieldType">Mapped field type.</param>
        public static void SetFieldType(string columnFilter, ref string sourceFieldType, ref string fieldType)
        {
            try
            {
                int startIndex = columnFilter.IndexOf(Labels.OpenSquareBracket);
                int endIndex = columnFilter.IndexOf(Labels.CloseSquareBracket);

                // Repeats the bracket parsing of SetFieldInformationForMetadata, so the same
                // missing-bracket failure applies and is logged below.
                sourceFieldType = columnFilter.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                if (sourceFieldType.Contains(Labels.LookUpWithHash))
                    sourceFieldType = sourceFieldType.Replace(Labels.LookUpWithHash, "").Trim();
                else if (sourceFieldType.Contains(Labels.LookUpWithSpace))
                    sourceFieldType = sourceFieldType.Replace(Labels.LookUpWithSpace, "").Trim();

                // Case labels match exactly and with case. Any type not listed passes through
                // unchanged as the mapped type.
                switch (sourceFieldType)
                {
                    case Labels.SingleLineText:
                    case Labels.Text:
                    case Labels.PlainText:
                        // The same source type maps to different field types depending on the
                        // shared ProcessCount, so set it before calling.
                        if (ProcessCount == 1)
                        {
                            fieldType = Labels.RichTextFieldType;
                        }
                        else
                        {
                            fieldType = Labels.TextFieldType;
                        }
                        break;
                    case Labels.Choice:
                        fieldType = Labels.ChoiceFieldType;
                        break;
                    case Labels.Number:
                        fieldType = Labels.NumberFieldType;
                        break;
                    case Labels.Currency:
                        fieldType = Labels.CurrencyFieldType;
                        break;
                    case Labels.DateAndTime:
                        fieldType = Labels.DateTimeFieldType;
                        break;
                    case Labels.Lookup:
                    case Labels.LookupMulti:
                        fieldType = Labels.LookupFieldType;
                        break;
                    case Labels.MultilineRichText:
                    case Labels.File:
                        fieldType = Labels.NoteFieldType;
                        break;
                    case Labels.YesNo:
                        fieldType = Labels.BooleanFieldType;
                        break;
                    case Labels.PersonOrGroup:
                        fieldType = Labels.UserFieldType;
                        break;
                    default:
                        fieldType = sourceFieldType;
                        break;
                }
            }
            catch (Exception e)
            {
                // On failure both ref outputs keep whatever they held before the call.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateTask > SharedMethods > SetFieldNumberAndValue", "Failed to restrict number of values.", e.Message);
            }
        }

        #endregion

        #region PRIVATE METHODS

        /// <summary>
        /// Formats the metadata value based on reference datatype.
        /// </summary>
        /// <param name="fieldValue">Field value.</param>
        /// <param name="fieldType">Field type.</param>
        /// <param name="fieldName">Field name.</param>
        /// <returns>Field value with proper reference datatype.</returns>
        private static string FormatMetadataValue(string fieldValue, string fieldType, string fieldName)
        {
            DateTime tryToParseDateTime = DateTime.MinValue;
            string valueToUpdate;

            try
            {
                // The first branch whose test passes decides the formatting. Dates, date formats,
                // persons and the size field are returned without HTML encoding; everything else
                // is encoded.
                if (string.Equals(fieldType, KeyWords.DateTime, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Text that does not parse as a date is returned HTML-encoded as it is.
                    if (!DateTime.TryParse(fieldValue, out tryToParseDateTime)) return HttpUtility.HtmlEncode(fieldValue);

                    // The time of day is dropped after the shift. A value at 00:30 with BIAS 60
                    // moves back to 23:30, so the previous day's date is written.
                    valueToUpdate = tryToParseDateTime.AddMinutes(-BIAS).Date.ToString(Labels.ISO8601DateTimeFormat);
                }
                else if (string.Equals(fieldType, Labels.DateFormatField, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Here the value itself is a date format pattern, reduced to a month-first or
                    // day-first form.
                    valueToUpdate = NormalizeDateFormat(fieldValue);
                }
                else if (string.Equals(fieldType, KeyWords.Person, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (fieldValue.Contains(Labels.Backslash))
                    {
                        fieldValue = fieldValue.Substring(fieldValue.IndexOf(Labels.Backslash) + 1);
                    }

                    valueToUpdate = SPRemotingObject.GetUserID(fieldValue,
                        UserNameQueryType.LoginName);
                }
                else if (string.Equals(fieldName, Labels.DocumentSizeInBytes, StringComparison.InvariantCultureIgnoreCase) &&
                         string.Equals(fieldType, KeyWords.Number, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Needs both the size field name and the number type. Non-positive or
                    // unparsable sizes come back as empty text.
                    valueToUpdate = SharedMethods.ConvertKilobyteToBytes(fieldValue);
                }
                else
                {
                    return HttpUtility.HtmlEncode(fieldValue);
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateTask > SharedMethods > FormatMetadataValue", "Failed to format metadata value.", er.Message);
                // Any failure above, such as the user lookup throwing, falls back to the
                // HTML-encoded raw value.
                return HttpUtility.HtmlEncode(fieldValue);
            }

            return valueToUpdate;
        }

        /// <summary>
        /// Reduces a date format to its month first or day first form.
        /// </summary>
        /// <param name="dateFormat">Date format.</param>
        /// <returns>The normalized date format.</returns>
        private static string NormalizeDateFormat(string dateFormat)
        {
            // Matches against the lowercased input, and unmatched formats are also returned
            // lowercased.
            switch (dateFormat.ToLower())
            {
                case Labels.MonthDayYearFormat:
                case Labels.MonthDayYearShortFormat:
                case Labels.YearMonthDayFormat:
                case Labels.YearMonthDayShortFormat:
                case Labels.ISO8601DateTimeFormat:
                case Labels.MonthDayYearDashFormat:
                case Labels.YearMonthDayDashFormat:
                case Labels.MonthFirstDateFormat:
                    // All month-first and year-first patterns, including the ISO 8601 format,
                    // reduce to one month-first form.
                    return Labels.MonthFirstDateFormat;
                case Labels.DayMonthYearFormat:
                case Labels.DayMonthYearShortFormat:
                case Labels.DayMonthYearDashFormat:
                case Labels.DayFirstDateFormat:
                    // The day-first patterns reduce to one day-first form.
                    return Labels.DayFirstDateFormat;
                default:
                    return dateFormat.ToLower();
            }
        }

        #endregion

        #region PRPERTIES

        /// <summary>
        /// Represents the process count.
        /// </summary>
        public static int ProcessCount
        {
            get
            {
                return _processCount;
            }
            set
            {
                // Set this before SetFieldType runs, since the text type mapping reads it on each
                // call.
                _processCount = value;
            }
        }

        /// <summary>
        /// Gets and sets the time zone bias value.
        /// </summary>
        public static int BIAS
        {
            get
            {
                return _bias;
            }
            set
            {
                // Set in minutes; it is subtracted, so a positive bias moves values earlier.
                _bias = value;
            }
        }

        /// <summary>
        /// Gets and sets the SharePoint remoting object.
        /// </summary>
        public static SPRemoting SPRemotingObject
        {
            get
            {
                return _spRemotingObject;
            }
            set
            {
                // Assign before SetFieldInformationForMetadata or person formatting runs. Until
                // then both calls fail and only log the error.
                _spRemotingObject = value;
            }
        }

        #endregion
    }
}
