/*
 * Evaluates import function expressions: each takes a function name and its argument text and
 * yields a string built from field values, file path parts, OLE document summary properties,
 * dates, substrings, regex matches or conditions. ApplyFunction splits the arguments, resolves
 * property references through GetPropertyValue, and runs the branch picked by the lower-cased
 * function name. Except for unrecognised names, it records each evaluated expression in
 * OutputTable with its result and a status. GetPropertyValue reads either from the caller's field
 * dictionary or from the file, opening and closing the document properties around each file
 * lookup. The ParseFailed and UseFullDateTime fields carry state across calls. CreateResultTable
 * must run before UpdateResultRow, which inserts or updates rows keyed by name and key.
 */
namespace App.Importing
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Text.RegularExpressions;
    using System.Web;
    using Export.Data;
    using Pelvera.Windows.Application.Logging;

    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Evaluates one function call and returns its string result. The first argument is usually
        /// the source value, and it may be a property reference that is resolved first. Recognised
        /// functions add a row to OutputTable holding the rebuilt expression, the result, and a
        /// status string from bei() on failure or bnb() on success. Any exception reaching the
        /// outer catch sets ParseFailed, adds a row with the exception message, and returns
        /// whatever result was built so far.
        /// </summary>
        private string ApplyFunction(string functionName, string arguments, Dictionary<string, object> properties, string filePath)
        {
            // Set only for an unrecognised function name. It stops the OutputTable row from being
            // written, because the result is then just the expression text handed back.
            bool flag = false;
            string str = string.Empty;
            string dateTimeFormat = string.Empty;
            string destinationValue = string.Empty;
            string fPath = string.Empty;
            string str4 = string.Empty;
            string columnName = string.Empty;
            string[] strArray = null;
            // Date functions that get no date from the first argument work from the current local
            // time held here.
            DateTime now = DateTime.Now;
            Dictionary<string, object> fieldProperties = null;
            // Records where the first argument's value came from, which later picks the culture
            // and format used to parse it as a date. CustomProperty means a plain literal.
            PropertyType fileProperty = PropertyType.CustomProperty;
            try
            {
                fPath = filePath;
                fieldProperties = properties;
                columnName = functionName;
                str4 = arguments;
                // With no arguments nothing is evaluated. The result is empty, no row is added,
                // and ParseFailed keeps its earlier value.
                if (!string.IsNullOrEmpty(str4))
                {
                    // For the blr() function name the arguments are not split and strArray stays
                    // null. That function's arguments are not resolved here.
                    if (!string.Equals(columnName, ImportMessages.blr(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // With ExplicitCapture, unnamed groups in the bls() pattern capture
                        // nothing, so Regex.Split returns only the text between separators.
                        // IgnorePatternWhitespace makes the regex engine ignore literal whitespace
                        // inside that pattern.
                        strArray = Regex.Split(str4, ImportMessages.bls(), RegexOptions.ExplicitCapture | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant);
                        // The first argument is the source value for most functions. It is trimmed
                        // of whitespace and then of TrimCharacters at both ends.
                        destinationValue = strArray[0].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        if (string.Equals(columnName, ImportMessages.blt(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Set before the property lookup below so that creation and last-write
                            // times come back as full ToString text with the time of day, not
                            // ToShortDateString. This method never sets it back to false.
                            this.UseFullDateTime = true;
                        }
                        // Text holding both the bln() and blu() markers is lower-cased as a whole,
                        // so the marker and name comparisons below see one letter case.
                        if (destinationValue.Contains(ImportMessages.bln()) && destinationValue.Contains(ImportMessages.blu()))
                        {
                            destinationValue = destinationValue.ToLower();
                        }
                        if (destinationValue.Contains(ImportMessages.blv()))
                        {
                            // A reference containing blv() is resolved as a file property. The
                            // name passed is everything before the last '.'; if there is no '.',
                            // Substring(0, -1) throws and the outer catch records the failure.
                            destinationValue = this.GetPropertyValue(destinationValue.Substring(0, destinationValue.LastIndexOf('.')), ImportMessages.blw(), null, fPath);
                            fileProperty = PropertyType.FileProperty;
                        }
                        else if (destinationValue.Contains(ImportMessages.blx()))
                        {
                            // A reference containing blx() is looked up in the caller's field
                            // dictionary through GetPropertyValue, using the text before the last
                            // '.'.
                            destinationValue = this.GetPropertyValue(destinationValue.Substring(0, destinationValue.LastIndexOf('.')), ImportMessages.bjv(), fieldProperties, fPath);
                            fileProperty = PropertyType.MetaDataProperty;
                        }
                        else
                        {
                            // A literal value gets its bly() and bma() sequences replaced with
                            // blz() and bmb(), the same substitutions applied to regex patterns
                            // and concatenation parts below.
                            if (destinationValue.Contains(ImportMessages.bly()))
                            {
                                destinationValue = destinationValue.Replace(ImportMessages.bly(), ImportMessages.blz());
                            }
                            if (destinationValue.Contains(ImportMessages.bma()))
                            {
                                destinationValue = destinationValue.Replace(ImportMessages.bma(), ImportMessages.bmb());
                            }
                        }
                        // For function names listed in KnownFieldNames the source value is parsed
                        // into the date held in now. The parse rule depends on where the value
                        // came from. A value that cannot be parsed throws FormatException and ends
                        // in the outer catch.
                        if (KnownFieldNames.Contains(columnName, StringComparer.InvariantCultureIgnoreCase))
                        {
                            // dateTimeFormat is filled only when a FormatSource exists; otherwise
                            // field values fall back to culture-invariant free parsing.
                            if (this.FormatSource != null)
                            {
                                dateTimeFormat = this.DateFormat;
                            }
                            if (string.Equals(destinationValue, ImportMessages.bmc(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Formatting the current time with the default "G" pattern and
                                // parsing it back drops the fractional seconds, so now is
                                // truncated to whole seconds.
                                now = DateTime.Parse(DateTime.Now.ToString(), CultureInfo.CurrentCulture);
                            }
                            else if (fileProperty == PropertyType.FileProperty)
                            {
                                // File-property text comes from GetPropertyValue's current-culture
                                // ToString output, so it is parsed back with the same culture.
                                now = DateTime.Parse(destinationValue, CultureInfo.CurrentCulture);
                            }
                            else if (fileProperty == PropertyType.MetaDataProperty)
                            {
                                // For the blt() function a field value is parsed exactly against
                                // the date format and time format joined by beb(), or against
                                // whichever one is set. When neither is set it falls back to
                                // invariant free parsing.
                                if (string.Equals(columnName, ImportMessages.blt(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    string str5 = this.DateFormat;
                                    string str6 = this.TimeFormat;
                                    string format = string.Empty;
                                    if (!string.IsNullOrEmpty(str5) && !string.IsNullOrEmpty(str6))
                                    {
                                        format = str5 + ImportMessages.beb() + str6;
                                    }
                                    else if (string.IsNullOrEmpty(str5))
                                    {
                                        format = str6;
                                    }
                                    else if (string.IsNullOrEmpty(str6))
                                    {
                                        format = str5;
                                    }
                                    else
                                    {
                                        format = string.Empty;
                                    }
                                    // Invariant free parsing is used when no format is configured
                                    // or the format equals bmd().
                                    if (string.IsNullOrEmpty(format) || string.Equals(format, ImportMessages.bmd(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        now = DateTime.Parse(destinationValue, CultureInfo.InvariantCulture);
                                    }
                                    else
                                    {
                                        now = DateTime.ParseExact(destinationValue, format, CultureInfo.InvariantCulture);
                                    }
                                }
                                else if (string.IsNullOrEmpty(dateTimeFormat) || string.Equals(dateTimeFormat, ImportMessages.bme(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    now = DateTime.Parse(destinationValue, CultureInfo.InvariantCulture);
                                }
                                else
                                {
                                    now = DateTime.ParseExact(destinationValue, dateTimeFormat, CultureInfo.InvariantCulture);
                                }
                            }
                            else
                            {
                                // A literal date, or the bmc() keyword case handled above, is
                                // parsed with the invariant culture, so literals must be in
                                // invariant form whatever the machine culture is.
                                now = DateTime.Parse(destinationValue, CultureInfo.InvariantCulture);
                            }
                        }
                    }
                    // Dispatch uses the lower-cased name, so the ImportMessages names compared
                    // here must be lower case to match.
                    string functionKey = columnName.ToLower();
                    if (functionKey == ImportMessages.bmf())
                    {
                        // The second argument is a segment index counted from the end of a
                        // backslash-separated value.
                        string segmentText = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        int segmentIndex;
                        if (!string.IsNullOrEmpty(destinationValue) && int.TryParse(segmentText, out segmentIndex))
                        {
                            string str7 = destinationValue;
                            char[] separator = new char[] { '\\' };
                            string[] strArray2 = str7.Split(separator);
                            var strArrayLength = strArray2.Length;
                            // strArrayLength counts down from the part count, so index 0 picks the
                            // last part. For "C:\a\b\c.txt" there are 4 parts: index 0 gives
                            // "c.txt", 1 gives "b" and 3 gives "C:". An index past the first part
                            // leaves the result empty without setting ParseFailed.
                            foreach (string str8 in strArray2)
                            {
                                if ((strArrayLength - 1) == segmentIndex)
                                {
                                    str = str8.Trim();
                                }
                                strArrayLength--;
                            }
                        }
                        else
                        {
                            // Reached when the source is empty or the index is not an integer.
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmg())
                    {
                        // Keeps the first n characters: "abcdef" with 3 gives "abc", and any n at
                        // or beyond the length returns the whole value. A negative n makes
                        // Substring throw, which the outer catch records.
                        string lengthText = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        int length;
                        if (!string.IsNullOrEmpty(destinationValue) && int.TryParse(lengthText, out length))
                        {
                            if (length < destinationValue.Length)
                            {
                                str = destinationValue.Substring(0, length);
                            }
                            else
                            {
                                str = destinationValue;
                            }
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmh())
                    {
                        string lengthText = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        int length;
                        if (!string.IsNullOrEmpty(destinationValue) && int.TryParse(lengthText, out length))
                        {
                            if (length < destinationValue.Length)
                            {
                                // Keeps the last n characters: "abcdef" with 2 gives "ef". An n at
                                // or beyond the length returns the whole value.
                                str = destinationValue.Substring(destinationValue.Length - length, length);
                            }
                            else
                            {
                                str = destinationValue;
                            }
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmi())
                    {
                        // Drops the first n characters: "abcdef" with 2 gives "cdef". Unlike the
                        // two functions above, an n at or beyond the length counts as a failure.
                        string lengthText = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        int length;
                        if (!string.IsNullOrEmpty(destinationValue) && int.TryParse(lengthText, out length))
                        {
                            if (length < destinationValue.Length)
                            {
                                str = destinationValue.Substring(length, destinationValue.Length - length);
                            }
                            else
                            {
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmj())
                    {
                        // Drops the last n characters: "abcdef" with 2 gives "abcd". An n at or
                        // beyond the length is a failure.
                        string lengthText = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        int length;
                        if (!string.IsNullOrEmpty(destinationValue) && int.TryParse(lengthText, out length))
                        {
                            if (length < destinationValue.Length)
                            {
                                str = destinationValue.Substring(0, destinationValue.Length - length);
                            }
                            else
                            {
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmk())
                    {
                        // Conditional choice. Argument two names a condition, followed by
                        // comparison text between the bln() and blu() markers. Arguments three and
                        // four are the results for a match and for no match. Missing arguments
                        // throw IndexOutOfRangeException, which the catch below turns into a
                        // failure.
                        try
                        {
                            var destinationSubStr = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                            if (destinationSubStr.Contains(ImportMessages.bln()) && destinationSubStr.Contains(ImportMessages.blu()))
                            {
                                int ltIndex = destinationSubStr.IndexOf(ImportMessages.bln());
                                int rtIndex = destinationSubStr.IndexOf(ImportMessages.blu());
                                // The comparison text starts one character after the start of the
                                // bln() marker and ends before blu(). The condition name is
                                // whatever precedes the marker. If blu() comes first, Substring
                                // throws and the catch handles it.
                                var split = destinationSubStr.Substring(ltIndex + 1, rtIndex - ltIndex - 1);
                                destinationSubStr = destinationSubStr.Substring(0, ltIndex);
                                split = split.Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                                // Both outcome arguments go through the same lower-casing and
                                // property-reference resolution as the first argument, so either
                                // may name a file property or a field.
                                var destinationValueFirst = strArray[2].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                                var destinationValueSecond = strArray[3].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                                if (destinationValueFirst.Contains(ImportMessages.bln()) && destinationValueFirst.Contains(ImportMessages.blu()))
                                {
                                    destinationValueFirst = destinationValueFirst.ToLower();
                                }
                                if (destinationValueSecond.Contains(ImportMessages.bln()) && destinationValueSecond.Contains(ImportMessages.blu()))
                                {
                                    destinationValueSecond = destinationValueSecond.ToLower();
                                }
                                if (!string.IsNullOrEmpty(destinationValueFirst))
                                {
                                    if (destinationValueFirst.Contains(ImportMessages.blv()))
                                    {
                                        destinationValueFirst = this.GetPropertyValue(destinationValueFirst.Substring(0, destinationValueFirst.LastIndexOf('.')), ImportMessages.blw(), null, fPath);
                                    }
                                    else if (destinationValueFirst.Contains(ImportMessages.blx()))
                                    {
                                        destinationValueFirst = this.GetPropertyValue(destinationValueFirst.Substring(0, destinationValueFirst.LastIndexOf('.')), ImportMessages.bjv(), fieldProperties, fPath);
                                    }
                                }

                                if (!string.IsNullOrEmpty(destinationValueSecond))
                                {
                                    if (destinationValueSecond.Contains(ImportMessages.blv()))
                                    {
                                        destinationValueSecond = this.GetPropertyValue(destinationValueSecond.Substring(0, destinationValueSecond.LastIndexOf('.')), ImportMessages.blw(), null, fPath);
                                    }
                                    else if (destinationValueSecond.Contains(ImportMessages.blx()))
                                    {
                                        destinationValueSecond = this.GetPropertyValue(destinationValueSecond.Substring(0, destinationValueSecond.LastIndexOf('.')), ImportMessages.bjv(), fieldProperties, fPath);
                                    }
                                }
                                // An unrecognised condition name leaves the result empty without
                                // setting ParseFailed.
                                string conditionKey = destinationSubStr.ToLower();
                                if (conditionKey == ImportMessages.bmt())
                                {
                                    // StartsWith with a string argument compares with the current
                                    // culture and is case-sensitive.
                                    if (destinationValue.StartsWith(split))
                                    {
                                        str = destinationValueFirst;
                                    }
                                    else
                                    {
                                        str = destinationValueSecond;
                                    }
                                }
                                else if (conditionKey == ImportMessages.bmu())
                                {
                                    // string.Compare with ignoreCase true makes this an equality
                                    // test that ignores case, using the current culture.
                                    var result = string.Compare(destinationValue, split, true);
                                    if (result.Equals(0))
                                    {
                                        str = destinationValueFirst;
                                    }
                                    else
                                    {
                                        str = destinationValueSecond;
                                    }
                                }
                                else if (conditionKey == ImportMessages.bmv())
                                {
                                    // EndsWith with a string argument is culture-sensitive and
                                    // case-sensitive, like the StartsWith test above.
                                    if (destinationValue.EndsWith(split))
                                    {
                                        str = destinationValueFirst;
                                    }
                                    else
                                    {
                                        str = destinationValueSecond;
                                    }
                                }
                            }
                            else
                            {
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                        catch
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bml())
                    {
                        // Day of month, 1 to 31, taken from the parsed source date, or from the
                        // current time when the function is not in KnownFieldNames.
                        str = now.Day.ToString();
                    }
                    else if (functionKey == ImportMessages.bmm())
                    {
                        // The requested format is upper-cased and must equal one of bmw(), bmx()
                        // or bmy() before it is used as a DateTime format string. Any other format
                        // is a failure.
                        string format = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters).ToUpper();
                        if ((string.Equals(format, ImportMessages.bmw(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(format, ImportMessages.bmx(), StringComparison.InvariantCultureIgnoreCase)) || string.Equals(format, ImportMessages.bmy(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            str = now.ToString(format);
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmn())
                    {
                        // The second argument is passed straight to DateTime.ToString as a custom
                        // format. An invalid format throws FormatException into the outer catch.
                        string _containsCustomFormat = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        str = now.ToString(_containsCustomFormat);
                    }
                    else if (functionKey == ImportMessages.bmo())
                    {
                        // Lower-cased, and accepted only when it equals bmz() or bna().
                        string str10 = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters).ToLower();
                        if (string.Equals(str10, ImportMessages.bmz(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(str10, ImportMessages.bna(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            str = now.ToString(str10);
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bmp())
                    {
                        // Number of whole days between the source date in now and a second date
                        // given as the bmc() keyword, a file property, a field reference or a
                        // literal. An empty second argument leaves the result empty without
                        // touching ParseFailed.
                        TimeSpan timeSpan = TimeSpan.Zero;
                        DateTime currentDate = DateTime.Now;
                        double elapsedDays = 0.0;
                        string _currentDate = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        if (!string.IsNullOrEmpty(_currentDate))
                        {
                            try
                            {
                                if (string.Equals(_currentDate, ImportMessages.bmc(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    currentDate = DateTime.Now;
                                }
                                else
                                {
                                    if (_currentDate.Contains(ImportMessages.bln()) && _currentDate.Contains(ImportMessages.blu()))
                                    {
                                        _currentDate = _currentDate.ToLower();
                                    }
                                    if (_currentDate.Contains(ImportMessages.blv()))
                                    {
                                        // File-property dates are fetched with type bka() and
                                        // parsed with the current culture, matching how
                                        // GetPropertyValue formats them.
                                        _currentDate = this.GetPropertyValue(_currentDate.Substring(0, _currentDate.LastIndexOf('.')), ImportMessages.bka(), null, fPath);
                                        currentDate = DateTime.Parse(_currentDate, CultureInfo.CurrentCulture);
                                    }
                                    else if (_currentDate.Contains(ImportMessages.blx()))
                                    {
                                        _currentDate = this.GetPropertyValue(_currentDate.Substring(0, _currentDate.LastIndexOf('.')), ImportMessages.bjv(), fieldProperties, fPath);
                                        // Field dates use the same DateFormat rule as the source
                                        // value, falling back to invariant free parsing when no
                                        // format is set or it equals bme().
                                        if (string.IsNullOrEmpty(dateTimeFormat) || string.Equals(dateTimeFormat, ImportMessages.bme(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            currentDate = DateTime.Parse(_currentDate, CultureInfo.InvariantCulture);
                                        }
                                        else
                                        {
                                            currentDate = DateTime.ParseExact(_currentDate, dateTimeFormat, CultureInfo.InvariantCulture);
                                        }
                                    }
                                    else
                                    {
                                        currentDate = DateTime.Parse(_currentDate, CultureInfo.InvariantCulture);
                                    }
                                }
                                // The later date is always subtracted from the earlier one, so the
                                // span is never negative.
                                int comparison = DateTime.Compare(now, currentDate);
                                if (comparison < 0)
                                {
                                    timeSpan = currentDate.Subtract(now);
                                }
                                else if (comparison == 0)
                                {
                                    timeSpan = TimeSpan.Zero;
                                }
                                else if (comparison > 0)
                                {
                                    timeSpan = now.Subtract(currentDate);
                                }
                                // Math.Round defaults to banker's rounding: 2.6 days gives 3, 2.5
                                // gives 2 and 3.5 gives 4.
                                elapsedDays = Math.Round(timeSpan.TotalDays);
                                // Removing a leading '-' guards the text form against any signed
                                // value.
                                str = elapsedDays.ToString().TrimStart(new char[] { '-' });
                            }
                            catch
                            {
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                    }
                    else if (functionKey == ImportMessages.bmq())
                    {
                        // Argument two holds the separator characters and argument three a 1-based
                        // item index. A missing argument throws into the outer catch.
                        string splitChar = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        string strIndex = strArray[2].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        if (!string.IsNullOrEmpty(destinationValue) && !string.IsNullOrEmpty(splitChar))
                        {
                            // The whole separator text must occur in the value, yet the split
                            // below treats each of its characters as a separate separator.
                            if (destinationValue.Contains(splitChar))
                            {
                                int index;
                                if (int.TryParse(strIndex, out index))
                                {
                                    // Empty items are removed, so "a--b-c" split on "-" gives a,
                                    // b, c, and index 2 returns "b".
                                    string[] exValue = destinationValue.Split(splitChar.ToArray<char>(), StringSplitOptions.RemoveEmptyEntries);
                                    // Index 0 is treated as 1, the first item. A negative index
                                    // fails the range test below, and indexing with it throws into
                                    // the outer catch.
                                    if (index.Equals(0))
                                    {
                                        index++;
                                    }
                                    // An index beyond the item count, or a non-numeric index,
                                    // leaves the result empty without setting ParseFailed.
                                    if (exValue.Count<string>() >= index)
                                    {
                                        str = exValue[index - 1];
                                    }
                                }
                            }
                            else
                            {
                                // The value does not contain the separator text, so nothing is
                                // extracted.
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                    }
                    else if (functionKey == ImportMessages.bmr())
                    {
                        // Argument two is a regular expression. It gets the same bly() and bma()
                        // substitutions as literal values before it is compiled.
                        string pattern = strArray[1].Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                        if (pattern.Contains(ImportMessages.bly()))
                        {
                            pattern = pattern.Replace(ImportMessages.bly(), ImportMessages.blz());
                        }
                        if (pattern.Contains(ImportMessages.bma()))
                        {
                            pattern = pattern.Replace(ImportMessages.bma(), ImportMessages.bmb());
                        }
                        try
                        {
                            if (!(string.IsNullOrEmpty(destinationValue) || string.IsNullOrEmpty(pattern)))
                            {
                                // Returns the first non-empty match. Empty matches, which a
                                // pattern that can match nothing produces, are skipped. If no
                                // match qualifies, the result stays empty and ParseFailed is left
                                // unchanged.
                                foreach (Match match in new Regex(pattern, RegexOptions.CultureInvariant).Matches(destinationValue))
                                {
                                    if (match.Success && (!string.IsNullOrEmpty(match.Value)))
                                    {
                                        str = match.Value;
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                ParseFailed = true;
                                str = string.Empty;
                            }
                        }
                        catch
                        {
                            // An invalid pattern makes the Regex constructor throw
                            // ArgumentException, which ends here as a failure.
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else if (functionKey == ImportMessages.bms())
                    {
                        // Concatenation splits the raw argument text on commas itself, not the
                        // bls() split used above, so a comma inside any part always starts a new
                        // part.
                        string[] strArray3 = str4.Split(new char[] { ',' });
                        if (strArray3.Count<string>() > 0)
                        {
                            foreach (string str12 in strArray3)
                            {
                                String str13 = str12;
                                str13 = str13.Trim().TrimStart(TrimCharacters).TrimEnd(TrimCharacters);
                                if (str13.Contains(ImportMessages.bly()))
                                {
                                    str13 = str13.Replace(ImportMessages.bly(), ImportMessages.blz());
                                }
                                if (str13.Contains(ImportMessages.bma()))
                                {
                                    str13 = str13.Replace(ImportMessages.bma(), ImportMessages.bmb());
                                }
                                if (str13.Contains(ImportMessages.bln()) && str13.Contains(ImportMessages.blu()))
                                {
                                    str13 = str13.ToLower();
                                }
                                if (str13.Contains(ImportMessages.blv()))
                                {
                                    // File-property parts use type bka() and field parts use
                                    // bjv(), and each part is appended in its written order.
                                    str13 = this.GetPropertyValue(str13.Substring(0, str13.LastIndexOf('.')), ImportMessages.bka(), null, fPath);
                                }
                                else if (str13.Contains(ImportMessages.blx()))
                                {
                                    str13 = this.GetPropertyValue(str13.Substring(0, str13.LastIndexOf('.')), ImportMessages.bjv(), fieldProperties, fPath);
                                }
                                str += str13;
                            }
                        }
                        else
                        {
                            ParseFailed = true;
                            str = string.Empty;
                        }
                    }
                    else
                    {
                        // Unrecognised function names return the expression rebuilt from the name
                        // and arguments joined with blz() and bmb(). No row is recorded for them.
                        flag = true;
                        str = columnName + ImportMessages.blz() + str4 + ImportMessages.bmb();
                    }
                    // Any non-empty result clears ParseFailed, even when an earlier step set it.
                    // An empty result with no failure branch leaves the flag as it was.
                    if (!string.IsNullOrEmpty(str))
                    {
                        ParseFailed = false;
                    }
                    if (!flag)
                    {
                        // The status column receives bei() when parsing failed and bnb()
                        // otherwise. The first column repeats the expression as name, blz(),
                        // arguments and bmb().
                        if (object.Equals(ParseFailed, true))
                        {
                            this.OutputTable.Rows.Add(new string[] { columnName + ImportMessages.blz() + str4 + ImportMessages.bmb(), str, ImportMessages.bei() });
                        }
                        else
                        {
                            this.OutputTable.Rows.Add(new string[] { columnName + ImportMessages.blz() + str4 + ImportMessages.bmb(), str, ImportMessages.bnb() });
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Rows added here carry the exception message as their status. Adding a row with a
                // mismatched column count would itself throw out of this handler.
                ParseFailed = true;
                this.OutputTable.Rows.Add(new string[] { columnName + ImportMessages.blz() + str4 + ImportMessages.bmb(), str, exception.Message });
            }
            return str;
        }

        /// <summary>
        /// Returns one property value as text, or an empty string on any failure or unknown name.
        /// Type bjv() reads a field dictionary. Type bka() reads path parts, file times and OLE
        /// summary properties of the file at filePath. Any other type returns empty. Failures are
        /// logged through ErrorLog and never thrown to the caller.
        /// </summary>
        public string GetPropertyValue(string propertyName, string propertyType, Dictionary<string, object> properties, string filePath)
        {
            string str = string.Empty;
            string destinationValue = string.Empty;
            string valueToReturn = string.Empty;
            string fPath = string.Empty;
            string columnName = string.Empty;
            DSOFile._OleDocumentProperties _OlPro = null;
            Dictionary<string, object> fieldProperties = null;

            try
            {
                // From here columnName holds the file path and fPath holds the property name, so
                // the branches below read them in that sense.
                str = propertyType;
                columnName = filePath;
                fPath = propertyName;
                fieldProperties = properties;
                if (string.Equals(str.Trim(), ImportMessages.bjv(), StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // Without a dictionary the result is empty. A missing key throws
                        // KeyNotFoundException and a null value throws on ToString; both are
                        // logged and also return empty.
                        if (fieldProperties == null)
                        {
                            valueToReturn = ImportMessages.bjw();
                        }
                        else
                        {
                            destinationValue = fieldProperties[fPath.Trim()].ToString();
                        }
                        return destinationValue;
                    }
                    catch (Exception exd)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bjx(), exd.Message);
                        valueToReturn = ImportMessages.bjy() + fPath + ImportMessages.bjz();
                        return destinationValue;
                    }
                }
                if (string.Equals(str.Trim(), ImportMessages.bka(), StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // The document properties are opened before the key is examined, so even
                        // path-only keys need the file to open. If opening throws, the catch logs
                        // it and the result is empty.
                        _OlPro = OpenDocumentProperties(columnName);
                        string propertyKey = fPath.Trim().ToLower();
                        if (propertyKey == ImportMessages.bev())
                        {
                            destinationValue = GetPathSegment(true, columnName);
                        }
                        else if (propertyKey == ImportMessages.bkb())
                        {
                            // Text after the last bdq() in the path. If bdq() is absent,
                            // LastIndexOf returns -1, so the whole path is returned.
                            destinationValue = columnName.Substring(columnName.LastIndexOf(ImportMessages.bdq()) + 1);
                        }
                        else if (propertyKey == ImportMessages.bkc())
                        {
                            destinationValue = GetPathSegment(false, columnName);
                        }
                        else if (propertyKey == ImportMessages.bkd())
                        {
                            destinationValue = columnName;
                        }
                        else if (propertyKey == ImportMessages.bke())
                        {
                            // Text before the last bdq(). If bdq() is absent, Substring(0, -1)
                            // throws and the value ends up empty.
                            destinationValue = columnName.Substring(0, columnName.LastIndexOf(ImportMessages.bdq()));
                        }
                        else if (propertyKey == ImportMessages.bkf())
                        {
                            destinationValue = _OlPro.SummaryProperties.Author;
                        }
                        else if (propertyKey == ImportMessages.bkg())
                        {
                            destinationValue = _OlPro.SummaryProperties.Category;
                        }
                        else if (propertyKey == ImportMessages.bkh())
                        {
                            destinationValue = _OlPro.SummaryProperties.Comments;
                        }
                        else if (propertyKey == ImportMessages.bki())
                        {
                            destinationValue = _OlPro.SummaryProperties.Company;
                        }
                        else if (propertyKey == ImportMessages.bkj())
                        {
                            destinationValue = _OlPro.SummaryProperties.Keywords;
                        }
                        else if (propertyKey == ImportMessages.bkk())
                        {
                            destinationValue = _OlPro.SummaryProperties.Manager;
                        }
                        else if (propertyKey == ImportMessages.bkl())
                        {
                            destinationValue = _OlPro.SummaryProperties.Subject;
                        }
                        else if (propertyKey == ImportMessages.bkm())
                        {
                            destinationValue = _OlPro.SummaryProperties.Title;
                        }
                        else if (propertyKey == ImportMessages.bkn())
                        {
                            // Both date forms use the current culture's ToString output.
                            // ApplyFunction later parses this text with the current culture.
                            if (this.UseFullDateTime)
                            {
                                destinationValue = File.GetCreationTime(columnName).ToString();
                            }
                            else
                            {
                                destinationValue = File.GetCreationTime(columnName).ToShortDateString();
                            }
                        }
                        else if (propertyKey == ImportMessages.bko())
                        {
                            if (this.UseFullDateTime)
                            {
                                destinationValue = File.GetLastWriteTime(columnName).ToString();
                            }
                            else
                            {
                                destinationValue = File.GetLastWriteTime(columnName).ToShortDateString();
                            }
                        }
                        else if (propertyKey == ImportMessages.bkp())
                        {
                            var extendedFileInfo = new FileInfo(columnName);
                            destinationValue = extendedFileInfo.Extension;
                        }
                        else if (propertyKey == ImportMessages.bkq())
                        {
                            destinationValue = _OlPro.SummaryProperties.ApplicationName;
                        }
                        else if (propertyKey == ImportMessages.bkr())
                        {
                            // Numeric summary counts are turned into text with the current
                            // culture's default integer format.
                            destinationValue = _OlPro.SummaryProperties.ByteCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bks())
                        {
                            destinationValue = _OlPro.SummaryProperties.CharacterCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bkt())
                        {
                            destinationValue = _OlPro.SummaryProperties.CharacterCountWithSpaces.ToString();
                        }
                        else if (propertyKey == ImportMessages.bku())
                        {
                            // Null dates and a null thumbnail become empty strings rather than
                            // throwing on ToString.
                            if (_OlPro.SummaryProperties.DateCreated != null)
                            {
                                destinationValue = _OlPro.SummaryProperties.DateCreated.ToString();
                            }
                            else
                            {
                                destinationValue = "";
                            }
                        }
                        else if (propertyKey == ImportMessages.bkv())
                        {
                            if (_OlPro.SummaryProperties.DateLastPrinted != null)
                            {
                                destinationValue = _OlPro.SummaryProperties.DateLastPrinted.ToString();
                            }
                            else
                            {
                                destinationValue = "";
                            }
                        }
                        else if (propertyKey == ImportMessages.bkw())
                        {
                            if (_OlPro.SummaryProperties.DateLastSaved != null)
                            {
                                destinationValue = _OlPro.SummaryProperties.DateLastSaved.ToString();
                            }
                            else
                            {
                                destinationValue = "";
                            }
                        }
                        else if (propertyKey == ImportMessages.bkx())
                        {
                            destinationValue = _OlPro.SummaryProperties.HiddenSlideCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bky())
                        {
                            destinationValue = _OlPro.SummaryProperties.LastSavedBy;
                        }
                        else if (propertyKey == ImportMessages.bkz())
                        {
                            destinationValue = _OlPro.SummaryProperties.LineCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bla())
                        {
                            destinationValue = _OlPro.SummaryProperties.MultimediaClipCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.blb())
                        {
                            destinationValue = _OlPro.SummaryProperties.NoteCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.blc())
                        {
                            destinationValue = _OlPro.SummaryProperties.PageCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bld())
                        {
                            destinationValue = _OlPro.SummaryProperties.ParagraphCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.ble())
                        {
                            destinationValue = _OlPro.SummaryProperties.PresentationFormat;
                        }
                        else if (propertyKey == ImportMessages.blf())
                        {
                            destinationValue = _OlPro.SummaryProperties.RevisionNumber;
                        }
                        else if (propertyKey == ImportMessages.blg())
                        {
                            destinationValue = _OlPro.SummaryProperties.SharedDocument.ToString();
                        }
                        else if (propertyKey == ImportMessages.blh())
                        {
                            destinationValue = _OlPro.SummaryProperties.SlideCount.ToString();
                        }
                        else if (propertyKey == ImportMessages.bli())
                        {
                            destinationValue = _OlPro.SummaryProperties.Template;
                        }
                        else if (propertyKey == ImportMessages.blj())
                        {
                            if (_OlPro.SummaryProperties.Thumbnail != null)
                            {
                                destinationValue = _OlPro.SummaryProperties.Thumbnail.ToString();
                            }
                            else
                            {
                                destinationValue = "";
                            }
                        }
                        else if (propertyKey == ImportMessages.blk())
                        {
                            destinationValue = _OlPro.SummaryProperties.TotalEditTime.ToString();
                        }
                        else if (propertyKey == ImportMessages.bll())
                        {
                            destinationValue = _OlPro.SummaryProperties.Version;
                        }
                        else if (propertyKey == ImportMessages.blm())
                        {
                            destinationValue = _OlPro.SummaryProperties.WordCount.ToString();
                        }
                        else
                        {
                            // An unrecognised property name records bln(), the name and blo() in
                            // valueToReturn. The non-empty check at the end then forces an empty
                            // result.
                            destinationValue = "";
                            valueToReturn = ImportMessages.bln() + fPath.Trim() + ImportMessages.blo();
                        }
                    }
                    catch (Exception exf)
                    {
                        // The exception message is stored in valueToReturn, so the end of the
                        // method returns empty even if a value was partly read.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.blp(), new object[] { columnName, fPath, exf.Message });
                        valueToReturn = exf.Message;
                    }
                    // Runs after the inner try and its catch-all, so the opened properties are
                    // closed whether or not the lookup succeeded.
                    if (_OlPro != null)
                    {
                        CloseDocumentProperties(_OlPro);
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures outside the inner handlers, for example a null propertyType
                // failing on Trim, and returns empty.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.blq(), new object[] { columnName, fPath, ex.Message });
                destinationValue = string.Empty;
            }
            // valueToReturn is set only by failure paths, so any text in it means the caller
            // receives an empty string.
            if (!string.IsNullOrEmpty(valueToReturn))
            {
                destinationValue = string.Empty;
            }

            return destinationValue;
        }

        /// <summary>
        /// Decodes percent-escaped text with Uri.UnescapeDataString first. If that throws, it logs
        /// the failure and tries HttpUtility.UrlDecode, which also turns '+' into a space. It
        /// returns empty only if the fallback throws too.
        /// </summary>
        private string DecodeUrl(string encodedValue)
        {
            string str = string.Empty;
            try
            {
                str = Uri.UnescapeDataString(encodedValue);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bju(), new object[] { encodedValue, ex.Message });
                try
                {
                    str = HttpUtility.UrlDecode(encodedValue);
                }
                catch (Exception)
                {
                    str = string.Empty;
                }
            }
            return str;
        }

        /// <summary>
        /// Builds ResultTable with four string columns. The composite primary key on the bji() and
        /// п() columns is what lets UpdateResultRow find rows with Rows.Find, so this must run
        /// first. Errors are logged, not thrown.
        /// </summary>
        private void CreateResultTable()
        {
            try
            {
                this.ResultTable = new DataTable();
                this.ResultTable.Columns.Add(new DataColumn(ImportMessages.bji(), typeof(string)));
                this.ResultTable.Columns.Add(new DataColumn(ImportMessages.bjj(), typeof(string)));
                this.ResultTable.Columns.Add(new DataColumn(ImportMessages.bjk(), typeof(string)));
                this.ResultTable.Columns.Add(new DataColumn(ImportMessages.п(), typeof(string)));
                this.ResultTable.PrimaryKey = new DataColumn[] { this.ResultTable.Columns[ImportMessages.bji()], this.ResultTable.Columns[ImportMessages.п()] };
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bjt(), exception.Message);
            }
        }

        /// <summary>
        /// Inserts or updates the ResultTable row for the pair (name, key) and leaves CurrentRow
        /// pointing at it. It does nothing while ResultTable is null, and errors are logged rather
        /// than thrown.
        /// </summary>
        public void UpdateResultRow(string name, string key, DateTime timestamp, string value)
        {
            DataRow row = null;
            try
            {
                if (this.ResultTable != null)
                {
                    // The lookup values must follow the primary-key column order set in
                    // CreateResultTable: name first, then key.
                    row = this.ResultTable.Rows.Find(new object[] { name, key });
                    if (row == null)
                    {
                        this.CurrentRow = this.ResultTable.NewRow();
                        this.CurrentRow[ImportMessages.bji()] = name;
                        // The timestamp is stored as UTC text in the bjr() format. A timestamp of
                        // unspecified kind is treated as local time by ToUniversalTime.
                        this.CurrentRow[ImportMessages.bjj()] = timestamp.ToUniversalTime().ToString(ImportMessages.bjr());
                        this.CurrentRow[ImportMessages.bjk()] = value;
                        this.CurrentRow[ImportMessages.п()] = key;
                        this.ResultTable.Rows.Add(this.CurrentRow);
                        // AcceptChanges after each insert or edit marks every row Unchanged, so
                        // the table keeps no pending RowState history.
                        this.ResultTable.AcceptChanges();
                    }
                    else
                    {
                        // An existing row keeps its name and key. Only the timestamp and value
                        // columns are overwritten.
                        this.CurrentRow = row;
                        this.CurrentRow[ImportMessages.bjj()] = timestamp.ToUniversalTime().ToString(ImportMessages.bjr());
                        this.CurrentRow[ImportMessages.bjk()] = value;
                        this.ResultTable.AcceptChanges();
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bjs(), exception.Message);
            }
        }
    }
}
