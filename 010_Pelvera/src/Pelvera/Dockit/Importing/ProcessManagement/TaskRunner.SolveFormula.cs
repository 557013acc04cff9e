/*
 * Evaluates one import formula, made of a function name and its argument expression, against a
 * file's properties or its metadata dictionary, and returns the computed text. The expression is
 * split into arguments. The first argument becomes a working value: a file property through
 * GetLevel or ValueFromSource, a metadata entry through ValueFromSource, or an unescaped literal.
 * For the names in dayFunctionList that value is also parsed into a date. A switch on the
 * lower-cased function name then derives the result. Each evaluated formula adds a success or
 * error row to the shared _errorList and updates the shared isFormulaError flag, while an
 * unrecognised name is returned rebuilt as text with no row.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Security.Principal;
using System.Security.Cryptography;
using System.Windows.Forms;

using Pelvera.DMS;

using Microsoft.SharePoint.Client;

using Pelvera.SharePoint.Remoting;
using Pelvera.Dockit.Importing.Configuration;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Errors;
using static Pelvera.Dockit.Importing.Resources;
using Pelvera.Dockit.Importing.InteractionManager;
using Pelvera.XPlica.Exporting.OpenXml;
using Pelvera.XPlica.Exporting.ProcessCore;
using Pelvera.XPlica.Exporting.Items;
using Pelvera.Windows.Application.Logging;
using File = Microsoft.SharePoint.Client.File;


namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Solves the formula.
        /// </summary>
        /// <param name="ofunctionName">The function name.</param>
        /// <param name="oexpression">The expression.</param>
        /// <param name="metadata">The metadata.</param>
        /// <param name="ofilepath">The file path.</param>
        /// <param name="errorMessage">The error message.</param>
        /// <returns></returns>
        private string SolveFormula(string ofunctionName, string oexpression, Dictionary<string, object> metadata, string ofilepath, out string errorMessage)
        {
            // Only the default case sets this flag, and it keeps the _errorList row from being
            // written, so an unrecognised name passes through without being reported as a success
            // or a failure.
            bool isNotFormula = false;
            // Holds the result. It stays empty on an empty expression, on every error path, and in
            // the cases that break out early.
            string newValue = string.Empty;
            string _sDateformat = string.Empty;
            string filepath = string.Empty, functionName = string.Empty, expression = string.Empty;
            string _finalValue = string.Empty;
            string _replaceValue=string.Empty;
            string[] expressionList = null;
            // The current time is the fallback. Only the day-function block below replaces it, so
            // getday, getmonth, getformatddatetime and gettimetostring work on "now" when the
            // function name is not in dayFunctionList.
            DateTime _sourceDate = DateTime.Now;
            Dictionary<string, object> _metadata = null; ;
            // Records where the first argument came from. The date parsing below picks its parse
            // rule from this value, and CustomProperty stands for a literal.
            PropertyType _propertyType = PropertyType.CustomProperty;
            try
            {
                filepath = ofilepath;
                _metadata = metadata;
                functionName = ofunctionName;
                expression = oexpression;

                // An out parameter must be assigned on every path, so it is cleared before any
                // work. Only failure paths write it again, which means an empty message after the
                // call means no failure message was produced.
                errorMessage = string.Empty;

                // A null or empty expression skips all processing. The result and errorMessage are
                // both empty, no row is added and isFormulaError is left untouched.
                if (!string.IsNullOrEmpty(expression))
                {
                    string _sTimeFormat, _destDateFormat;
                    // The name Compat.CombineFormulaName() skips the whole argument-parsing block,
                    // so expressionList stays null and _finalValue stays empty when the switch
                    // below runs.
                    if (!string.Equals(functionName, Compat.CombineFormulaName(), StringComparison.InvariantCultureIgnoreCase))
                    {
                    // Element 0 is the value the function works on. The later elements are the
                    // function's own arguments, which each case reads by index. A missing argument
                    // throws IndexOutOfRangeException, and either the case's own try or the outer
                    // catch turns it into an error.
                    expressionList = Regex.Split(expression, Compat.EvaluateFormula_SplitRegx(), RegexOptions.ExplicitCapture | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant);
                    // Trimming whitespace first and then the trimCharater characters from both
                    // ends leaves the bare reference or literal.
                    _finalValue = expressionList[0].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                    //check whether it is a day functions
                    if (string.Equals(functionName, Compat.GetDayFormulaName(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // This method only ever sets the shared _istime flag to true and never
                        // clears it.
                        _istime = true;
                    }

                    // Text that holds both Compat.EvaluateFormula_VirtualAplhabet1() and
                    // Compat.aspxspace() is lower-cased as a whole before any matching. The same
                    // step is applied to every argument that is resolved later in daytostring,
                    // gettimetostring and format.
                    if (_finalValue.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && _finalValue.Contains(Compat.aspxspace()))
                    {
                        _finalValue = _finalValue.ToLower();
                    }

                    // The lookup name is the text before the last '.', so a reference of the form
                    // "Name.type" looks up "Name". A reference with no '.' makes LastIndexOf
                    // return -1, Substring then throws, and the outer catch records the failure.
                    if (_finalValue.Contains(Compat.EvaluateFormula_Types_File()))
                    {
                        // The one name equal to Compat.EvaluateFormula_Virtual_FilePath() is not
                        // looked up but computed by GetLevel from _entryPath and the file path.
                        // All other file names go to ValueFromSource with the file source type and
                        // no metadata.
                        if (string.Equals(Compat.EvaluateFormula_Virtual_FilePath(), _finalValue.Substring(0, _finalValue.LastIndexOf('.')), StringComparison.InvariantCultureIgnoreCase))
                        {
                            _finalValue = GetLevel(_entryPath, ofilepath);
                        }
                        else
                        {
                            _finalValue = ValueFromSource(_finalValue.Substring(0, _finalValue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_File(), null, filepath);
                        }

                        _propertyType = PropertyType.FileProperty;
                    }
                    else if (_finalValue.Contains(Compat.EvaluateFormula_Types_MetaData()))
                    {
                        // Metadata references hand the caller's dictionary to ValueFromSource,
                        // while file references pass null and read from filepath instead.
                        _finalValue = ValueFromSource(_finalValue.Substring(0, _finalValue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_MetaData(), _metadata, filepath);
                        _propertyType = PropertyType.MetaDataProperty;
                    }

                        else
                        {
                            // The text is neither a file nor a metadata reference, so it is
                            // treated as a literal. Escaped quote sequences are collapsed to their
                            // single form, the same unescaping that regxsearch and format apply to
                            // their own arguments.
                            if (_finalValue.Contains(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1()))
                            {
                                _finalValue = _finalValue.Replace(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1(), Compat.Operators_SingleQuotAsEscape_Replace2());
                            }

                            if (_finalValue.Contains(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1())) 
                            {
                                _finalValue = _finalValue.Replace(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1(), Compat.Operators_DoubleQuotAsEscape_Replace2());
                            }
                        }

                    // Only names in dayFunctionList get a parsed _sourceDate. A parse failure
                    // throws FormatException and lands in the outer catch, so an unreadable date
                    // fails the whole formula rather than one case.
                    if (Enumerable.Contains(dayFunctionList, functionName, StringComparer.InvariantCultureIgnoreCase))
                    {
                        // _sDateformat takes _dateFormat only when _taskSettings is non-null.
                        // Otherwise it stays empty, and that empty value selects the loose parse
                        // further down.
                        if (_taskSettings != null)
                        {
                            _sDateformat = _dateFormat;
                        }

                        // For the now keyword, DateTime.Now is round-tripped through its default
                        // string form in the current culture. That form has no fraction of a
                        // second, so the value is cut to whole seconds: 10:15:30.750 becomes
                        // 10:15:30.
                        if (string.Equals(_finalValue, Compat.Functions.NowFormulaName(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            DateTime _todayDateTime = DateTime.Now;
                            _sourceDate = DateTime.Parse(_todayDateTime.ToString(), CultureInfo.CurrentCulture);
                        }
                        else if (_propertyType == PropertyType.FileProperty)
                        {
                            // File property values are parsed loosely in the current culture, with
                            // no exact format applied.
                            _sourceDate = DateTime.Parse(_finalValue, CultureInfo.CurrentCulture);
                        }
                        else if (_propertyType == PropertyType.MetaDataProperty)
                        {
                            // For the get-day function, a metadata value is parsed against the
                            // task's date and time formats combined.
                            if (string.Equals(functionName, Compat.GetDayFormulaName(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                _destDateFormat = _dateFormat;
                                _sTimeFormat = _timeFormat;
                                string _destDateTimeFormat = string.Empty;
                                // When both formats are set they are joined with one space, for
                                // example "yyyy-MM-dd" and "HH:mm" give "yyyy-MM-dd HH:mm". When
                                // only one is set, that one is used. When neither is set, the
                                // result is empty, because the branch at 143 copies the empty time
                                // format.
                                if (!string.IsNullOrEmpty(_destDateFormat) && !string.IsNullOrEmpty(_sTimeFormat))
                                {
                                    _destDateTimeFormat = _destDateFormat + " " + _sTimeFormat;
                                }
                                else if (string.IsNullOrEmpty(_destDateFormat))
                                {
                                    _destDateTimeFormat = _sTimeFormat;
                                }
                                else if (string.IsNullOrEmpty(_sTimeFormat))
                                {
                                    _destDateTimeFormat = _destDateFormat;
                                }
                                else { _destDateTimeFormat = string.Empty; }

                                // An empty combined format falls back to DateTime.Parse. Otherwise
                                // ParseExact requires the value to match the format exactly, so a
                                // value holding only a date fails while a time format is
                                // configured.
                                if (string.IsNullOrEmpty(_destDateTimeFormat) || string.Equals(_destDateTimeFormat, "", StringComparison.InvariantCultureIgnoreCase))
                                    _sourceDate = DateTime.Parse(_finalValue, CultureInfo.CurrentCulture);
                                else
                                    _sourceDate = DateTime.ParseExact(_finalValue, _destDateTimeFormat, CultureInfo.CurrentCulture);
                            }
                            else if (string.IsNullOrEmpty(_sDateformat) || string.Equals(_sDateformat, Compat.DateTime.STSdd_MM_yyyy_Format(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                _sourceDate = DateTime.Parse(_finalValue, CultureInfo.CurrentCulture);
                            }
                            else
                            {
                                _sourceDate = DateTime.ParseExact(_finalValue, _sDateformat, CultureInfo.CurrentCulture);
                            }
                        }
                        else
                        {
                            // A literal (CustomProperty) is parsed loosely in the current culture.
                            _sourceDate = DateTime.Parse(_finalValue, CultureInfo.CurrentCulture);
                        }
                    }
                    }
                    // Cases are matched against lowercase literals. The checks above compare
                    // Compat names case-insensitively instead.
                    switch (functionName.ToLower())
                    {

                        #region Combine
                        // Picks one segment of a backslash-separated value, counting from the
                        // right and starting at zero.
                        case "combine":
                            string _file = string.Empty;
                            int index;
                            // The second argument must parse as an integer. An empty working value
                            // or a non-integer index sets isFormulaError without writing any
                            // message.
                            string _formulaValue = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                            if (!string.IsNullOrEmpty(_finalValue) && Int32.TryParse(_formulaValue, out index))
                            {
                                // Example: "A\B\C" has 3 segments. count starts at 3 and drops by
                                // one for each segment, so count-1 == index matches index 0 to
                                // "C", 1 to "B" and 2 to "A". An index at or above the segment
                                // count is an InvalidCombineForumula error. A negative index
                                // matches no segment and leaves the result empty.
                                string[] body = _finalValue.Split('\\');
                                int count = body.Length;
                                if (body.Count() > index)
                                {
                                    foreach (string file in body)
                                    {
                                        if (count - 1 == index)
                                        {
                                            _file = file.Trim();
                                        }
                                        count--;
                                    }
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidCombineForumula, functionName, oexpression, "");
                                    isFormulaError = true;
                                    _file = "";
                                }
                            }
                            else
                            {
                                isFormulaError = true;
                                _file = "";
                            }
                            newValue = _file;
                            break;
                        #endregion

                    #region Substring

                        // Keeps the first n characters: "Invoice2024" with 7 gives "Invoice". An n
                        // at or above the length returns the whole value. A negative n makes
                        // Substring throw, which ends in the outer catch.
                        case "substring":
                            int length;
                            if (!string.IsNullOrEmpty(_finalValue) && Int32.TryParse(expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater), out length))
                            {
                                if (length < _finalValue.Length)
                                {
                                    newValue = _finalValue.Substring(0, length);
                                }
                                else
                                {
                                    newValue = _finalValue;
                                }
                            }
                            else
                            {
                                // The message depends on the cause: an empty working value, or a
                                // count that is not an integer. rightvalue, remstr and leftvalue
                                // use the same pair of messages.
                                if (string.IsNullOrEmpty(_finalValue))
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringcombineFormula, functionName, oexpression, "");
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringForumula, functionName, oexpression, "");
                                }
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;

                        #endregion

                    #region RightValue
                        // Keeps the last n characters: "Invoice2024" with 4 gives Substring(7, 4),
                        // which is "2024". An n at or above the length returns the whole value.
                        case "rightvalue":
                            int rightSubStringValue;
                            if (!string.IsNullOrEmpty(_finalValue) && Int32.TryParse(expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater), out rightSubStringValue))
                            {
                                if (rightSubStringValue < _finalValue.Length)
                                {
                                    newValue = _finalValue.Substring(_finalValue.Length - rightSubStringValue, rightSubStringValue);
                                }
                                else
                                {
                                    newValue = _finalValue;
                                }
                            }
                            else
                            {
                                if (string.IsNullOrEmpty(_finalValue))
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringcombineFormula, functionName, oexpression, "");
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringForumula, functionName, oexpression, "");
                                }
                                isFormulaError = true;
                                newValue = "";
                            }
                            break; 
                        #endregion

                    #region Remaining string
                        // Drops the first n characters: "Invoice2024" with 7 gives Substring(7,
                        // 4), which is "2024". Unlike substring, an n at or above the length is a
                        // FormulaRemainingString error, because nothing would remain.
                        case "remstr":
                            int remainingSubStringValue;
                            if (!string.IsNullOrEmpty(_finalValue) && Int32.TryParse(expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater), out remainingSubStringValue))
                            {
                                if (remainingSubStringValue < _finalValue.Length)
                                {
                                    newValue = _finalValue.Substring(remainingSubStringValue, _finalValue.Length - remainingSubStringValue);
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_FormulaRemainingString, functionName, oexpression, "");
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            else
                            {
                                if (string.IsNullOrEmpty(_finalValue))
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringcombineFormula, functionName, oexpression, "");
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringForumula, functionName, oexpression, "");
                                }
                                isFormulaError = true;
                                newValue = "";
                            }
                            break; 
	                    #endregion
                    
                    #region LeftValue
                         // Keeps everything except the last n characters: "Invoice2024" with 4
                         // gives Substring(0, 7), which is "Invoice". An n at or above the length
                         // raises the same error as remstr.
                         case "leftvalue":
                            int leftStringValue;
                            if (!string.IsNullOrEmpty(_finalValue) && Int32.TryParse(expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater), out leftStringValue))
                            {
                                if (leftStringValue < _finalValue.Length)
                                {
                                    newValue = _finalValue.Substring(0, _finalValue.Length-leftStringValue);
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_FormulaRemainingString, functionName, oexpression, "");
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            else
                            {
                                if (string.IsNullOrEmpty(_finalValue))
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringcombineFormula, functionName, oexpression, "");
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidSubstringForumula, functionName, oexpression, "");
                                }
                                isFormulaError = true;
                                newValue = "";
                            }
                            break; 
	                        #endregion

                    #region Date time

                         // A conditional replacement. The second argument holds a mode, a marker,
                         // the text to compare and a second marker. The third argument is the
                         // value used on a match and the fourth is used otherwise. Any missing
                         // argument throws and is caught below as InvalidDayCourseFormula.
                         case "daytostring":
                            string _day;
                            try
                            {
                                _day = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                                if (_day.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && _day.Contains(Compat.aspxspace()))
                                {
                                    // Both positions are first occurrences. The compare text runs
                                    // from one character after the start of the first marker up to
                                    // the start of the second marker, and the mode is the text
                                    // before the first marker. If the second marker comes first,
                                    // the length is negative, Substring throws, and the catch
                                    // reports the formula as invalid.
                                    int _first_aplhabet_index = _day.IndexOf(Compat.EvaluateFormula_VirtualAplhabet1());
                                    int _second_aplhabet_index = _day.IndexOf(Compat.aspxspace());

                                    string _dateValue = _day.Substring(_first_aplhabet_index + 1, _second_aplhabet_index - _first_aplhabet_index - 1);
                                    _day = _day.Substring(0, _first_aplhabet_index);
                                    _dateValue = _dateValue.Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                    _replaceValue = expressionList[2].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                    string _defaultvalue = expressionList[3].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                                    if (_replaceValue.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && _replaceValue.Contains(Compat.aspxspace()))
                                    {
                                        _replaceValue = _replaceValue.ToLower();
                                    }
                                    if (_defaultvalue.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && _defaultvalue.Contains(Compat.aspxspace()))
                                    {
                                        _defaultvalue = _defaultvalue.ToLower();
                                    }
                                    // The replacement and the default may themselves be file or
                                    // metadata references and are resolved like the main value. A
                                    // file reference here always goes to ValueFromSource, with no
                                    // GetLevel special case.
                                    if (!string.IsNullOrEmpty(_replaceValue))
                                    {
                                        if (_replaceValue.Contains(Compat.EvaluateFormula_Types_File()))
                                        {
                                            _replaceValue = ValueFromSource(_replaceValue.Substring(0, _replaceValue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_File(), null, filepath);
                                        }
                                        else if (_replaceValue.Contains(Compat.EvaluateFormula_Types_MetaData()))
                                        {
                                            _replaceValue = ValueFromSource(_replaceValue.Substring(0, _replaceValue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_MetaData(), _metadata, filepath);
                                        }
                                    }
                                    if (!string.IsNullOrEmpty(_defaultvalue))
                                    {
                                        if (_defaultvalue.Contains(Compat.EvaluateFormula_Types_File()))
                                        {
                                            _defaultvalue = ValueFromSource(_defaultvalue.Substring(0, _defaultvalue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_File(), null, filepath);
                                        }
                                        else if (_defaultvalue.Contains(Compat.EvaluateFormula_Types_MetaData()))
                                        {
                                            _defaultvalue = ValueFromSource(_defaultvalue.Substring(0, _defaultvalue.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_MetaData(), _metadata, filepath);
                                        }
                                    }

                                    // Modes: day matches when _finalValue starts with the compare
                                    // text, sday when they are equal ignoring case, nsday when it
                                    // ends with the text, and cday when it contains the text. Any
                                    // other mode leaves the result empty and sets no message.
                                    switch (_day.ToLower())
                                    {
                                        case "day":
                                            if (_finalValue.StartsWith(_dateValue))
                                            {

                                                newValue = _replaceValue;
                                            }
                                            else
                                            {
                                                newValue = _defaultvalue;
                                            }
                                            break;
                                        case "sday":
                                            // string.Compare with ignoreCase set to true returns 0
                                            // only for equal text.
                                            if (object.Equals(string.Compare(_finalValue, _dateValue, true), 0))
                                            {
                                                newValue = _replaceValue;
                                            }
                                            else
                                            {
                                                newValue = _defaultvalue;
                                            }
                                            break;

                                        case "nsday":
                                            if (_finalValue.EndsWith(_dateValue))
                                            {
                                                newValue = _replaceValue;
                                            }
                                            else
                                            {
                                                newValue = _defaultvalue;
                                            }
                                            break;
                                        case "cday":
                                            if (_finalValue.Contains(_dateValue))
                                            {
                                                newValue = _replaceValue;
                                            }
                                            else
                                            {
                                                newValue = _defaultvalue;
                                            }

                                            break;
                                        default:
                                            break;
                                    }
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidDayCourseFormula, functionName, oexpression, "");
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            catch
                            {
                                errorMessage = string.Format(Messages.ImpProfiles_InvalidDayCourseFormula, functionName, oexpression, "");
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;

                        // Gives the day of the month of _sourceDate as an unpadded number, so 5
                        // and not 05. For a name outside dayFunctionList this is today's day.
                        case "getday":
                            int _getDay = _sourceDate.Day;
                            newValue = _getDay.ToString();

                            break;

                        // The second argument is used as a .NET date format string, applied in the
                        // current culture. An invalid format throws FormatException, and the catch
                        // copies the exception text into the error message.
                        case "getformatddatetime":
                            string	_format;
                            try
                            {
                                _format = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                                newValue = _sourceDate.ToString(_format);
                            }
                            catch (Exception e)
                            {
                                errorMessage = string.Format(Messages.ImpProfiles_InvalidDateTimeFormatFormula, new object[] { functionName, oexpression, "", e.Message });
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;

                        case "getmonth":
                            // The argument is uppercased and then compared case-insensitively
                            // against the three allowed formats. The uppercased text is passed to
                            // ToString, except for the year format, which is passed in lower case.
                            string _month = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater).ToUpper();
                            if (string.Equals(_month, Compat.DateTime.MonthFormat(), StringComparison.InvariantCultureIgnoreCase) ||
                             string.Equals(_month, Compat.DateTime.MonthSPFormat(), StringComparison.InvariantCultureIgnoreCase) ||
                             string.Equals(_month, Compat.DateTime.YearFormat(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                newValue = _sourceDate.ToString(string.Equals(_month, Compat.DateTime.YearFormat(), StringComparison.InvariantCultureIgnoreCase) ? _month.ToLower() : _month);
                            }
                            else
                            {
                                errorMessage = string.Format(Messages.ImpProfiles_InvalidMonthFormula, functionName, oexpression, "");
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;

                        // Accepts only the two names Compat.DateTime.YearFormatulaName() and
                        // YearFormatulaName1(), compared after lower-casing and ignoring case. The
                        // result is the plain year number of _sourceDate. The argument is logged
                        // before the check and the result after it.
                        case "getmonthformat":
                            string _yearFormat;
                            try
                            {
                                _yearFormat = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater).ToLower();
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.AppName, Resource.LogCategoryFormula, new object[] { SecurityResource.InfoYearFormulaMessage, _yearFormat, functionName, oexpression });
                                if (string.Equals(_yearFormat, Compat.DateTime.YearFormatulaName(), StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(_yearFormat, Compat.DateTime.YearFormatulaName1(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    newValue = _sourceDate.Year.ToString();
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.AppName, Resource.LogCategoryFormula, new object[] { SecurityResource.InfoYearFormulaResultMessage, newValue, _yearFormat, _sourceDate, functionName, oexpression });
                                }
                                else
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidYearFormula, functionName, oexpression, "");
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            catch (Exception e)
                            {
                                // A failure in this case is only logged. This catch sets neither
                                // errorMessage nor isFormulaError, and the case ends with whatever
                                // newValue holds at that point.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.AppName, Resource.LogCategoryFormula, new object[] { SecurityResource.InfoYearFormulaErrorMessage, e.Message });
                            }
                            break;

                        // Gives the whole-day distance between _sourceDate and a second date taken
                        // from the second argument. An empty argument leaves the result empty and
                        // sets no error.
                        case "gettimetostring":
                            TimeSpan _timeSpan = TimeSpan.Zero;
                            DateTime _latedDate = DateTime.Now;
                            double _totaldays = 0;
                            string _searchDate;
                            string _timetostring = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                            if (string.IsNullOrEmpty(_timetostring))
                            {
                                break;
                            }
                            else
                            {
                                try
                                {
                                     // Reads the same argument as _timetostring. The argument can
                                     // be the now keyword, a file reference, a metadata reference,
                                     // or a literal date.
                                     _searchDate = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                                    if (string.Equals(_searchDate, Compat.Functions.NowFormulaName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _latedDate = DateTime.Now;
                                    }
                                    else
                                    {
                                        if (_searchDate.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && _searchDate.Contains(Compat.aspxspace()))
                                        {
                                            _searchDate = _searchDate.ToLower();
                                        }
                                        if (_searchDate.Contains(Compat.EvaluateFormula_Types_File()))
                                        {
                                            // File references here resolve with
                                            // Compat.EvaluateFormula_Types_Default() as the source
                                            // type, as format also does, rather than the file
                                            // source type used for the main value.
                                            _searchDate = ValueFromSource(_searchDate.Substring(0, _searchDate.LastIndexOf('.')), Compat.EvaluateFormula_Types_Default(), null, filepath);
                                            // As for the source date above, file values are
                                            // parsed with the current culture they are written in.
                                            _latedDate = DateTime.Parse(_searchDate, CultureInfo.CurrentCulture);
                                        }
                                        else if (_searchDate.Contains(Compat.EvaluateFormula_Types_MetaData()))
                                        {
                                            _searchDate = ValueFromSource(_searchDate.Substring(0, _searchDate.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_MetaData(), _metadata, filepath);
                                            // _sDateformat is set only for the day functions, so
                                            // it is empty here and the value gets the loose parse,
                                            // as the main value does with no format.
                                            if (string.IsNullOrEmpty(_sDateformat) || string.Equals(_sDateformat, Compat.DateTime.STSdd_MM_yyyy_Format(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                _latedDate = DateTime.Parse(_searchDate, CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                _latedDate = DateTime.ParseExact(_searchDate, _sDateformat, CultureInfo.InvariantCulture);
                                            }

                                        }
                                        else
                                        {
                                            // A literal second date is parsed in the invariant
                                            // culture, while a literal first value is parsed in
                                            // the current culture, so the two literals are read
                                            // under different culture rules.
                                            _latedDate = DateTime.Parse(_searchDate, CultureInfo.InvariantCulture);
                                        }
                                    }

                                    // Subtracting the earlier date from the later one keeps the
                                    // span non-negative. Example: 06:00 on one day against 18:00
                                    // two days later is 2.5 days, and Math.Round rounds halves to
                                    // the even number, so the result is "2" (3.5 would give "4").
                                    int _dateComparison = DateTime.Compare(_sourceDate, _latedDate);
                                    if (_dateComparison < 0)
                                    {
                                        _timeSpan = _latedDate.Subtract(_sourceDate);
                                    }
                                    else if (_dateComparison == 0)
                                    {
                                        _timeSpan = TimeSpan.Zero;
                                    }
                                    else if (_dateComparison > 0)
                                    {
                                        _timeSpan = _sourceDate.Subtract(_latedDate);
                                    }

                                    _totaldays = Math.Round(_timeSpan.TotalDays);
                                    newValue = _totaldays.ToString().TrimStart(new char[] { '-' });
                                }
                                catch(Exception ex)
                                {
                                    errorMessage = string.Format(Messages.ImpProfiles_InvalidTimetoStingformat, new object[] { functionName, oexpression, "", ex.Message });
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            break;

                        // Picks one part of the working value split by a separator, using a
                        // position that counts from 1. An empty value or separator, or a position
                        // that is not an integer, leaves the result empty with no error.
                        case "monthformat":
                            string _separator = expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                            string _position = expressionList[2].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                            if (string.IsNullOrEmpty(_finalValue) || string.IsNullOrEmpty(_separator))
                            {
                                break;
                            }
                            int _partIndex;
                            if (_finalValue.Contains(_separator))
                            {
                                if (!Int32.TryParse(_position, out _partIndex))
                                {
                                    break;
                                }
                                // Each character of the separator is a delimiter on its own, and
                                // empty parts are dropped: "A--B" split on "-" gives ["A", "B"].
                                // Position 0 is treated as 1. A position past the part count
                                // leaves the result empty. A negative position indexes before the
                                // start, throws, and lands in the outer catch.
                                string[] _parts = _finalValue.Split(_separator.ToArray(), StringSplitOptions.RemoveEmptyEntries);
                                if (Equals(_partIndex, 0))
                                {
                                    _partIndex++;
                                }
                                if (_parts.Count() < _partIndex)
                                {
                                    break;
                                }
                                newValue = _parts[_partIndex - 1];
                            }
                            else
                            {
                                // When the separator does not occur, the whole value is returned
                                // whatever the position is.
                                newValue = _finalValue;
                            }
                            break;
                    #endregion
                    #region Regx Search

                        // The pattern comes from the second argument, unescaped like a literal.
                        // The result is the first match with non-empty text, so zero-length
                        // matches are skipped: "\d*" on "ab12" gives "12". No match leaves the
                        // result empty with no message set.
                        case "regxsearch":
                            string search=expressionList[1].Trim().TrimStart(trimCharater).TrimEnd(trimCharater);
                            if (search.Contains(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1()))
                            {
                                search = search.Replace(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1(), Compat.Operators_SingleQuotAsEscape_Replace2());
                            }

                            if (search.Contains(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1()))
                            {
                                search = search.Replace(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1(), Compat.Operators_DoubleQuotAsEscape_Replace2());
                            }
                            try
                            {
                                if (!string.IsNullOrEmpty(_finalValue) && !string.IsNullOrEmpty(search))
                                {
                                    // The regex is built on every call with only CultureInvariant
                                    // set. An invalid pattern throws ArgumentException, which is
                                    // caught below, logged, and included in the error message.
                                    Regex myRegex = new Regex(search, RegexOptions.CultureInvariant);
                                    foreach (Match myMatch in myRegex.Matches(_finalValue))
                                    {
                                        if (myMatch.Success && !string.IsNullOrEmpty(myMatch.Value))
                                        {
                                            newValue = myMatch.Value;
                                            break;
                                        }

                                    }
                                }
                                else
                                {
                                    if (string.IsNullOrEmpty(_finalValue))
                                    {
                                        errorMessage = string.Format(Messages.ImpProfiles_InvalidcombineFormula, functionName, oexpression, "");
                                    }
                                    else
                                    {
                                        errorMessage = string.Format(Messages.ImpProfiles_InvalidFormula, functionName, oexpression, "");
                                    }
                                    isFormulaError = true;
                                    newValue = "";
                                }
                            }
                            catch(Exception ex)
                            {
                                errorMessage = string.Format(Messages.ImpProfiles_RegularExpression, new object[] { functionName, oexpression, "", ex.Message });
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.AppName, Resource.LogCategoryFormula, new object[] { SecurityResource.InfoRegFormulaErrorMessage, newValue, functionName, oexpression, ex.Message });
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;
	                    #endregion

                    #region Format
                        // Splits the raw oexpression on every comma rather than with the split
                        // regex, so a part cannot contain a comma. Each part is trimmed, unescaped
                        // and resolved, and the parts are concatenated in order: parts resolving
                        // to "Doc", "-" and "42" give "Doc-42". _finalValue is not used by this
                        // case.
                        case "format":
                            string[] _expressionListFormat = oexpression.Split(new char[] { ',' });

                            if (Enumerable.Count(_expressionListFormat) > 0)
                            {
                                foreach (string formulavalue in _expressionListFormat)
                                {
                                    String removequotes = formulavalue;
                                    removequotes = removequotes.Trim().TrimStart(trimCharater).TrimEnd(trimCharater);

                                    if (removequotes.Contains(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1()))
                                    {
                                        removequotes = removequotes.Replace(Compat.Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1(), Compat.Operators_SingleQuotAsEscape_Replace2());
                                    }

                                    if (removequotes.Contains(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1()))
                                    {
                                        removequotes = removequotes.Replace(Compat.Operators_DoubleQuotAsDoubleQuotEscape_Replace1(), Compat.Operators_DoubleQuotAsEscape_Replace2());
                                    }

                                    if (removequotes.Contains(Compat.EvaluateFormula_VirtualAplhabet1()) && removequotes.Contains(Compat.aspxspace()))
                                    {
                                        removequotes = removequotes.ToLower();
                                    }

                                    if (removequotes.Contains(Compat.EvaluateFormula_Types_File()))
                                    {
                                        removequotes = ValueFromSource(removequotes.Substring(0, removequotes.LastIndexOf('.')), Compat.EvaluateFormula_Types_Default(), null, filepath);
                                    }
                                    else if (removequotes.Contains(Compat.EvaluateFormula_Types_MetaData()))
                                    {
                                        removequotes = ValueFromSource(removequotes.Substring(0, removequotes.LastIndexOf('.')), Compat.EvaluateFormula_SourceType_MetaData(), _metadata, filepath);
                                    }

                                    newValue += removequotes;
                                }
                            }
                            else
                            {
                                isFormulaError = true;
                                newValue = "";
                            }
                            break;
                        #endregion

                        // An unrecognised name is passed back as rebuilt formula text. The same
                        // construction serves as the formula column of the _errorList rows below,
                        // but here isNotFormula keeps any row from being added.
                        default:
                            isNotFormula = true;
                            newValue = functionName + Compat.Operators_SingleQuotAsEscape_Replace2() + oexpression + Compat.Operators_DoubleQuotAsEscape_Replace2();
                            break;
                    }


                    // Any non-empty result clears the shared flag, so an error is only reported
                    // when the case produced nothing. A case that returns empty without setting
                    // the flag leaves it as the previous call left it.
                    if (!string.IsNullOrEmpty(newValue))
                    {
                        isFormulaError = false;
                    }

                    if (!isNotFormula)
                    {
                        if (Equals(isFormulaError, true))
                        {
                            // Each row holds the rebuilt formula text, the result, and a status
                            // text from SecurityResource.
                            _errorList.Rows.Add(new string[] { functionName + Compat.Operators_SingleQuotAsEscape_Replace2() + oexpression + Compat.Operators_DoubleQuotAsEscape_Replace2(), newValue, SecurityResource.InfoErrorMessage });
                        }
                        else
                        {
                            _errorList.Rows.Add(new string[] { functionName + Compat.Operators_SingleQuotAsEscape_Replace2() + oexpression + Compat.Operators_DoubleQuotAsEscape_Replace2(), newValue, SecurityResource.InfoSuccessMessage });
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // This catch collects parse failures, missing arguments and range errors from any
                // case. The row carries the exception message in place of a status text. The
                // returned newValue holds whatever was built before the throw, for example the
                // format parts concatenated so far.
                errorMessage = string.Format(Messages.ImpProfiles_RegularExpression, new object[] { functionName, oexpression, "", e.Message });
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.AppName, Resource.LogCategoryFormula, new object[] { SecurityResource.InfoFormulaErrorMessage, newValue, functionName, oexpression, e.Message });
                isFormulaError = true;
                _errorList.Rows.Add(new string[] { functionName + Compat.Operators_SingleQuotAsEscape_Replace2() + oexpression + Compat.Operators_DoubleQuotAsEscape_Replace2(), newValue, e.Message });
            }
            // The result is returned on every path, including failures. Callers tell success from
            // failure through errorMessage and isFormulaError, not through the return value.
            return newValue;

        }
    }
}
