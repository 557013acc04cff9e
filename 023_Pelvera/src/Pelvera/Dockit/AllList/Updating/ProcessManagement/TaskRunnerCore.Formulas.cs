using Microsoft.SharePoint.Client;
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Web.Services.Protocols;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using Pelvera.SharePoint.Remoting.RequestManagement;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica.Exporting;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Returns the text result of applying functionName to expression, using metadata as the
        /// row that field references are read from. Text functions give an empty string when their
        /// input cannot be used. An unknown function returns the call text unchanged. Date parsing
        /// and other exceptions are caught at the bottom of the method, logged as a row with the
        /// exception message, and leave the result empty or partly built. The result is always a
        /// string and never null.
        /// </summary>
        private string SolveFormula(string functionName, string expression, DataRow metadata)
        {
            // Filled only when functionName is in dayFunctionList. The datediff branch reads it
            // later to parse its second, metadata-based operand.
            string dateFormat = string.Empty;
            string calculationResult = string.Empty;
            DataRow sourceRow = metadata;
            // Set only by the default branch. When set, no _errorList row is added, so unknown
            // functions are passed through without being logged.
            bool IsFormulaInvalid = false;
            string firstOperand = string.Empty;
            PropertyType firstPropertyType = PropertyType.CustomProperty;
            // Keeps the current time unless the function is in dayFunctionList and the first
            // operand parses. The day, month, year, weekday and datediff branches read this value
            // either way.
            DateTime firstDateTime = DateTime.Now;
            // Stays null for textcombination, which splits the raw expression itself. Every other
            // branch reads its arguments from this array by index.
            string[] formula = null;
            try
            {
                // A null or empty expression skips all work. The method then returns an empty
                // string and adds no log row.
                if (!string.IsNullOrEmpty(expression))
                {
                    // textcombination uses comma-separated parts rather than bracketed arguments,
                    // so it skips the operand parsing and date conversion below.
                    if (!string.Equals(functionName, "textcombination", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Splits at every bracketed span. With ExplicitCapture the group does not
                        // capture, so Split drops the bracketed text and keeps only the text
                        // around it. For example, "A[x]B[y]C" gives "A", "B", "C", and formula[1],
                        // formula[2] and so on become the function's further arguments.
                        formula = new Regex("\\[(.*?)\\]", RegexOptions.ExplicitCapture | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant).Split(expression);
                        // The first operand is the text before the first bracket, trimmed of
                        // whitespace and then of the trimCharater characters at both ends.
                        firstOperand = formula[0].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                        // Operands holding a braced field reference are lowercased.
                        // ValueFromSource then looks up the DataRow column by the lowercased name,
                        // braces included.
                        if (firstOperand.Contains("{") && firstOperand.Contains("}"))
                        {
                            firstOperand = firstOperand.ToLower();
                        }
                        //Check the Operand belongs to which source like File, Metadata etc
                        if (firstOperand.Contains(".[File]"))
                        {
                            // The field name is everything before the last dot. ValueFromSource
                            // returns a value only for the Metadata type, so the File type gives
                            // an empty operand here.
                            firstOperand = ValueFromSource(firstOperand.Substring(0, firstOperand.LastIndexOf('.')), "File", null);
                            firstPropertyType = PropertyType.FileProperty;
                        }
                        else if (firstOperand.Contains(".[Metadata]"))
                        {
                            // Reads the named column from the row passed in. A missing row or
                            // column gives an empty operand and sets _error in ValueFromSource.
                            firstOperand = ValueFromSource(firstOperand.Substring(0, firstOperand.LastIndexOf('.')), "Metadata", sourceRow);
                            firstPropertyType = PropertyType.MetaDataProperty;
                        }
                        else
                        {
                            // A literal operand may hold the escaped forms &gt; and &lt;, which
                            // are turned back into > and < before use.
                            if (firstOperand.Contains("&gt;"))
                            {
                                firstOperand = firstOperand.Replace("&gt;", ">");
                            }
                            if (firstOperand.Contains("&lt;"))
                            {
                                firstOperand = firstOperand.Replace("&lt;", "<");
                            }
                        }

                        // Only functions listed in dayFunctionList get the first operand parsed as
                        // a date. A parse failure throws and is reported by the outer catch as a
                        // log row carrying the exception message.
                        if (dayFunctionList.Contains(functionName, StringComparer.InvariantCultureIgnoreCase))
                        {
                            if (_taskSettings != null)
                            {
                                // dateFormat stays empty when there are no task settings. That
                                // choice sends metadata dates down the invariant-culture Parse
                                // path below.
                                dateFormat = _taskSettings.Lookup.DateFormat;
                            }

                            //CONVERT Custom Value or Global Now into a Datetime
                            if (string.Equals(firstOperand, "NOW", StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime now = DateTime.Now;
                                // Formatting Now with the default pattern and parsing it back in
                                // the current culture drops the fractional seconds, so "NOW" is
                                // exact only to the second.
                                firstDateTime = DateTime.Parse(now.ToString(), CultureInfo.CurrentCulture);
                            }
                            else if (firstPropertyType == PropertyType.CustomProperty)
                            {
                                // Literal dates typed into the formula are parsed with the
                                // invariant culture, not the machine's regional settings.
                                firstDateTime = DateTime.Parse(firstOperand, CultureInfo.InvariantCulture);
                            }
                            else if (firstPropertyType == PropertyType.MetaDataProperty)
                            {
                                //Special Handling for Text and Datafunctions applied metadata
                                if (string.Equals(functionName, "Text", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // For Text on a metadata date, the stored value may contain a
                                    // time of day, so the parse pattern joins the configured date
                                    // and time formats.
                                    string userDefinedDateTimeFormat;
                                    string userDateFormat = _taskSettings.Lookup.DateFormat;
                                    string userTimeFormat = _taskSettings.Lookup.TimeFormat;
                                    if (!(string.IsNullOrEmpty(userDateFormat)) && !(string.IsNullOrEmpty(userTimeFormat)))
                                    {
                                        // For example, "dd/MM/yyyy" and "HH:mm" give the single
                                        // pattern "dd/MM/yyyy HH:mm", and the metadata value must
                                        // then contain both parts.
                                        userDefinedDateTimeFormat = userDateFormat + " " + userTimeFormat;
                                    }
                                    else if (string.IsNullOrEmpty(userDateFormat))
                                    {
                                        // With no date format, the time format alone is used as
                                        // the pattern. If both formats are empty, this yields the
                                        // empty string.
                                        userDefinedDateTimeFormat = userTimeFormat;
                                    }
                                    else if (string.IsNullOrEmpty(userTimeFormat))
                                    {
                                        userDefinedDateTimeFormat = userDateFormat;
                                    }
                                    else
                                    {
                                        userDefinedDateTimeFormat = string.Empty;
                                    }
                                    // An empty pattern or the "server regional setting" option
                                    // means there is no fixed pattern, so a flexible
                                    // invariant-culture Parse is used instead.
                                    if (string.IsNullOrEmpty(userDefinedDateTimeFormat) || string.Equals(userDefinedDateTimeFormat, "server regional setting", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        firstDateTime = DateTime.Parse(firstOperand, CultureInfo.InvariantCulture);
                                    }
                                    else
                                    {
                                        // ParseExact throws unless the metadata text matches the
                                        // combined pattern exactly. The outer catch turns that
                                        // into a logged failure.
                                        firstDateTime = DateTime.ParseExact(firstOperand, userDefinedDateTimeFormat, CultureInfo.InvariantCulture);
                                    }
                                }
                                else if (string.IsNullOrEmpty(dateFormat) || string.Equals(dateFormat, "Server Regional setting", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    firstDateTime = DateTime.Parse(firstOperand, CultureInfo.InvariantCulture);
                                }
                                else
                                {
                                    firstDateTime = DateTime.ParseExact(firstOperand, dateFormat, CultureInfo.InvariantCulture);
                                }
                            }
                            else
                            {
                                // Operands from the File source, which arrive here as empty
                                // strings, are parsed with the invariant culture.
                                firstDateTime = DateTime.Parse(firstOperand, CultureInfo.InvariantCulture);
                            }
                        }
                    }
                    // The function name is matched in lower case, so "SubstringLeft" and
                    // "substringleft" pick the same branch. Every branch except textcombination
                    // reads its extra arguments from formula by position. An index past the end
                    // throws and is handled by the outer catch.
                    switch (functionName.ToLower())
                    {
                        case "pathsplit":
                            {
                                // The level counts path segments from the right, with 0 meaning
                                // the last segment.
                                string levelInput = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                int level;
                                if (!string.IsNullOrEmpty(firstOperand) && int.TryParse(levelInput, out level))
                                {
                                    string[] pathParts = firstOperand.Split('\\');
                                    int remaining = pathParts.Length;
                                    foreach (string pathPart in pathParts)
                                    {
                                        // remaining starts at the segment count and drops by one
                                        // per segment. The segment at index i is therefore picked
                                        // when count - 1 - i equals level. For "a\b\c" with level
                                        // 1, the loop picks "b". A level outside the range leaves
                                        // the result empty without setting isFormulaError.
                                        if (remaining - 1 == level)
                                        {
                                            calculationResult = pathPart.Trim();
                                        }
                                        remaining--;
                                    }
                                }
                                else
                                {
                                    // An empty operand or a level that is not an integer counts as
                                    // a failed formula.
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "substringleft":
                            {
                                string userInput = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                int substringLeftLength;
                                if (!string.IsNullOrEmpty(firstOperand) && int.TryParse(userInput, out substringLeftLength))
                                {
                                    // A requested length equal to or longer than the text returns
                                    // the whole text. For example, "Report2024" with 6 gives
                                    // "Report", and with 20 gives "Report2024". A negative length
                                    // makes Substring throw into the outer catch.
                                    if (substringLeftLength < firstOperand.Length)
                                    {
                                        calculationResult = firstOperand.Substring(0, substringLeftLength);
                                    }
                                    else
                                    {
                                        calculationResult = firstOperand;
                                    }
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "substringright":
                            {
                                int substringRightlength;
                                string substringRight = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                if (!string.IsNullOrEmpty(firstOperand) && int.TryParse(substringRight, out substringRightlength))
                                {
                                    if (substringRightlength < firstOperand.Length)
                                    {
                                        // Takes the last n characters. For example, "Report2024"
                                        // with 4 gives "2024".
                                        calculationResult = firstOperand.Substring(firstOperand.Length - substringRightlength, substringRightlength);
                                    }
                                    else
                                    {
                                        calculationResult = firstOperand;
                                    }
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "substring":
                            {
                                int startpoint;
                                string substring = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                if (!string.IsNullOrEmpty(firstOperand) && int.TryParse(substring, out startpoint))
                                {
                                    // The argument is a zero-based start index, and everything
                                    // from it to the end is kept. "Report2024" with 6 gives
                                    // "2024". A start at or past the end is a failure, not an
                                    // empty success.
                                    if (startpoint < firstOperand.Length)
                                    {
                                        calculationResult = firstOperand.Substring(startpoint, firstOperand.Length - startpoint);
                                    }
                                    else
                                    {
                                        isFormulaError = true;
                                        calculationResult = "";
                                    }
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "substringexcludingright":
                            {
                                //The subtracted output can never be Negative
                                int substringExcludingRight;
                                string substringExcludingRightLength = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                if (!string.IsNullOrEmpty(firstOperand) && int.TryParse(substringExcludingRightLength, out substringExcludingRight))
                                {
                                    // Removes n characters from the right. "Report2024" with 4
                                    // gives "Report". Removing the whole text or more is treated
                                    // as a failure.
                                    if (substringExcludingRight < firstOperand.Length)
                                    {
                                        calculationResult = firstOperand.Substring(0, firstOperand.Length - substringExcludingRight);
                                    }
                                    else
                                    {
                                        isFormulaError = true;
                                        calculationResult = "";
                                    }
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "textsplit":
                            {
                                try
                                {
                                    // The argument has the form mode{match}, for example
                                    // "leftpart{v2}". formula[2] and formula[3] hold the values to
                                    // return when the test passes and when it fails. A missing
                                    // argument or a bad brace order throws and is caught by this
                                    // branch's own catch.
                                    string position = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                    if (position.Contains("{") && position.Contains("}"))
                                    {
                                        int startPosition = position.IndexOf("{");
                                        int lastPosition = position.IndexOf("}");
                                        // The match text lies between the first "{" and the first
                                        // "}". The mode is the text before the "{".
                                        string userDispalyFileVersion = position.Substring(startPosition + 1, lastPosition - startPosition - 1);
                                        position = position.Substring(0, startPosition);
                                        userDispalyFileVersion = userDispalyFileVersion.Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                        string displayFileVersionYes = formula[2].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                        string displayFileVersionNo = formula[3].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                                        // As with the first operand, braced field references in
                                        // the yes and no values are lowercased so the column
                                        // lookup uses the lowercased name.
                                        if (displayFileVersionYes.Contains("{") && displayFileVersionYes.Contains("}"))
                                        {
                                            displayFileVersionYes = displayFileVersionYes.ToLower();
                                        }
                                        if (displayFileVersionNo.Contains("{") && displayFileVersionNo.Contains("}"))
                                        {
                                            displayFileVersionNo = displayFileVersionNo.ToLower();
                                        }
                                        // The yes and no values may themselves be field
                                        // references, resolved the same way as the first operand.
                                        // Plain text is returned as written.
                                        if (!(string.IsNullOrEmpty(displayFileVersionYes)))
                                        {
                                            if (displayFileVersionYes.Contains(".[File]"))
                                            {
                                                displayFileVersionYes = ValueFromSource(displayFileVersionYes.Substring(0, displayFileVersionYes.LastIndexOf('.')), "File", null);
                                            }
                                            else if (displayFileVersionYes.Contains(".[Metadata]"))
                                            {
                                                displayFileVersionYes = ValueFromSource(displayFileVersionYes.Substring(0, displayFileVersionYes.LastIndexOf('.')), "Metadata", sourceRow);
                                            }
                                        }
                                        if (!(string.IsNullOrEmpty(displayFileVersionNo)))
                                        {
                                            if (displayFileVersionNo.Contains(".[File]"))
                                            {
                                                displayFileVersionNo = ValueFromSource(displayFileVersionNo.Substring(0, displayFileVersionNo.LastIndexOf('.')), "File", null);
                                            }
                                            else if (displayFileVersionNo.Contains(".[Metadata]"))
                                            {
                                                displayFileVersionNo = ValueFromSource(displayFileVersionNo.Substring(0, displayFileVersionNo.LastIndexOf('.')), "Metadata", sourceRow);
                                            }
                                        }

                                        // A mode other than leftpart, wholepart or rightpart
                                        // matches no case. The result then stays empty, and
                                        // isFormulaError keeps whatever value it already had.
                                        string splitMode = position.ToLower();
                                        switch (splitMode)
                                        {
                                            case "leftpart":
                                                {
                                                    // StartsWith here is case-sensitive and uses the
                                                    // current culture. "v2.1" with match "v2" returns
                                                    // the yes value.
                                                    if (firstOperand.StartsWith(userDispalyFileVersion))
                                                    {
                                                        calculationResult = displayFileVersionYes;
                                                    }
                                                    else
                                                    {
                                                        calculationResult = displayFileVersionNo;
                                                    }
                                                    break;
                                                }

                                            case "wholepart":
                                                {
                                                    // Unlike the left and right modes, the whole-part
                                                    // test ignores case, so "Draft" matches "DRAFT".
                                                    if (string.Compare(firstOperand, userDispalyFileVersion, true) == 0)
                                                    {
                                                        calculationResult = displayFileVersionYes;
                                                    }
                                                    else
                                                    {
                                                        calculationResult = displayFileVersionNo;
                                                    }
                                                    break;
                                                }

                                            case "rightpart":
                                                {
                                                    // EndsWith is case-sensitive like StartsWith, so
                                                    // "report.PDF" does not end with ".pdf".
                                                    if (firstOperand.EndsWith(userDispalyFileVersion))
                                                    {
                                                        calculationResult = displayFileVersionYes;
                                                    }
                                                    else
                                                    {
                                                        calculationResult = displayFileVersionNo;
                                                    }
                                                    break;
                                                }
                                        }
                                    }
                                    else
                                    {
                                        // A position argument without braces has no match text, so
                                        // textsplit reports a failure.
                                        isFormulaError = true;
                                        calculationResult = "";
                                    }
                                }
                                catch
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }
                        case "day":
                            {
                                // Uses the day parsed above, or today's day when the first operand
                                // was not converted.
                                int day = firstDateTime.Day;
                                calculationResult = day.ToString();
                                break;
                            }

                        case "month":
                            {
                                // The format is uppercased before checking, because lowercase "mm"
                                // would mean minutes. Only MMMM, MMM and MM are accepted, giving
                                // for March "March", "Mar" and "03" in the current culture.
                                string monthFormat = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater).ToUpper();
                                if (string.Equals(monthFormat, "MMMM", StringComparison.InvariantCultureIgnoreCase) || string.Equals(monthFormat, "MMM", StringComparison.InvariantCultureIgnoreCase) || string.Equals(monthFormat, "MM", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    calculationResult = firstDateTime.ToString(monthFormat);
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "year":
                            {
                                // Any format string is passed straight to ToString without
                                // checking. "yyyy" gives four digits and "yy" gives two.
                                string yearFormat = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                calculationResult = firstDateTime.ToString(yearFormat);
                                break;
                            }

                        case "weekday":
                            {
                                // The format is lowercased, because .NET reads "dddd" and "ddd" as
                                // weekday names, giving for example "Monday" and "Mon".
                                string weekdayFormat = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater).ToLower();
                                if (string.Equals(weekdayFormat, "dddd", StringComparison.InvariantCultureIgnoreCase) || string.Equals(weekdayFormat, "ddd", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    calculationResult = firstDateTime.ToString(weekdayFormat);
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "datediff":
                            {
                                // Returns the gap between the two dates in whole days, always
                                // without a sign, whatever their order.
                                TimeSpan age = TimeSpan.Zero;
                                DateTime secondDateTime = DateTime.Now;

                                double totalRounds = 0;
                                string secondValueHolder = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                // An empty second operand returns an empty result and leaves
                                // isFormulaError unchanged.
                                if (string.IsNullOrEmpty(secondValueHolder))
                                {
                                    break;
                                }
                                try
                                {
                                    // This "now" is not round-tripped like the first operand's
                                    // NOW, so it keeps its fractional seconds.
                                    if (string.Equals(secondValueHolder, "now", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        secondDateTime = DateTime.Now;
                                    }
                                    else
                                    {
                                        if (secondValueHolder.Contains("{") && secondValueHolder.Contains("}"))
                                        {
                                            secondValueHolder = secondValueHolder.ToLower();
                                        }
                                        if (secondValueHolder.Contains(".[File]"))
                                        {
                                            secondValueHolder = ValueFromSource(secondValueHolder.Substring(0, secondValueHolder.LastIndexOf('.')), "FileVersion", null);
                                            secondDateTime = DateTime.Parse(secondValueHolder, CultureInfo.InvariantCulture);
                                        }
                                        else if (secondValueHolder.Contains(".[Metadata]"))
                                        {
                                            secondValueHolder = ValueFromSource(secondValueHolder.Substring(0, secondValueHolder.LastIndexOf('.')), "Metadata", sourceRow);
                                            // Metadata dates are read with dateFormat, which is
                                            // set only for day functions. An empty dateFormat
                                            // falls back to parsing with the invariant culture.
                                            if (string.IsNullOrEmpty(dateFormat) || string.Equals(dateFormat, "Server Regional setting", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                secondDateTime = DateTime.Parse(secondValueHolder, CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                secondDateTime = DateTime.ParseExact(secondValueHolder, dateFormat, CultureInfo.InvariantCulture);
                                            }
                                        }
                                        else
                                        {
                                            secondDateTime = DateTime.Parse(secondValueHolder, CultureInfo.InvariantCulture);
                                        }
                                    }

                                    // The later date always has the earlier one subtracted from
                                    // it, so age is never negative.
                                    int timeResult = DateTime.Compare(firstDateTime, secondDateTime);

                                    if (timeResult < 0)
                                    {
                                        age = secondDateTime.Subtract(firstDateTime);
                                    }
                                    else if (timeResult == 0)
                                    {
                                        age = TimeSpan.Zero;
                                    }
                                    else if (timeResult > 0)
                                    {
                                        age = firstDateTime.Subtract(secondDateTime);
                                    }
                                    // Math.Round rounds halves to even. 36 hours (1.5 days) gives
                                    // "2", and 60 hours (2.5 days) also gives "2".
                                    totalRounds = Math.Round(age.TotalDays);
                                    calculationResult = totalRounds.ToString().TrimStart('-');
                                }
                                catch
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }


                        case "concatenate":
                            {
                                // Despite its name, this branch picks one part of the operand.
                                // formula[1] is the separator and formula[2] is the 1-based part
                                // number.
                                string separator = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                string splitIndex = formula[2].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                int concatenate;
                                // An empty operand or separator returns an empty result without
                                // marking a failure.
                                if (string.IsNullOrEmpty(firstOperand) || string.IsNullOrEmpty(separator))
                                {
                                    break;
                                }
                                if (firstOperand.Contains(separator))
                                {
                                    if (!int.TryParse(splitIndex, out concatenate))
                                    {
                                        break;
                                    }
                                    // Each character of the separator is its own delimiter, and
                                    // empty pieces are dropped. "a-b--c" with "-" and part 2 gives
                                    // "b", and with the separator "-_" either character splits.
                                    string[] sourceSplit = firstOperand.Split(separator.ToArray(), StringSplitOptions.RemoveEmptyEntries);
                                    // Part 0 is treated as part 1.
                                    if (concatenate.Equals(0))
                                    {
                                        concatenate++;
                                    }
                                    // Asking for more parts than exist, or giving a non-numeric
                                    // part number, returns an empty result without marking a
                                    // failure.
                                    if (sourceSplit.Count() < concatenate)
                                    {
                                        break;
                                    }
                                    calculationResult = sourceSplit[concatenate - 1];
                                }
                                else
                                {
                                    // An operand that does not contain the separator string as a
                                    // whole counts as a failure.
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "regex":
                            {
                                // The pattern may hold escaped &gt; and &lt; characters, which are
                                // turned back into > and < before the pattern is compiled.
                                string regPatteren = formula[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                if (regPatteren.Contains("&gt;"))
                                {
                                    regPatteren = regPatteren.Replace("&gt;", ">");
                                }
                                if (regPatteren.Contains("&lt;"))
                                {
                                    regPatteren = regPatteren.Replace("&lt;", "<");
                                }

                                try
                                {
                                    if (!string.IsNullOrEmpty(firstOperand) && !string.IsNullOrEmpty(regPatteren))
                                    {
                                        // The pattern is compiled on every call. An invalid
                                        // pattern throws, and the catch below turns that into a
                                        // logged failure.
                                        Regex regex = new Regex(regPatteren, RegexOptions.CultureInvariant);
                                        foreach (Match regexMatch in regex.Matches(firstOperand))
                                        {
                                            // Returns the first non-empty match. Empty matches,
                                            // such as those "\d*" finds before letters, are
                                            // skipped. When nothing matches, the result is empty.
                                            if (regexMatch.Success && !string.IsNullOrEmpty(regexMatch.Value))
                                            {
                                                calculationResult = regexMatch.Value;
                                                break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        isFormulaError = true;
                                        calculationResult = "";
                                    }
                                }
                                catch
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        case "textcombination":
                            {
                                // Each comma-separated part is either literal text or a field
                                // reference, and the parts are joined with no separator. For
                                // example, the parts "{title}.[Metadata]", "-" and
                                // "{id}.[Metadata]" give the title, a dash and the id run
                                // together. A literal comma cannot appear in the output.
                                string[] textInput = expression.Split(',');
                                int noOfInputs = textInput.Count();
                                if (noOfInputs > 0)
                                {
                                    foreach (var input in textInput)
                                    {
                                        string output = input;
                                        // Trimming removes spaces around each part, so a part that
                                        // is only spaces adds nothing.
                                        output = output.Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                        if (output.Contains("&gt;"))
                                        {
                                            output = output.Replace("&gt;", ">");
                                        }
                                        if (output.Contains("&lt;"))
                                        {
                                            output = output.Replace("&lt;", "<");
                                        }
                                        if (output.Contains("{") && output.Contains("}"))
                                        {
                                            // Braced references are lowercased for the column
                                            // lookup, as for the first operand.
                                            output = output.ToLower();
                                        }
                                        if (output.Contains(".[File]"))
                                        {
                                            // ValueFromSource returns text only for the Metadata
                                            // type, so a File reference here adds an empty string.
                                            output = ValueFromSource(output.Substring(0, output.LastIndexOf('.')), "FileVersion", null);
                                        }
                                        else if (output.Contains(".[Metadata]"))
                                        {
                                            output = ValueFromSource(output.Substring(0, output.LastIndexOf('.')), "Metadata", sourceRow);
                                        }
                                        calculationResult += output;
                                    }
                                }
                                else
                                {
                                    isFormulaError = true;
                                    calculationResult = "";
                                }
                                break;
                            }

                        default:
                            {
                                // An unknown function returns its own call text, for example
                                // "foo(x)", so it shows up unchanged in the mapped value.
                                IsFormulaInvalid = true;
                                calculationResult = functionName + "(" + expression + ")";
                                break;
                            }
                    }
                    // isFormulaError is a field and is not cleared when the method starts. Any
                    // non-empty result counts as success here. An empty result counts as failure
                    // only if a branch or an earlier call left the flag set.
                    if (!string.IsNullOrEmpty(calculationResult))
                    {
                        isFormulaError = false;
                    }
                    if (!IsFormulaInvalid)
                    {
                        if (isFormulaError.Equals(true))
                        {
                            // Each row holds the call text, the result and a status. The outer
                            // catch puts the exception message in the status column instead.
                            _errorList.Rows.Add(new String[] { (functionName + "(" + expression + ")"), calculationResult, "Fail" });
                        }
                        else
                        {
                            _errorList.Rows.Add(new String[] { (functionName + "(" + expression + ")"), calculationResult, "Success" });
                        }
                    }

                }
            }
            catch (Exception e)
            {
                // calculationResult keeps whatever a branch had already built, which for
                // textcombination may be a partial join.
                isFormulaError = true;
                _errorList.Rows.Add(new String[] { (functionName + "(" + expression + ")"), calculationResult, e.Message });
            }
            return calculationResult;
        }

        /// <summary>
        /// Returns the value of column fieldName, after trimming, from metadatarow as a string.
        /// This happens only when type is "Metadata" in any casing. For every other type it returns
        /// an empty string. A null row or a missing column also gives an empty string and sets
        /// _error to a matching message. Exceptions do not leave this method.
        /// </summary>
        public string ValueFromSource(string fieldName, string type, DataRow metadatarow)
        {
            string ret = string.Empty;

            if (string.Equals(type.Trim(), "METADATA", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    if (metadatarow == null)
                    {
                        _error = "No Metadata found";
                    }
                    else
                    {
                        // The DataRow indexer throws for an unknown column name, which sends
                        // control to the catch below. A DBNull value converts to an empty string.
                        ret = metadatarow[fieldName.Trim()].ToString();
                    }
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ERRORCAPTION, "ValueFromSource() : {0}", e.Message);
                    _error = "Metadata (column name: " + fieldName + ") not found";
                }
            }
            return ret;
        }

        /// <summary>
        /// Turns percent escapes back into characters, so "My%20Docs" becomes "My Docs". If that
        /// throws, the input is logged and HttpUtility.UrlDecode is tried next, which also turns
        /// "+" into a space. If both fail, the result is an empty string.
        /// </summary>
        private string UnescapeDataString(string url)
        {
            string shrunkUrl = string.Empty;
            try
            {
                shrunkUrl = Uri.UnescapeDataString(url);
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ERRORCAPTION, "UnescapeDataString(), url = {0} \n message = {1}", url, e.Message);
                try
                {
                    shrunkUrl = System.Web.HttpUtility.UrlDecode(url);
                }
                catch (Exception)
                {
                    shrunkUrl = string.Empty;
                }
            }
            return shrunkUrl;
        }

        private string GetDomainUserName(ICredentials credentials)
        {
            string domainUserName = Environment.UserDomainName + "\\" + Environment.UserName;
            try
            {
                if (credentials != null)
                {
                    // Credentials that are not a NetworkCredential make this cast throw. The error
                    // is logged, and the process identity is returned.
                    NetworkCredential credential = (NetworkCredential)credentials;
                    if (!string.IsNullOrEmpty(credential.Domain) && !string.IsNullOrEmpty(credential.UserName))
                    {
                        domainUserName = credential.Domain + "\\" + credential.UserName;
                    }
                    else if (!string.IsNullOrEmpty(credential.UserName) && credential.UserName.Contains(@"\"))
                    {
                        domainUserName = credential.UserName;
                    }
                    else if (!string.IsNullOrEmpty(credential.UserName))
                    {
                        domainUserName = credential.UserName;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ERRORCAPTION, "GetDomainUserName() : {0}", ex.Message);
            }
            return domainUserName;
        }

        /// <summary>
        /// True only when the item action is OverWriteVersion and the file options require version
        /// suppression. Both must hold.
        /// </summary>
        private bool IsOverwriteVersionActionSet
        {
            get
            {
                return _action == ItemActionOptions.OverWriteVersion && _taskSettings.FileOptions.VersionSuppressRequired;
            }
        }

        /// <summary>
        /// Always returns false, so callers checking for a soft cancel keep running.
        /// </summary>
        public bool IsTaskSoftCancelSignaled
        {
            get
            {
                return false;
            }
        }
        #region enumerating items to be processed from the destination/library
        /// <summary>
        /// Queues an EnumItems request for destinationFolder on the destination request manager.
        /// The query, when given, and doAction are passed to the ItemRequestHandler that does the
        /// work. The method does nothing unless CanProceed is true. It does not wait for results,
        /// and it logs errors instead of throwing them.
        /// </summary>
        internal void EnumerateItems(ClientSafeSPFolder destinationFolder, string query, bool doAction)
        {
            if (this.CanProceed)
            {
                ItemRequestHandler destinationRequestHandler = null;
                // The action name and destination are set before UpdateImportProcessUI, so the
                // progress display shows this folder's URL while its items are listed.
                _actionName = "Data Mapping";
                _actionDestination = destinationFolder.Url;

                UpdateImportProcessUI();

                try
                {
                    // With a query, the handler is built with it. With an empty or null query, the
                    // overload without a query is used.
                    if (!string.IsNullOrEmpty(query))
                    {
                        destinationRequestHandler = new ItemRequestHandler(this, destinationFolder, query, doAction);
                        _destinationRequestManager.SubmitClientRequest(RequestType.EnumItems, destinationRequestHandler, false);
                    }

                    else
                    {
                        destinationRequestHandler = new ItemRequestHandler(this, destinationFolder, doAction);
                        _destinationRequestManager.SubmitClientRequest(RequestType.EnumItems, destinationRequestHandler, false);
                    }
                    // The finally block still runs after this return.
                    return;
                }
                catch (SoapException soapException)
                {
                    // For a SOAP fault, the detail element's inner text is logged when present,
                    // otherwise the exception message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ERRORCAPTION, "Error in enumerating items of destination. Soap Detail =  {0}, Destination :: {1}", soapException.Detail != null ? soapException.Detail.InnerText : soapException.Message, destinationFolder.Url);
                    //Ignoring the error as error could be due to connecting to diferent site.
                    //Ignoring the error will prevent - getting added to console output.
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ERRORCAPTION, "Error in enumerating items of destination. Message =  {0}, Destination :: {1}", e.Message, destinationFolder.Url);
                    //Ignoring the error as error could be due to connecting to diferent site.
                    //Ignoring the error will prevent - getting added to console output.
                }
                finally
                {
                    // Clearing the local changes nothing for the request already submitted, which
                    // holds its own reference to the handler.
                    destinationRequestHandler = null;
                }
            }
        }
        #endregion
    }
}
