/*
 * Evaluates per-column import expressions for one file, records their outcomes, and keeps a
 * per-document log table. EvaluateColumnExpression splits an expression and resolves file and
 * metadata tokens through ResolvePropertyValue. It parses date columns, applies a text, date or
 * choice operation picked by the column name, and adds a result row to ResultTable. The fields
 * _InTransitErrorMessageOccurred and _ModifiedDateSelected carry state between calls: the first
 * sets each row's status, and the second switches file times to full date-and-time text.
 * InitializeTable must run before UpsertRecord, which inserts or updates rows keyed by query
 * string and document id, and DecodeUriValue unescapes percent-encoded text with a fallback
 * decoder.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using App.IO;
using Pelvera.DocKIT;
using Pelvera.Windows.Application.Logging;

namespace DocumentImport {
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider {

        /// <summary>
        /// Returns the value to write for one column. It splits the expression and resolves the
        /// source value, arguments[0], from a file or metadata token or a literal. For date columns
        /// it parses that value into dateValue, then applies the operation picked by the lowercased
        /// column name. A call with a non-empty expression adds a row to ResultTable, except when
        /// the column name matches no operation and nothing throws. errorMessage is empty on
        /// success or holds a formatted resource message.
        /// </summary>
        private string EvaluateColumnExpression(string columnName, string expression, Dictionary<String, object> metadata, string filePath, out string errorMessage) {
            bool isDefaultExpression = false;
            string result = string.Empty;
            string dateFormat = string.Empty;
            string path = string.Empty;
            string expressionText = string.Empty;
            string fieldName = string.Empty;
            string value = string.Empty;
            string[] arguments = null;
            // Defaults to the current time and is replaced only when the column name is in
            // ReservedWords, so date operations on any other column work against now.
            DateTime dateValue = DateTime.Now;
            Dictionary<String, object> metadataValues = null;
            PropertyType propertyType = PropertyType.CustomProperty;
            try {
                path = filePath;
                metadataValues = metadata;
                fieldName = columnName;
                expressionText = expression;
                errorMessage = string.Empty;
                // A null or empty expression skips all work: no row is logged, errorMessage is
                // cleared and the empty result is returned.
                if (!string.IsNullOrEmpty(expressionText)) {
                    // For the SP_CreatedDate column nothing is split or parsed, so arguments stays
                    // null and value stays empty when the switch below runs.
                    if (!string.Equals(fieldName, Constants.SP_CreatedDate, StringComparison.InvariantCultureIgnoreCase)) {
                        // Element 0 is the source value and the later elements are operation
                        // arguments that each case reads by a fixed index. Reading an index the
                        // split did not produce throws IndexOutOfRangeException, which goes to the
                        // outer catch unless that case has its own try.
                        arguments = Regex.Split(expressionText, Constants.PATTERN, RegexOptions.ExplicitCapture | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant);

                        // Whitespace is trimmed first and QuoteCharacters second, so spaces
                        // written inside the quotes survive.
                        value = arguments[0].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                        if (string.Equals(fieldName, Constants.SP_ModifiedDate, StringComparison.InvariantCultureIgnoreCase)) {
                            // Kept in a field so ResolvePropertyValue returns full date-and-time
                            // text for file times instead of the short date; nothing in this code
                            // clears it again.
                            _ModifiedDateSelected = true;
                        }
                        // Only values holding both bracket tokens are lowercased before the
                        // case-sensitive Contains checks below; unbracketed literals keep their
                        // case.
                        if (value.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && value.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                            value = value.ToLower();
                        }
                        // The token is cut at its last '.' and that prefix is passed as the
                        // property name. Its kind is fixed by the branch: quick-search for file
                        // tokens, and metadata, with the dictionary, for metadata tokens.
                        // propertyType records the source so the date parse below can pick its
                        // rule. An unresolved property comes back as an empty string.
                        if (value.Contains(Constants.FILE_PROPERTY)) {
                            value = ResolvePropertyValue(value.Substring(0, value.LastIndexOf('.')), Constants.PROPERTYNAME_QUICKSEARCH, null, path);
                            propertyType = PropertyType.FileProperty;
                        } else if (value.Contains(Constants.METADATA_PROPERTY)) {
                            value = ResolvePropertyValue(value.Substring(0, value.LastIndexOf('.')), Constants.PROPERTYNAME_METADATA, metadataValues, path);
                            propertyType = PropertyType.MetaDataProperty;
                        } else {
                            // A plain literal only loses its bracket tokens and is otherwise used
                            // as typed, with propertyType left as CustomProperty.
                            if (value.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET)) {
                                value = value.Replace(Constants.PROPERTY_STARTING_CURLY_BRACKET, Constants.STR_EMPTY);
                            }
                            if (value.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                value = value.Replace(Constants.PROPERTY_ENDING_CURLY_BRACKET, Constants.STR_EMPTY);
                            }
                        }
                        // Date columns: value is parsed into dateValue with a rule chosen by where
                        // the value came from. A parse failure throws FormatException, which the
                        // outer catch turns into an error row with an empty result.
                        if (ReservedWords.Contains(fieldName, StringComparer.InvariantCultureIgnoreCase)) {
                            if (_Site != null) {
                                // dateFormat is read from PasswordText only when _Site is set.
                                // Otherwise it stays empty and metadata dates use the loose
                                // invariant parse.
                                dateFormat = PasswordText;
                            }
                            if (string.Equals(value, Constants.PROPERTY_NOW, StringComparison.InvariantCultureIgnoreCase)) {
                                // Formatting and reparsing drops the fractional seconds of the
                                // current time, because the default DateTime text has none.
                                dateValue = DateTime.Parse(DateTime.Now.ToString(), CultureInfo.CurrentCulture);
                            } else if (propertyType == PropertyType.CustomProperty) {
                                // A literal is parsed with the invariant culture, so
                                // slash-separated dates are read month first whatever the
                                // machine's regional settings.
                                dateValue = DateTime.Parse(value, CultureInfo.InvariantCulture);
                            } else if (propertyType == PropertyType.MetaDataProperty) {
                                // For the modified-date column the format is built from
                                // PasswordText and ConnectionString. When both are present they
                                // are joined by a space, so dd/MM/yyyy and HH:mm give "dd/MM/yyyy
                                // HH:mm". When one is empty the other is used alone, and when both
                                // are empty the format is empty.
                                if (string.Equals(fieldName, Constants.SP_ModifiedDate, StringComparison.InvariantCultureIgnoreCase)) {
                                    string localeFormat = PasswordText;
                                    string timeFormat = ConnectionString;
                                    string combinedFormat = string.Empty;
                                    if (!string.IsNullOrEmpty(localeFormat) && !string.IsNullOrEmpty(timeFormat)) {
                                        combinedFormat = localeFormat + Constants.STR_SPACE + timeFormat;
                                    } else if (string.IsNullOrEmpty(localeFormat)) {
                                        combinedFormat = timeFormat;
                                    } else if (string.IsNullOrEmpty(timeFormat)) {
                                        combinedFormat = localeFormat;
                                    } else {
                                        combinedFormat = string.Empty;
                                    }

                                    // An empty combined format, or one equal to
                                    // Constants.YYYY_MM_DD_HH_mm_ss, parses loosely with the
                                    // invariant culture. Any other format must match the text
                                    // exactly, or ParseExact throws FormatException and the outer
                                    // catch logs an error row.
                                    if (string.IsNullOrEmpty(combinedFormat) || string.Equals(combinedFormat, Constants.YYYY_MM_DD_HH_mm_ss, StringComparison.InvariantCultureIgnoreCase)) {
                                        dateValue = DateTime.Parse(value, CultureInfo.InvariantCulture);
                                    } else {
                                        dateValue = DateTime.ParseExact(value, combinedFormat, CultureInfo.InvariantCulture);
                                    }
                                } else {
                                    // Other metadata date columns use dateFormat alone, with the
                                    // same loose parse when it is empty or equals Constants.U_S.
                                    if (string.IsNullOrEmpty(dateFormat) || string.Equals(dateFormat, Constants.U_S, StringComparison.InvariantCultureIgnoreCase)) {
                                        dateValue = DateTime.Parse(value, CultureInfo.InvariantCulture);
                                    } else {
                                        dateValue = DateTime.ParseExact(value, dateFormat, CultureInfo.InvariantCulture);
                                    }
                                }
                            } else {
                                // File property values are parsed with the current culture because
                                // ResolvePropertyValue formats file times through
                                // DateTime.ToString or ToShortDateString, which also use the
                                // current culture.
                                dateValue = DateTime.Parse(value, CultureInfo.CurrentCulture);
                            }
                        }
                    }

                    // The lowercased column name, not the expression, selects the operation. A
                    // name matching no case falls to default.
                    switch (fieldName.ToLower()) {
                        case Constants.NAME_SPLIT: {
                                string indexText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                int index = -1;
                                if (!string.IsNullOrEmpty(value) && int.TryParse(indexText, out index)) {
                                    // Splits the value on backslashes and counts the index from
                                    // the end. The loop walks forward while position counts down
                                    // from the segment count, taking the segment where position -
                                    // 1 equals index. For C:\a\b\c.txt the segments are C:, a, b
                                    // and c.txt, so index 0 gives c.txt and index 1 gives b.
                                    string[] segments = value.Split('\\');
                                    int position = segments.Length;
                                    // An index equal to or beyond the segment count is reported as
                                    // out of bounds. A negative index matches no segment and
                                    // leaves result empty without a message.
                                    if (segments.Count() > index) {
                                        foreach (string segment in segments) {
                                            if (position - 1 == index) {
                                                result = segment.Trim();
                                            }
                                            position--;
                                        }
                                    } else {
                                        // The third format argument is always empty in these
                                        // messages; only the column name and expression fill them.
                                        errorMessage = String.Format(Resources.IFilteringService_Property_IndexOutOfBounds, fieldName, expressionText, string.Empty);
                                        _InTransitErrorMessageOccurred = true;
                                        result = string.Empty;
                                    }
                                    break;
                                }
                                // Reached when value is empty or the index text is not an integer:
                                // the flag marks an error, but errorMessage stays empty.
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.SUBSTRING_LEFT: {
                                string lengthText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                int length = -1;
                                if (!string.IsNullOrEmpty(value) && int.TryParse(lengthText, out length)) {
                                    // Keeps the first length characters, so "abcdef" with 2 gives
                                    // "ab". A length at or beyond the value's length returns the
                                    // whole value, and a negative length makes Substring throw
                                    // into the outer catch.
                                    if (length < value.Length) {
                                        result = value.Substring(0, length);
                                        break;
                                    }
                                    result = value;
                                    break;
                                }
                                // The messages differ by cause: an empty value reports an invalid
                                // substring, and an unparsable length reports index out of bounds.
                                if (string.IsNullOrEmpty(value)) {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidSubstring, fieldName, expressionText, string.Empty);
                                } else {
                                    errorMessage = String.Format(Resources.IFilteringService_IndexOutOfBounds, fieldName, expressionText, string.Empty);
                                }
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.SUBSTRING_RIGHT: {
                                string lengthText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                int length = -1;
                                if (!string.IsNullOrEmpty(value) && int.TryParse(lengthText, out length)) {
                                    if (length < value.Length) {
                                        // Keeps the last length characters, starting at
                                        // value.Length - length, so "abcdef" with 2 gives "ef". A
                                        // length at or beyond the value's length returns the whole
                                        // value.
                                        result = value.Substring(value.Length - length, length);
                                        break;
                                    }
                                    result = value;
                                    break;
                                }
                                if (string.IsNullOrEmpty(value)) {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidSubstring, fieldName, expressionText, string.Empty);
                                } else {
                                    errorMessage = String.Format(Resources.IFilteringService_IndexOutOfBounds, fieldName, expressionText, string.Empty);
                                }
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.SUBCHAR_LEFT: {
                                string countText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                int count = -1;
                                if (!string.IsNullOrEmpty(value) && int.TryParse(countText, out count)) {
                                    if (count < value.Length) {
                                        // Drops count characters from the start, so "abcdef" with
                                        // 2 gives "cdef". Unlike the substring cases, a count
                                        // equal to or larger than the length is reported as an
                                        // invalid index instead of returning the value.
                                        result = value.Substring(count, value.Length - count);
                                        break;
                                    }
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidIndex, fieldName, expressionText, string.Empty);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                    break;
                                }
                                if (string.IsNullOrEmpty(value)) {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidSubstring, fieldName, expressionText, string.Empty);
                                } else {
                                    errorMessage = String.Format(Resources.IFilteringService_IndexOutOfBounds, fieldName, expressionText, string.Empty);
                                }
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.SUBCHAR_RIGHT: {
                                string countText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                int count = -1;
                                if (!string.IsNullOrEmpty(value) && int.TryParse(countText, out count)) {
                                    if (count < value.Length) {
                                        // Drops count characters from the end, so "abcdef" with 2
                                        // gives "abcd". A count at or beyond the length is
                                        // reported as an invalid index, as on the left side.
                                        result = value.Substring(0, value.Length - count);
                                        break;
                                    }
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidIndex, fieldName, expressionText, string.Empty);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                    break;
                                }
                                if (string.IsNullOrEmpty(value)) {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidSubstring, fieldName, expressionText, string.Empty);
                                } else {
                                    errorMessage = String.Format(Resources.IFilteringService_IndexOutOfBounds, fieldName, expressionText, string.Empty);
                                }
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.REPLACE: {
                                // The conditional replace runs in its own try. A missing third or
                                // fourth argument, or a bad bracket position, is reported as
                                // invalid replace arguments instead of reaching the outer catch.
                                try {
                                    string condition = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                    if (condition.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && condition.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                        int openIndex = condition.IndexOf(Constants.PROPERTY_STARTING_CURLY_BRACKET);
                                        int closeIndex = condition.IndexOf(Constants.PROPERTY_ENDING_CURLY_BRACKET);
                                        // compareText is the text between the first opening and
                                        // the first closing bracket token. condition becomes the
                                        // text before the opening token, and anything after the
                                        // closing token is dropped.
                                        string compareText = condition.Substring(openIndex + 1, closeIndex - openIndex - 1);

                                        condition = condition.Substring(0, openIndex);
                                        compareText = compareText.Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);

                                        // Arguments 2 and 3 are the results for a true and a false
                                        // test. Each may itself be a file or metadata token,
                                        // resolved the same way as the source value.
                                        string trueValue = arguments[2].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                        string falseValue = arguments[3].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);

                                        if (trueValue.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && trueValue.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                            trueValue = trueValue.ToLower();
                                        }
                                        if (falseValue.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && falseValue.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                            falseValue = falseValue.ToLower();
                                        }

                                        if (!string.IsNullOrEmpty(trueValue)) {
                                            if (trueValue.Contains(Constants.FILE_PROPERTY)) {
                                                trueValue = ResolvePropertyValue(trueValue.Substring(0, trueValue.LastIndexOf('.')), Constants.PROPERTYNAME_QUICKSEARCH, null, path);
                                            } else if (trueValue.Contains(Constants.METADATA_PROPERTY)) {
                                                trueValue = ResolvePropertyValue(trueValue.Substring(0, trueValue.LastIndexOf('.')), Constants.PROPERTYNAME_METADATA, metadataValues, path);
                                            }
                                        }

                                        if (!string.IsNullOrEmpty(falseValue)) {
                                            if (falseValue.Contains(Constants.FILE_PROPERTY)) {
                                                falseValue = ResolvePropertyValue(falseValue.Substring(0, falseValue.LastIndexOf('.')), Constants.PROPERTYNAME_QUICKSEARCH, null, path);
                                            } else if (falseValue.Contains(Constants.METADATA_PROPERTY)) {
                                                falseValue = ResolvePropertyValue(falseValue.Substring(0, falseValue.LastIndexOf('.')), Constants.PROPERTYNAME_METADATA, metadataValues, path);
                                            }
                                        }

                                        // A condition keyword matching none of the three cases
                                        // leaves result empty, with no error message and no flag
                                        // set.
                                        switch (condition.ToLower()) {
                                            case Constants.REPLACE_END:
                                                // EndsWith and StartsWith here are case-sensitive
                                                // and culture-sensitive, while the REPLACE_IS test
                                                // below ignores case.
                                                result = value.EndsWith(compareText) ? trueValue : falseValue;
                                                break;
                                            case Constants.REPLACE_IS:
                                                // string.Compare with ignoreCase true returns 0 for
                                                // text differing only in letter case, which selects
                                                // trueValue.
                                                int returnValue = string.Compare(value, compareText, true);
                                                result = Equals(returnValue, 0) ? trueValue : falseValue;
                                                break;
                                            case Constants.REPLACE_START:
                                                result = value.StartsWith(compareText) ? trueValue : falseValue;
                                                break;
                                        }
                                    } else {
                                        errorMessage = String.Format(Resources.IFilteringService_InvalidReplaceArguments, fieldName, expressionText, string.Empty);
                                        _InTransitErrorMessageOccurred = true;
                                        result = string.Empty;
                                    }
                                } catch {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidReplaceArguments, fieldName, expressionText, string.Empty);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                }
                                break;
                            }
                        // The day of the month as an unpadded number, so the seventh gives 7, not
                        // 07.
                        case Constants.REPLACETIME_DATE: {
                                result = dateValue.Day.ToString();
                                break;
                            }
                        case Constants.REPLACETIME_DAYNAMEORMONTH: {
                                // The argument must equal REPLACETIME_DAY, REPLACETIME_DDDD or
                                // REPLACETIME_MONTH, ignoring case. It is then uppercased and used
                                // as the DateTime format, so any names come from the current
                                // culture.
                                string format = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters).ToUpper();
                                if (string.Equals(format, Constants.REPLACETIME_DAY, StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(format, Constants.REPLACETIME_DDDD, StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(format, Constants.REPLACETIME_MONTH, StringComparison.InvariantCultureIgnoreCase)) {
                                    result = dateValue.ToString(format);
                                    break;
                                }
                                // Any other argument is rejected with a message instead of being
                                // passed to ToString.
                                errorMessage = String.Format(Resources.IFilteringService_InvalidReplaceTimeDayNameOrMonth, fieldName, expressionText, string.Empty);
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.REPLACETIME_FORMAT: {
                                try {
                                    string format = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                    // Any format string is accepted here. An invalid one throws
                                    // FormatException, which is reported with the exception text,
                                    // and the current culture supplies names and separators.
                                    result = dateValue.ToString(format);
                                } catch (Exception ex) {
                                    errorMessage = String.Format(Resources.IFilteringService_ReplaceTimeProperty_ErrorInValue, fieldName, expressionText, string.Empty, ex.Message);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                }
                                break;
                            }
                        case Constants.REPLACETIME_MONTHORYEAR: {
                                // Same check as the day-or-month case, but limited to
                                // REPLACETIME_MONTH and REPLACETIME_YYYY, and the argument is
                                // lowercased before it is used as the format.
                                string format = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters).ToLower();
                                if (string.Equals(format, Constants.REPLACETIME_MONTH, StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(format, Constants.REPLACETIME_YYYY, StringComparison.InvariantCultureIgnoreCase)) {
                                    result = dateValue.ToString(format);
                                    break;
                                }
                                errorMessage = String.Format(Resources.IFilteringService_InvalidReplaceTimeMonthOrYear, fieldName, expressionText, string.Empty);
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        // Returns the whole number of days between dateValue and a second date,
                        // whichever of the two is later.
                        case Constants.REPLACETIME_TIMESPAN: {
                                TimeSpan difference = TimeSpan.Zero;
                                DateTime otherDate = DateTime.Now;
                                double days = 0.0;
                                string otherDateText = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                // An empty second-date argument leaves result empty with no
                                // message.
                                if (string.IsNullOrEmpty(otherDateText)) {
                                    break;
                                }
                                try {
                                    if (string.Equals(otherDateText, Constants.PROPERTY_NOW, StringComparison.InvariantCultureIgnoreCase)) {
                                        otherDate = DateTime.Now;
                                    } else {
                                        if (otherDateText.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && otherDateText.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                            otherDateText = otherDateText.ToLower();
                                        }
                                        if (otherDateText.Contains(Constants.FILE_PROPERTY)) {
                                            // In this case a file token is resolved as a
                                            // quick-search property, like the main value.
                                            otherDateText = ResolvePropertyValue(otherDateText.Substring(0, otherDateText.LastIndexOf('.')), Constants.PROPERTYNAME_QUICKSEARCH, null, path);
                                            otherDate = DateTime.Parse(otherDateText, CultureInfo.CurrentCulture);
                                        } else if (otherDateText.Contains(Constants.METADATA_PROPERTY)) {
                                            otherDateText = ResolvePropertyValue(otherDateText.Substring(0, otherDateText.LastIndexOf('.')), Constants.PROPERTYNAME_METADATA, metadataValues, path);
                                            // Metadata dates follow the same rule as the main
                                            // value. They are parsed loosely for an empty format or
                                            // the U.S. setting and exactly with dateFormat
                                            // otherwise.
                                            if (string.IsNullOrEmpty(dateFormat) || string.Equals(dateFormat, Constants.U_S, StringComparison.InvariantCultureIgnoreCase)) {
                                                otherDate = DateTime.Parse(otherDateText, CultureInfo.InvariantCulture);
                                            } else {
                                                otherDate = DateTime.ParseExact(otherDateText, dateFormat, CultureInfo.InvariantCulture);
                                            }
                                        } else {
                                            // A literal second date is parsed with the invariant
                                            // culture, like a literal source value.
                                            otherDate = DateTime.Parse(otherDateText, CultureInfo.InvariantCulture);
                                        }
                                    }
                                    // The earlier date is subtracted from the later one, so
                                    // difference does not go negative.
                                    switch (dateValue.CompareTo(otherDate)) {
                                        case -1:
                                            difference = otherDate.Subtract(dateValue);
                                            break;
                                        case 0:
                                            difference = TimeSpan.Zero;
                                            break;
                                        case 1:
                                            difference = dateValue.Subtract(otherDate);
                                            break;
                                    }
                                    // Math.Round defaults to banker's rounding, so 2.5 days gives
                                    // 2 and 3.5 gives 4, while 1 day 11 hours (about 1.46) gives
                                    // 1.
                                    days = Math.Round(difference.TotalDays);
                                    result = days.ToString().TrimStart('-');
                                } catch (Exception ex) {
                                    errorMessage = String.Format(Resources.IFilteringService_InvalidReplaceTimeTimespanArguments, fieldName, expressionText, string.Empty, ex.Message);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                }
                                break;
                            }
                        // Splits the value on the separator and returns the piece at a 1-based
                        // position.
                        case Constants.REPLACEVALUE_DATA: {
                                string separator = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                string positionText = arguments[2].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);

                                // An empty value or separator, or a non-numeric position further
                                // down, returns empty without setting the flag or a message.
                                if (string.IsNullOrEmpty(value) || string.IsNullOrEmpty(separator)) {
                                    break;
                                }
                                if (value.Contains(separator)) {
                                    int position = -1;
                                    if (!int.TryParse(positionText, out position)) {
                                        break;
                                    }
                                    // separator.ToArray() makes each character of the separator
                                    // its own split point, and empty pieces are removed. So
                                    // "a--b,c" with separator "-," gives a, b and c, and position
                                    // 2 returns b.
                                    string[] pieces = value.Split(separator.ToArray(), StringSplitOptions.RemoveEmptyEntries);
                                    // Position 0 is treated as 1, so both return the first piece.
                                    // A position beyond the piece count returns empty, and a
                                    // negative position makes the index throw into the outer
                                    // catch.
                                    if (Equals(position, 0)) {
                                        position = position + 1;
                                    }
                                    if (pieces.Count() < position) {
                                        break;
                                    }
                                    result = pieces[position - 1];
                                    break;
                                }
                                // Reached only when the value does not contain the separator at
                                // all.
                                _InTransitErrorMessageOccurred = true;
                                result = string.Empty;
                                break;
                            }
                        case Constants.REPLACEVALUE_REGEX: {
                                string pattern = arguments[1].Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                // Bracket tokens are removed from the pattern before it is
                                // compiled, so a pattern cannot keep those tokens.
                                if (pattern.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET)) {
                                    pattern = pattern.Replace(Constants.PROPERTY_STARTING_CURLY_BRACKET, Constants.STR_EMPTY);
                                }
                                if (pattern.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                    pattern = pattern.Replace(Constants.PROPERTY_ENDING_CURLY_BRACKET, Constants.STR_EMPTY);
                                }
                                try {
                                    if (!string.IsNullOrEmpty(value) && !string.IsNullOrEmpty(pattern)) {
                                        Regex regex = new Regex(pattern, RegexOptions.CultureInvariant);
                                        MatchCollection matches = regex.Matches(value);
                                        // Only the first successful non-empty match is kept, and
                                        // no match leaves result empty with no message. An invalid
                                        // pattern throws ArgumentException from the Regex
                                        // constructor, which is reported through the catch below.
                                        foreach (Match match in matches) {
                                            if (match.Success && !string.IsNullOrEmpty(match.Value)) {
                                                result = match.Value;
                                                break;
                                            }
                                        }
                                    } else {
                                        if (string.IsNullOrEmpty(value)) {
                                            errorMessage = String.Format(Resources.IFilteringService_InvalidSubstring, fieldName, expressionText, string.Empty);
                                        } else {
                                            errorMessage = String.Format(Resources.IFilteringService_RegexInvalidMatch, fieldName, expressionText, string.Empty);
                                        }
                                        _InTransitErrorMessageOccurred = true;
                                        result = string.Empty;
                                    }
                                } catch (Exception ex) {
                                    errorMessage = String.Format(Resources.IFilteringService_ReplaceValueRegex_ErrorInValue, fieldName, expressionText, string.Empty, ex.Message);
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                }
                                break;
                            }
                        case Constants.DELACLIST: {
                                // Unlike the other cases, this splits the whole expression text on
                                // commas instead of using the regex-split arguments.
                                string[] items = expressionText.Split(',');
                                if (items.Count() > 0) {
                                    foreach (String item in items) {
                                        string itemValue = item;
                                        itemValue = itemValue.Trim().TrimStart(QuoteCharacters).TrimEnd(QuoteCharacters);
                                        if (itemValue.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET)) {
                                            itemValue = itemValue.Replace(Constants.PROPERTY_STARTING_CURLY_BRACKET, Constants.STR_EMPTY);
                                        }
                                        if (itemValue.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                            itemValue = itemValue.Replace(Constants.PROPERTY_ENDING_CURLY_BRACKET, Constants.STR_EMPTY);
                                        }
                                        if (itemValue.Contains(Constants.PROPERTY_STARTING_CURLY_BRACKET) && itemValue.Contains(Constants.PROPERTY_ENDING_CURLY_BRACKET)) {
                                            itemValue = itemValue.ToLower();
                                        }
                                        // Each item may be a file or metadata token resolved
                                        // against the same file and metadata; a token that fails
                                        // to resolve adds nothing.
                                        if (itemValue.Contains(Constants.FILE_PROPERTY)) {
                                            itemValue = ResolvePropertyValue(itemValue.Substring(0, itemValue.LastIndexOf('.')), Constants.PROPERTYNAME_QUICKSEARCH, null, path);
                                        } else if (itemValue.Contains(Constants.METADATA_PROPERTY)) {
                                            itemValue = ResolvePropertyValue(itemValue.Substring(0, itemValue.LastIndexOf('.')), Constants.PROPERTYNAME_METADATA, metadataValues, path);
                                        }
                                        // Items are joined with no separator, so items a and b
                                        // give "ab".
                                        result += itemValue;
                                    }
                                } else {
                                    _InTransitErrorMessageOccurred = true;
                                    result = string.Empty;
                                }
                                break;
                            }
                        // An unknown column name returns the name with the expression wrapped in
                        // bracket tokens. isDefaultExpression keeps this echo out of ResultTable.
                        default: {
                                isDefaultExpression = true;
                                result = fieldName + Constants.PROPERTY_STARTING_CURLY_BRACKET + expressionText + Constants.PROPERTY_ENDING_CURLY_BRACKET;
                                break;
                            }
                    }
                    // _InTransitErrorMessageOccurred is a field shared between calls and is
                    // cleared only here, when there is a result. A case that returns empty without
                    // setting it keeps the previous call's value, and any non-empty result logs as
                    // success.
                    if (!string.IsNullOrEmpty(result)) {
                        _InTransitErrorMessageOccurred = false;
                    }
                    // The row key is the column name followed by the bracketed expression, then
                    // come the result and an error or success status resource.
                    if (!isDefaultExpression) {
                        if (Equals(_InTransitErrorMessageOccurred, true)) {
                            ResultTable.Rows.Add(fieldName + Constants.PROPERTY_STARTING_CURLY_BRACKET + expressionText + Constants.PROPERTY_ENDING_CURLY_BRACKET, result, Resources.IFilteringService_ErrorLogStatus);
                        } else {
                            ResultTable.Rows.Add(fieldName + Constants.PROPERTY_STARTING_CURLY_BRACKET + expressionText + Constants.PROPERTY_ENDING_CURLY_BRACKET, result, Resources.IFilteringService_SuccessStatus);
                        }
                    }
                }
            } catch (Exception ex) {
                // Any unhandled failure, such as a date parse error or a missing argument index,
                // lands here. It builds an error message and adds a row whose third column holds
                // the exception text instead of a status resource, and result is returned as it
                // stood.
                errorMessage = String.Format(Resources.IFilteringService_ReplaceValueRegex_ErrorInValue, fieldName, expressionText, string.Empty, ex.Message);
                _InTransitErrorMessageOccurred = true;
                ResultTable.Rows.Add(fieldName + Constants.PROPERTY_STARTING_CURLY_BRACKET + expressionText + Constants.PROPERTY_ENDING_CURLY_BRACKET, result, ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Resolves one named property for a file. Kind PROPERTYNAME_METADATA looks the name up in
        /// the metadata dictionary, and kind PROPERTYNAME_QUICKSEARCH derives it from the path, the
        /// file system or GetFileAttribute. Any other kind returns empty, and any failure is logged
        /// and yields an empty string.
        /// </summary>
        public string ResolvePropertyValue(string propertyName, string propertyKind, Dictionary<string, object> metadata, string filePath) {
            string kind = string.Empty;
            string propertyValue = string.Empty;
            string error = string.Empty;
            string name = string.Empty;
            string path = string.Empty;
            Dictionary<String, object> metadataValues = null;
            try {
                kind = propertyKind;
                path = filePath;
                name = propertyName;
                metadataValues = metadata;
                // The kind is trimmed and compared ignoring case, while the metadata key below is
                // only trimmed.
                if (string.Equals(kind.Trim(), Constants.PROPERTYNAME_METADATA, StringComparison.InvariantCultureIgnoreCase)) {
                    try {
                        // A null dictionary sets an error, which blanks the value at the end.
                        if (metadataValues == null) {
                            error = Resources.IFilteringService_InvalidProperty_Metadata;
                        } else {
                            // A missing key throws KeyNotFoundException and a null stored value
                            // throws on ToString; both are logged and reported as a missing
                            // metadata entry.
                            propertyValue = metadataValues[name.Trim()].ToString();
                        }
                    } catch (Exception ex) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_Metadata_Exception, ex.Message);
                        error = Resources.IFilteringService_MetadataDoesNotExists_Part1 + name + Resources.IFilteringService_MetadataDoesNotExists_Part2;
                    }
                } else if (string.Equals(kind.Trim(), Constants.PROPERTYNAME_QUICKSEARCH, StringComparison.InvariantCultureIgnoreCase)) {
                    try {
                        // The name is trimmed and lowercased before it is matched against the
                        // QUICKSEARCH_KEY constants.
                        switch (name.Trim().ToLower()) {
                            case Constants.QUICKSEARCH_KEY_DIRECTORYNAME: {
                                    propertyValue = ExtractPathPart(true, path);
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FILENAME: {
                                    // Text after the last backslash, so C:\docs\a.txt gives a.txt.
                                    // A path with no backslash is returned whole because
                                    // LastIndexOf gives -1.
                                    propertyValue = path.Substring(path.LastIndexOf(Constants.STR_BACKWARD_SLASH) + 1);
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FILENAMEONLY: {
                                    propertyValue = ExtractPathPart(false, path);
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FULLPATH: {
                                    propertyValue = path;
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_PATH: {
                                    // Text before the last backslash, so C:\docs\a.txt gives
                                    // C:\docs. A path with no backslash makes Substring throw, and
                                    // the catch below logs it and blanks the value.
                                    propertyValue = path.Substring(0, path.LastIndexOf(Constants.STR_BACKWARD_SLASH));
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FILE_CREATIONTIME: {
                                    try {
                                        // _ModifiedDateSelected picks the format: the full
                                        // current-culture date and time once the modified-date
                                        // column has been seen, the short date otherwise.
                                        // EvaluateColumnExpression later parses this text with the
                                        // current culture.
                                        if (_ModifiedDateSelected) {
                                            propertyValue = File.GetCreationTime(path).ToString();
                                        } else {
                                            propertyValue = File.GetCreationTime(path).ToShortDateString();
                                        }
                                    } catch (Exception) {
                                        // If the standard file API throws,
                                        // FileHelper.GetFileDetails supplies the time instead,
                                        // formatted the same way.
                                        DirectoryProperties fileDetails = new DirectoryProperties();
                                        fileDetails = FileHelper.GetFileDetails(path);
                                        if (_ModifiedDateSelected) {
                                            propertyValue = fileDetails.CreationTime.ToString();
                                        } else {
                                            propertyValue = fileDetails.CreationTime.ToShortDateString();
                                        }
                                    }
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FILE_LASTWRITETIME: {
                                    try {
                                        if (_ModifiedDateSelected) {
                                            propertyValue = File.GetLastWriteTime(path).ToString();
                                        } else {
                                            propertyValue = File.GetLastWriteTime(path).ToShortDateString();
                                        }
                                    } catch (Exception) {
                                        DirectoryProperties fileDetails = new DirectoryProperties();
                                        fileDetails = FileHelper.GetFileDetails(path);
                                        if (_ModifiedDateSelected) {
                                            propertyValue = fileDetails.LastWriteTime.ToString();
                                        } else {
                                            propertyValue = fileDetails.LastWriteTime.ToShortDateString();
                                        }
                                    }
                                    break;
                                }
                            case Constants.QUICKSEARCH_KEY_FILE_EXTENSION: {
                                    try {
                                        FileInfo fileInfo = new FileInfo(path);
                                        // FileInfo.Extension includes the leading dot, as in .txt,
                                        // and is empty when there is none. On
                                        // PathTooLongException, FileHelper.GetFolderName supplies
                                        // the value instead.
                                        propertyValue = fileInfo.Extension;
                                    } catch (PathTooLongException) {
                                        propertyValue = FileHelper.GetFolderName(path);
                                    }
                                    break;
                                }
                            default: {
                                    // Any other name goes to GetFileAttribute lowercased, and the
                                    // error it sets blanks the value below.
                                    propertyValue = GetFileAttribute(name.ToString().ToLower(), path, out error);
                                    break;
                                }
                        }
                    } catch (Exception ex) {
                        // The log entry carries the path, the name and the exception text, and the
                        // message becomes the error.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_FileOrCustomProperty_Exception, new object[] { path, name, ex.Message });
                        error = ex.Message;
                    }
                }
            } catch (Exception ex) {
                // Covers failures outside the inner tries, such as a null kind failing on Trim.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_GetPropertyValue, new object[] { path, name, ex.Message });
                propertyValue = string.Empty;
            }
            // A recorded error always wins: even a partly resolved value is discarded, and the
            // caller gets an empty string.
            if (!string.IsNullOrEmpty(error)) {
                propertyValue = string.Empty;
            }
            return propertyValue;
        }
        /// <summary>
        /// Unescapes percent-encoded text. Uri.UnescapeDataString is tried first; if it throws, the
        /// failure is logged and HttpUtility.UrlDecode is used, which also turns '+' into a space.
        /// If that throws too, the result is empty.
        /// </summary>
        private string DecodeUriValue(string encodedValue) {
            string decodedValue = string.Empty;
            try {
                decodedValue = Uri.UnescapeDataString(encodedValue);
            } catch (Exception ex) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_UnescapeURL_Exception, new object[] { encodedValue, ex.Message });
                try {
                    decodedValue = HttpUtility.UrlDecode(encodedValue);
                } catch (Exception) {
                    decodedValue = string.Empty;
                }
            }
            return decodedValue;
        }
        /// <summary>
        /// Creates a new empty per-document log table, replacing any earlier one. It must run
        /// before UpsertRecord, which does nothing while the table is null.
        /// </summary>
        private void InitializeTable() {
            try {
                _TableForLoggingPerDocument = new DataTable();
                _TableForLoggingPerDocument.Columns.Add((new DataColumn(Constants.DOCUMENT_QUERYSTRING, typeof(string))));
                _TableForLoggingPerDocument.Columns.Add((new DataColumn(Constants.NEW_MODIFIED_DATE, typeof(string))));
                _TableForLoggingPerDocument.Columns.Add((new DataColumn(Constants.STATUS, typeof(string))));
                _TableForLoggingPerDocument.Columns.Add((new DataColumn(Constants.DOCUMENT_ID_COLUMN, typeof(string))));
                // The composite key of query string and document id lets UpsertRecord find an
                // existing row with Rows.Find, which throws when a table has no primary key.
                _TableForLoggingPerDocument.PrimaryKey = new DataColumn[] { _TableForLoggingPerDocument.Columns[Constants.DOCUMENT_QUERYSTRING], _TableForLoggingPerDocument.Columns[Constants.DOCUMENT_ID_COLUMN] };
            } catch (Exception ex) {
                // A failure is only logged, leaving the table field as it was.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_InTransit_Initialize, ex.Message);
            }
        }

        /// <summary>
        /// Adds or updates the log row for one query string and document id pair, and leaves
        /// CurrentLogRow pointing at that row.
        /// </summary>
        public void UpsertRecord(string queryString, string documentId, DateTime modifiedDate, string status) {
            DataRow existingRow = null;
            try {
                if (_TableForLoggingPerDocument != null) {
                    // The key values must be given in primary-key order: query string, then
                    // document id.
                    existingRow = _TableForLoggingPerDocument.Rows.Find(new object[] { queryString, documentId });
                    if (existingRow == null) {
                        CurrentLogRow = _TableForLoggingPerDocument.NewRow();
                        CurrentLogRow[Constants.DOCUMENT_QUERYSTRING] = queryString;
                        // The date is converted to UTC and stored as text in
                        // Constants.INTERNAL_DATETIMEFORMAT, so every row holds one time zone; a
                        // DateTime of unspecified kind is treated as local time.
                        CurrentLogRow[Constants.NEW_MODIFIED_DATE] = modifiedDate.ToUniversalTime().ToString(Constants.INTERNAL_DATETIMEFORMAT);
                        CurrentLogRow[Constants.STATUS] = status;
                        CurrentLogRow[Constants.DOCUMENT_ID_COLUMN] = documentId;
                        _TableForLoggingPerDocument.Rows.Add(CurrentLogRow);
                        // AcceptChanges commits at once, so rows stay in the Unchanged state and
                        // the table holds no pending edits.
                        _TableForLoggingPerDocument.AcceptChanges();
                    } else {
                        // A repeated pair keeps its query string and id; only the date and status
                        // are overwritten.
                        CurrentLogRow = existingRow;
                        CurrentLogRow[Constants.NEW_MODIFIED_DATE] = modifiedDate.ToUniversalTime().ToString(Constants.INTERNAL_DATETIMEFORMAT);
                        CurrentLogRow[Constants.STATUS] = status;
                        _TableForLoggingPerDocument.AcceptChanges();
                    }
                }
            } catch (Exception ex) {
                // Failures are only logged, and the caller is not told.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATION_NAME, Resources.IFilteringService_AddToInTransitLog_Exception, ex.Message);
            }
        }
    }
}
