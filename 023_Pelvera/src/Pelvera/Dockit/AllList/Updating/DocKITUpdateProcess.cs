/*
 * Resolves block expressions into text values for file metadata, and carries the remote logging
 * and helper members of the partial DocKITUpdateProcess task. ResolveMetadata splits a block's
 * content on unescaped pipes and resolves the first segment either as a literal or through
 * ApplyBlock against a file's DataRow. For some property names it then parses that segment as a
 * date, and finally applies the block named by propertyPath, such as substring, folder, condition,
 * date, split, regex or concatenate. Each resolved block is recorded in the shared
 * dtNotExecutedBlocksInBlockblogCfmappings table, and the shared errorOccured and importState
 * fields carry failure status back to the rest of the class. The three remote log methods follow
 * one sequence: set ActionIdentifier and ActionParameter, call ConfigureDocKITRequestContext, send
 * one request through DocKITRequestManager, and log rather than throw on failure.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Text.RegularExpressions;
using System.Net;
using System.Data;
using System.Globalization;
using System.Web;
using System.Web.Services.Protocols;

using Microsoft.SharePoint.Client;
using System.Diagnostics.CodeAnalysis;

using Pelvera.Common.Settings;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.TaskManager;
using Pelvera.Windows.SystemManagement.ADManagement;
using Pelvera.Windows.Application.Tagging;
using Pelvera.Common.Tagging.Database;
using Pelvera.Common.Data.File_Data.File_Repository;
using Pelvera.Windows.Application.Project;
using Pelvera.SharePoint.Remoting.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.DocKIT.AllList.Updating {
    public partial class DocKITUpdateProcess : DocKitUpdateTask, ISyncTask {
        /// <summary>
        /// Resolves one block to its text value. content holds the block's pipe-separated arguments
        /// and propertyPath names the block. fileRow supplies column values for metadata
        /// references. The result is an empty string when content is empty or resolution fails.
        /// Except for unknown block names, each call with content appends one row describing the
        /// outcome to dtNotExecutedBlocksInBlockblogCfmappings.
        /// </summary>
        private string ResolveMetadata(string propertyPath, string content, DataRow fileRow) {
            string propertyvalue = string.Empty;
            string dateFormat = string.Empty;
            DataRow localFileRow = fileRow;
            // Set only by the default case, where it suppresses the log row for text that is
            // passed through unchanged.
            bool directTextOrDate = false;


            string valueToApply = string.Empty;
            PropertyType propertyType = PropertyType.CustomProperty;

            // Stays at the current time unless the date-parsing step below runs, so day, month,
            // year and date blocks for names outside predefinedfiledataproperties work from now.
            DateTime valueDate = System.DateTime.Now;

            string[] allStrings = null;
            try {
                // Empty or null content skips everything, so no log row is written and
                // errorOccured keeps its earlier value.
                if ((!string.IsNullOrEmpty(content))) {
                    // A Text block, compared case-insensitively, is not split. It drops to the
                    // default case below, which never indexes allStrings.
                    if ((!string.Equals(propertyPath, BlockType.Text.ToString(), StringComparison.InvariantCultureIgnoreCase))) {
                        // Splits on '|' only where it is not preceded by a backslash; an escaped
                        // pipe stays inside its segment with the backslash kept. For content
                        // "abc"|3 the segments are "abc" (with its quotes) and 3. Segment 0 is the
                        // value and later segments are block arguments.
                        allStrings = Regex.Split(content, "(?<!\\\\)\\|", RegexOptions.ExplicitCapture | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant);
                        // Trimming and then stripping the leading and trailing double quotes turns
                        // "abc" into abc. Quotes inside the value survive.
                        valueToApply = allStrings[0].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });


                        // When both markers are present, the whole value is lowercased before the
                        // case-sensitive prefix checks below.
                        if (((valueToApply.Contains(HTML_AMPERSAND) & valueToApply.Contains(HTML_SEMICOLON)) == true)) {
                            valueToApply = valueToApply.ToLower();
                        }
                        // Reference forms end in a suffix after the last dot, which is cut off
                        // before lookup. A value that holds the prefix but no dot makes Substring
                        // throw, and the outer catch records it. ApplyBlock, as written below,
                        // returns a value only for the Field kind, so this Txt branch yields an
                        // empty string.
                        if (valueToApply.Contains(CustomPropertyPrefix)) {
                            valueToApply = ApplyBlock(valueToApply.Substring(0, valueToApply.LastIndexOf('.')), BlockProperty.Txt.ToString(), null);
                            propertyType = PropertyType.FileProperty;
                        } else if (valueToApply.Contains(MetadataPropertyPrefix)) {
                            // Looks up the column named by the text before the last dot in the
                            // current file row.
                            valueToApply = ApplyBlock(valueToApply.Substring(0, valueToApply.LastIndexOf('.')), BlockProperty.Field.ToString(), localFileRow);
                            propertyType = PropertyType.MetaDataProperty;
                        } else {
                            // For a plain literal, only the quote entity constants are turned back
                            // into quote characters.
                            if (valueToApply.Contains(SingleQuoteHTMLCharacter)) {
                                valueToApply = valueToApply.Replace(SingleQuoteHTMLCharacter, SINGLE_QUOTES.ToString());
                            }
                            if (valueToApply.Contains(DoubleQuoteHTMLCharacter)) {
                                valueToApply = valueToApply.Replace(DoubleQuoteHTMLCharacter, DOUBLE_QUOTES.ToString());
                            }
                        }

                        // Date parsing runs only for property names in
                        // predefinedfiledataproperties, matched case-insensitively. Any parse
                        // failure throws to the outer catch, which logs the exception message.
                        if ((predefinedfiledataproperties.Contains(propertyPath, StringComparer.InvariantCultureIgnoreCase) == true)) {
                            if ((importOptions != null)) {
                                dateFormat = importOptions.Lookup.DateFormat;
                            }

                            if ((string.Equals(valueToApply, PropertyCondition.Now.ToString(), StringComparison.InvariantCultureIgnoreCase) == true)) {
                                // Formatting Now and parsing it back in the current culture drops
                                // the fractional seconds.
                                valueDate = System.Convert.ToDateTime(System.DateTime.Now.ToString(), CultureInfo.CurrentCulture);
                            } else if ((propertyType == PropertyType.CustomProperty)) {
                                valueDate = System.Convert.ToDateTime(valueToApply, CultureInfo.InvariantCulture);
                            } else if ((propertyType == PropertyType.MetaDataProperty)) {
                                // Modified dates combine the lookup's date format and time format
                                // into one exact pattern.
                                if (string.Equals(propertyPath, BlockProperty.Modified.ToString(), StringComparison.InvariantCultureIgnoreCase)) {
                                    string innerdateFormat = importOptions.Lookup.DateFormat;
                                    string innertimeFormat = importOptions.Lookup.TimeFormat;

                                    string concatenateDateTime = string.Empty;
                                    // A date format dd/MM/yyyy and a time format HH:mm give the
                                    // pattern dd/MM/yyyy HH:mm. When only one of them is set, that
                                    // one is used alone.
                                    if ((!string.IsNullOrEmpty(innerdateFormat) && !string.IsNullOrEmpty(innertimeFormat))) {
                                        concatenateDateTime = ((innerdateFormat + " ") 
                                                        + (innertimeFormat));
                                    } else if ((string.IsNullOrEmpty(innerdateFormat) && !string.IsNullOrEmpty(innertimeFormat))) {
                                        concatenateDateTime = innertimeFormat;
                                    } else if ((!string.IsNullOrEmpty(innerdateFormat) && string.IsNullOrEmpty(innertimeFormat))) {
                                        concatenateDateTime = innerdateFormat;
                                    } else {
                                        concatenateDateTime = string.Empty;
                                    }

                                    // With no pattern, or one equal to DefaultDateTimeFormat, the
                                    // value is parsed loosely with the invariant culture instead
                                    // of exactly.
                                    if ((string.IsNullOrEmpty(concatenateDateTime) || string.Equals(concatenateDateTime, DefaultDateTimeFormat, StringComparison.InvariantCultureIgnoreCase))) {
                                        valueDate = System.Convert.ToDateTime(valueToApply, CultureInfo.InvariantCulture);
                                    } else {
                                        valueDate = DateTime.ParseExact(valueToApply, concatenateDateTime, CultureInfo.InvariantCulture);
                                    }
                                } else {
                                    // Other metadata dates follow the same rule using only the
                                    // date format read above, so they ignore the time format.
                                    if ((string.IsNullOrEmpty(dateFormat) | string.Equals(dateFormat, DefaultDateFormat, StringComparison.InvariantCultureIgnoreCase))) {
                                        valueDate = DateTime.Parse(valueToApply, CultureInfo.InvariantCulture);
                                    } else {
                                        valueDate = DateTime.ParseExact(valueToApply, dateFormat, CultureInfo.InvariantCulture);
                                    }
                                }
                            } else {
                                valueDate = System.Convert.ToDateTime(valueToApply, CultureInfo.InvariantCulture);
                            }
                        }
                    }
                    // The block name is matched lowercased, so case does not matter. Cases other
                    // than default, day and concatenate read allStrings[1] or later. A missing
                    // segment throws IndexOutOfRangeException, which is caught inside ifequal and
                    // otherwise by the outer catch.
                    switch (propertyPath.ToLower()) {
                        case "folder": {
                            // Segment 1 is a position counted from the right end of the
                            // backslash-separated path.
                            string position = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            int valueint = 0;
                            if ((!string.IsNullOrEmpty(valueToApply) && int.TryParse(position, out valueint))) {
                                string[] valWords = valueToApply.Split(new char[] { '\\' });
                                int valWordsCount = valWords.Length;
                                // valWordsCount - 1 is each segment's distance from the end. For
                                // A\B\C, position 0 gives C, 1 gives B and 2 gives A. A position
                                // past either end matches nothing and leaves the result empty.
                                foreach (string strvalue in valWords) {
                                    if ((valWordsCount - 1) == valueint) {
                                        propertyvalue = strvalue.Trim();
                                    }
                                    valWordsCount = (valWordsCount - 1);
                                }
                            } else {
                                // An empty value or a non-numeric position marks an error.
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "lefttext": {
                            // Segment 1 is a character count.
                            string count = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            int valueint = 0;
                            if ((!string.IsNullOrEmpty(valueToApply) && int.TryParse(count, out valueint))) {
                                // Keeps the first n characters, and a count at or beyond the
                                // length returns the whole value. For abcdef and 2 the result is
                                // ab. A negative count makes Substring throw, which the outer
                                // catch records.
                                if ((valueint < valueToApply.Length)) {
                                    propertyvalue = valueToApply.Substring(0, valueint);
                                } else {
                                    propertyvalue = valueToApply;
                                }
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "righttext": {
                            string count = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            int valueint = 0;
                            if ((!string.IsNullOrEmpty(valueToApply) && int.TryParse(count, out valueint))) {
                                // Keeps the last n characters, so abcdef and 2 give ef. A count at
                                // or beyond the length returns the whole value.
                                if ((valueint < valueToApply.Length)) {
                                    propertyvalue = valueToApply.Substring((valueToApply.Length - valueint), valueint);
                                } else {
                                    propertyvalue = valueToApply;
                                }
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "middletext": {
                            string count = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            int valueint = 0;
                            if ((!string.IsNullOrEmpty(valueToApply) && int.TryParse(count, out valueint))) {
                                // Drops the first n characters and keeps the rest, so abcdef and 2
                                // give cdef. Unlike lefttext, a count at or beyond the length is
                                // an error rather than the whole value.
                                if ((valueint < valueToApply.Length)) {
                                    propertyvalue = valueToApply.Substring(valueint, (valueToApply.Length - valueint));
                                } else {
                                    errorOccured = true;
                                    propertyvalue = "";
                                }
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "exceptlefttext": {
                            string count = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            int valueint = 0;
                            if ((!string.IsNullOrEmpty(valueToApply) && int.TryParse(count, out valueint))) {
                                // Keeps all but the last n characters, so abcdef and 2 give abcd.
                                // A count at or beyond the length is an error.
                                if ((valueint < valueToApply.Length)) {
                                    propertyvalue = valueToApply.Substring(0, (valueToApply.Length - valueint));
                                } else {
                                    errorOccured = true;
                                    propertyvalue = "";
                                }
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "ifequal": {
                            try {
                                // Segment 1 holds the operator name followed by its operand, and
                                // segments 2 and 3 are the results for true and false. Any missing
                                // segment lands in the catch below.
                                string condition = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                                // Without both markers there is no operand, so the block is an
                                // error.
                                if ((condition.Contains(HTML_AMPERSAND) & condition.Contains(HTML_SEMICOLON))) {
                                    int indexofsingle = condition.IndexOf(HTML_AMPERSAND);
                                    int indexofsemicolon = condition.IndexOf(HTML_SEMICOLON);
                                    // The operand runs from one character after the start of the
                                    // first HTML_AMPERSAND up to the first HTML_SEMICOLON. The
                                    // operator name is everything before HTML_AMPERSAND.
                                    string valueonlyprefix = condition.Substring((indexofsingle + 1), (indexofsemicolon - indexofsingle - 1));
                                    condition = condition.Substring(0, indexofsingle);
                                    valueonlyprefix = valueonlyprefix.Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                                    string totrue = allStrings[2].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                                    string tofalse = allStrings[3].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });

                                    // The true and false results get the same lowercasing and
                                    // reference resolution as the main value, so either may be a
                                    // literal or a file-row column.
                                    if ((totrue.Contains(HTML_AMPERSAND) & totrue.Contains(HTML_SEMICOLON))) {
                                        totrue = totrue.ToLower();
                                    }
                                    if ((tofalse.Contains(HTML_AMPERSAND) & tofalse.Contains(HTML_SEMICOLON))) {
                                        tofalse = tofalse.ToLower();
                                    }

                                    if ((!string.IsNullOrEmpty(totrue))) {
                                        if (totrue.Contains(CustomPropertyPrefix)) {
                                            totrue = ApplyBlock(totrue.Substring(0, totrue.LastIndexOf('.')), BlockProperty.Txt.ToString(), null);
                                        } else if (totrue.Contains(MetadataPropertyPrefix)) {
                                            totrue = ApplyBlock(totrue.Substring(0, totrue.LastIndexOf('.')), BlockProperty.Field.ToString(), localFileRow);
                                        }
                                    }

                                    if ((!string.IsNullOrEmpty(tofalse))) {
                                        if (tofalse.Contains(CustomPropertyPrefix)) {
                                            tofalse = ApplyBlock(tofalse.Substring(0, tofalse.LastIndexOf('.')), BlockProperty.Txt.ToString(), null);
                                        } else if (tofalse.Contains(MetadataPropertyPrefix)) {
                                            tofalse = ApplyBlock(tofalse.Substring(0, tofalse.LastIndexOf('.')), BlockProperty.Field.ToString(), localFileRow);
                                        }
                                    }
                                    // Operator names are matched lowercased. An unknown operator
                                    // leaves the result empty without setting errorOccured.
                                    switch (condition.ToLower()) {
                                        case "startswith": {
                                            // StartsWith and EndsWith here are case-sensitive and
                                            // use the current culture, while equals below ignores
                                            // case.
                                            if (valueToApply.StartsWith(valueonlyprefix)) {
                                                propertyvalue = totrue;
                                            } else {
                                                propertyvalue = tofalse;
                                            }
                                            break;
                                        }
                                        case "equals": {
                                            // Compares with ignoreCase set to true, so Abc equals
                                            // abc.
                                            int result = String.Compare(valueToApply, valueonlyprefix, true);
                                            if (object.Equals(result, 0)) {
                                                propertyvalue = totrue;
                                            } else {
                                                propertyvalue = tofalse;
                                            }
                                            break;
                                        }
                                        case "endswith": {
                                            if (valueToApply.EndsWith(valueonlyprefix)) {
                                                propertyvalue = totrue;
                                            } else {
                                                propertyvalue = tofalse;
                                            }
                                            break;
                                        }
                                    }
                                } else {
                                    errorOccured = true;
                                    propertyvalue = "";
                                }
                            } catch {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "day": {
                            // Uses valueDate, so this is the current day unless the date-parsing
                            // step ran.
                            propertyvalue = valueDate.Day.ToString();
                            break;
                        }
                        case "month": {
                            // The token is uppercased because in .NET formats M is month and m is
                            // minute, so m, mm and mmm become M, MM and MMM.
                            valueToApply = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES }).ToUpper();
                            if ((string.Equals(valueToApply, BlockValue.m.ToString(), StringComparison.InvariantCultureIgnoreCase) | (string.Equals(valueToApply, BlockValue.mm.ToString(), StringComparison.InvariantCultureIgnoreCase) | string.Equals(valueToApply, BlockValue.mmm.ToString(), StringComparison.InvariantCultureIgnoreCase)))) {
                                // A lone M would be read as the standard month-day pattern, so the
                                // % prefix forces the custom month number. Month 7 gives 7 with M,
                                // 07 with MM, and the culture's abbreviated month name with MMM.
                                propertyvalue = valueDate.ToString(valueToApply.Length == 1 ? "%" + valueToApply : valueToApply);
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "year": {
                            valueToApply = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            // The token goes to ToString without a check. An invalid format throws
                            // FormatException into the outer catch.
                            propertyvalue = valueDate.ToString(valueToApply);
                            break;
                        }
                        case "yearformat": {
                            // The token is lowercased and must be yy or yyyy; anything else is an
                            // error.
                            valueToApply = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES }).ToLower();
                            if ((string.Equals(valueToApply, BlockValue.yy.ToString(), StringComparison.InvariantCultureIgnoreCase) | string.Equals(valueToApply, BlockValue.yyyy.ToString(), StringComparison.InvariantCultureIgnoreCase))) {
                                propertyvalue = valueDate.ToString(valueToApply);
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "date": {
                            TimeSpan span = TimeSpan.Zero;
                            DateTime compareTo = DateTime.Now;
                            double totalDays = 0;
                            // Segment 1 is the date to compare with. An empty segment ends the
                            // block with an empty result and no error flag.
                            valueToApply = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            if ((string.IsNullOrEmpty(valueToApply))) {
                                break;
                            }
                            try {
                                // if it is nowfn -> Current Date and Time
                                if (string.Equals(valueToApply, PropertyCondition.Now.ToString(), StringComparison.InvariantCultureIgnoreCase)) {
                                    compareTo = System.DateTime.Now;
                                } else {
                                    if ((valueToApply.Contains(HTML_AMPERSAND) & valueToApply.Contains(HTML_SEMICOLON))) {
                                        valueToApply = valueToApply.ToLower();
                                    }

                                    // Custom and metadata references are resolved the same way as
                                    // the main value before they are parsed.
                                    if ((valueToApply.Contains(CustomPropertyPrefix))) {
                                        valueToApply = ApplyBlock(valueToApply.Substring(0, valueToApply.LastIndexOf('.')), BlockProperty.Txt.ToString(), null);
                                        compareTo = System.Convert.ToDateTime(valueToApply, CultureInfo.InvariantCulture);
                                    } else if ((valueToApply.Contains(MetadataPropertyPrefix))) {
                                        valueToApply = ApplyBlock(valueToApply.Substring(0, valueToApply.LastIndexOf('.')), BlockProperty.Field.ToString(), localFileRow);
                                        // dateFormat is filled only when propertyPath is in
                                        // predefinedfiledataproperties. Otherwise it is empty and
                                        // this falls back to DateTime.Parse.
                                        if ((string.IsNullOrEmpty(dateFormat) | string.Equals(dateFormat, DefaultDateFormat, StringComparison.InvariantCultureIgnoreCase))) {
                                            compareTo = DateTime.Parse(valueToApply, CultureInfo.InvariantCulture);
                                        } else {
                                            compareTo = DateTime.ParseExact(valueToApply, dateFormat, CultureInfo.InvariantCulture);
                                        }
                                    } else {
                                        compareTo = DateTime.Parse(valueToApply, CultureInfo.InvariantCulture);
                                    }
                                }
                                // Each branch subtracts the earlier date from the later one, so
                                // the span is never negative and the result is the absolute
                                // distance.
                                int differenceResult = DateTime.Compare(valueDate, compareTo);

                                if ((differenceResult < 0)) {
                                    span = compareTo.Subtract(valueDate);
                                } else if ((differenceResult == 0)) {
                                    span = TimeSpan.Zero;
                                } else if ((differenceResult > 0)) {
                                    span = valueDate.Subtract(compareTo);
                                }
                                // Math.Round rounds halves to even. 36 hours (1.5 days) gives 2,
                                // 12 hours (0.5 days) gives 0, and 60 hours (2.5 days) gives 2.
                                totalDays = System.Math.Round(span.TotalDays);
                                propertyvalue = totalDays.ToString().TrimStart(new char[] { '-' });
                            } catch {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "split": {
                            // Segment 1 is the separator and segment 2 is a one-based position.
                            string spliter = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            string strpos = allStrings[2].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            if (string.IsNullOrEmpty(valueToApply) | string.IsNullOrEmpty(spliter)) {
                                break;
                            }
                            // The full separator string must occur in the value, or the block is
                            // an error.
                            if ((valueToApply.Contains(spliter))) {
                                int pos = 0;
                                if ((int.TryParse(strpos, out pos) == false)) {
                                    break;
                                }
                                // spliter.ToArray() turns the separator into characters, each one
                                // a delimiter on its own, and empty pieces are dropped. For a-b--c
                                // with separator - the pieces are a, b and c, so position 3 yields
                                // c.
                                string[] allsplitvalue = valueToApply.Split(spliter.ToArray(), StringSplitOptions.RemoveEmptyEntries);
                                // Position 0 is treated as 1. A position beyond the piece count,
                                // or a non-numeric one, ends with an empty result and no error
                                // flag. A negative position makes the index throw into the outer
                                // catch.
                                if ((object.Equals(pos, 0))) {
                                    pos = (pos + 1);
                                }
                                if ((allsplitvalue.Count() < pos)) {
                                    break;
                                }
                                propertyvalue = allsplitvalue[(pos - 1)];
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "regularexpression": {
                            // An unescaped pipe in a pattern would already have split the content.
                            // An escaped one keeps its backslash, which the regex reads as a
                            // literal pipe.
                            string searchPattern = allStrings[1].Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                            if ((searchPattern.Contains(SingleQuoteHTMLCharacter))) {
                                searchPattern = searchPattern.Replace(SingleQuoteHTMLCharacter, SINGLE_QUOTES.ToString());
                            }
                            if ((searchPattern.Contains(DoubleQuoteHTMLCharacter))) {
                                searchPattern = searchPattern.Replace(DoubleQuoteHTMLCharacter, DOUBLE_QUOTES.ToString());
                            }
                            try {
                                if ((!string.IsNullOrEmpty(valueToApply) && !string.IsNullOrEmpty(searchPattern))) {
                                    // An invalid pattern throws ArgumentException here, and the
                                    // catch below records it as an error.
                                    Regex objReg = new Regex(searchPattern, RegexOptions.CultureInvariant);
                                    // SearchPattern
                                    MatchCollection mc = objReg.Matches(valueToApply);
                                    // Content
                                    foreach (Match m in mc) {
                                        // Only the first non-empty match is kept. No match leaves
                                        // the result empty without setting errorOccured.
                                        if ((m.Success && !string.IsNullOrEmpty(m.Value))) {
                                            propertyvalue = m.Value;
                                            break;
                                        }
                                    }
                                } else {
                                    errorOccured = true;
                                    propertyvalue = "";
                                }
                            } catch {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        case "concatenate": {
                            // Concatenate splits the raw content on commas instead of using the
                            // pipe segments. Each piece may be a literal or a reference, and the
                            // pieces are joined with no separator.
                            string[] splitvalue = content.Split(',');
                            if ((splitvalue.Count() > 0)) {
                                foreach (string eachvalue in splitvalue) {
                                    string newvalue = eachvalue;
                                    newvalue = newvalue.Trim().TrimStart(new char[] { DOUBLE_QUOTES }).TrimEnd(new char[] { DOUBLE_QUOTES });
                                    if ((newvalue.Contains(SingleQuoteHTMLCharacter))) {
                                        newvalue = newvalue.Replace(SingleQuoteHTMLCharacter, SINGLE_QUOTES.ToString());
                                    }
                                    if ((newvalue.Contains(DoubleQuoteHTMLCharacter))) {
                                        newvalue = newvalue.Replace(DoubleQuoteHTMLCharacter, DOUBLE_QUOTES.ToString());
                                    }
                                    if ((newvalue.Contains(HTML_AMPERSAND) & newvalue.Contains(HTML_SEMICOLON))) {
                                        newvalue = newvalue.ToLower();
                                    }

                                    // Each piece is resolved the same way as the main value and
                                    // then appended in order.
                                    if ((newvalue.Contains(CustomPropertyPrefix))) {
                                        newvalue = ApplyBlock(newvalue.Substring(0, newvalue.LastIndexOf('.')), BlockProperty.Txt.ToString(), null);
                                    } else if ((newvalue.Contains(MetadataPropertyPrefix))) {
                                        newvalue = ApplyBlock(newvalue.Substring(0, newvalue.LastIndexOf('.')), BlockProperty.Field.ToString(), localFileRow);
                                    }
                                    propertyvalue += newvalue;
                                }
                            } else {
                                errorOccured = true;
                                propertyvalue = "";
                            }
                            break;
                        }
                        default: {
                            // Unknown block names, including Text, return the block rebuilt from
                            // its name and its content framed by SINGLE_QUOTES and DOUBLE_QUOTES,
                            // and they are not logged.
                            directTextOrDate = true;
                            propertyvalue = ((propertyPath + (SINGLE_QUOTES 
                                        + (content + DOUBLE_QUOTES))));
                            break;
                        }
                    }
                    // errorOccured is a field that is not reset on entry. A non-empty result
                    // clears it, while an empty result without a failure keeps its earlier value.
                    if ((!string.IsNullOrEmpty(propertyvalue))) {
                        errorOccured = false;
                    }
                    // The log row holds the rebuilt block text and the result. Its status is
                    // Condition when errorOccured is set, and Value otherwise.
                    if ((!directTextOrDate)) {
                        if (object.Equals(errorOccured, true)) {
                            dtNotExecutedBlocksInBlockblogCfmappings.Rows.Add((propertyPath + (SINGLE_QUOTES 
                                                    + (content + DOUBLE_QUOTES))), propertyvalue, "Condition");
                        } else {
                            dtNotExecutedBlocksInBlockblogCfmappings.Rows.Add((propertyPath + (SINGLE_QUOTES 
                                                    + (content + DOUBLE_QUOTES))), propertyvalue, "Value");
                        }
                    }
                }
            } catch (Exception ex) {
                // Any exception not caught inside a case lands here. The row carries the partial
                // result, with the exception message as its status.
                errorOccured = true;
                dtNotExecutedBlocksInBlockblogCfmappings.Rows.Add((propertyPath + (SINGLE_QUOTES 
                                        + (content + DOUBLE_QUOTES))), propertyvalue, ex.Message);
            }
            return propertyvalue;
        }
        /// <summary>
        /// Resolves a reference name. Only the Field kind, compared trimmed and case-insensitively,
        /// does any work: it returns the named column of fileRow as text. Any other kind returns an
        /// empty string without touching fileRow.
        /// </summary>
        public string ApplyBlock(string metadata, string propertyType, DataRow fileRow) {
            string metadataValue = string.Empty;
            if (string.Equals(propertyType.Trim(), BlockProperty.Field.ToString(), StringComparison.InvariantCultureIgnoreCase)) {
                try {
                    // With no file row, importState is set to InitialFile and the empty string is
                    // returned.
                    if ((fileRow == null)) {
                        importState = SynchronizationTaskState.InitialFile;
                    } else {
                        // The DataRow indexer throws ArgumentException for an unknown column name.
                        // A DBNull value becomes an empty string.
                        metadataValue = fileRow[metadata.Trim()].ToString();
                    }
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName, "Failed to apply field block:{0}", ex.Message);
                    // A missing column is reported through importState, built by concatenating
                    // FieldName, the name and NotExist. The caller still receives an empty string.
                    importState = (SynchronizationTaskState.FieldName + (metadata + SynchronizationTaskState.NotExist));
                }
            }
            return metadataValue;
        }
        /// <summary>
        /// Decodes percent-escapes with Uri.UnescapeDataString. On failure it logs the input and
        /// falls back to HttpUtility.UrlDecode, which also turns + into a space. If that fails too,
        /// it returns an empty string.
        /// </summary>
        private string URLDecode(string text) {
            String decodedStr = string.Empty;
            try {
                decodedStr = Uri.UnescapeDataString(text);
            } catch (Exception ex) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName, "Content:{0},Message:{1}", text, ex.Message);
                try {
                    decodedStr = HttpUtility.UrlDecode(text);
                } catch (Exception) {
                    decodedStr = String.Empty;
                }
            }
            return decodedStr;
        }

        private String GetDomainAndUserName(ICredentials crd) {
            string result = (Environment.UserDomainName + (@"\" + Environment.UserName));
            try {
                if ((crd != null)) {
                    // A credential that is not a NetworkCredential throws InvalidCastException
                    // here. The catch logs it and the default identity is returned.
                    NetworkCredential cred = ((NetworkCredential)(crd));
                    if ((!string.IsNullOrEmpty(cred.Domain) && !string.IsNullOrEmpty(cred.UserName))) {
                        result = (cred.Domain + (@"\" + cred.UserName));
                    } else if ((!string.IsNullOrEmpty(cred.UserName) && cred.UserName.Contains(@"\"))) {
                        result = cred.UserName;
                    } else if ((!string.IsNullOrEmpty(cred.UserName))) {
                        result = cred.UserName;
                    }
                }
            } catch (Exception exc) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName, "GD-123:", exc.Message);
            }
            return result;
        }
        /// <summary>
        /// True only for File_Mapping tasks that require version suppression. The &amp;&amp; skips
        /// reading importOptions for other actions.
        /// </summary>
        private bool IsVersionSuppressEnabled {
            get {
                return ((taskAction == ActionType.File_Mapping) && importOptions.FileOptions.VersionSuppressRequired);
            }
        }

        #region "ISyncTask implementation"

        /// <summary>
        /// This ISyncTask member always returns false, so the task never reports a soft cancel.
        /// </summary>
        public bool IsTaskSoftCancelSignaled {
            get {
                return false;
            }
        }

        #endregion

        /// <summary>
        /// Sends the synchronization settings log, and only when isThereWebServiceError is set.
        /// ActionIdentifier and ActionParameter are assigned before ConfigureDocKITRequestContext
        /// so they are in place when the context is configured. Failures are logged and not
        /// rethrown.
        /// </summary>
        internal void
        PostSynchronizationSettingsLogInfo(SynchronizationLogInfo currentLogInfo,
        string userName, bool isRunInBackEnd) {
            if (isThereWebServiceError) {
                SynchronizationSettingsLogInfo syncSettingsLogInfo = null;
                this.ActionIdentifier = UserActionIdentifiers.SYNCHRONIZATION_SETTINGS_LOG;
                this.ActionParameter = currentLogInfo.GetActionParameter();
                ConfigureDocKITRequestContext();
                try {
                    // A non-empty userName selects the constructor overload that takes it;
                    // otherwise the overload without it is used. Both overloads send the same
                    // request type.
                    if ((string.IsNullOrEmpty(userName) == false)) {
                        syncSettingsLogInfo = new SynchronizationSettingsLogInfo(this,
                        currentLogInfo, userName, isRunInBackEnd);
                        DocKITRequestManager.SafeMethodInvoke(
                        Pelvera.SharePoint.Remoting.RequestManagement.RequestType.List_Operation_Library_Update,
                        syncSettingsLogInfo, false, "");
                    } else {
                        syncSettingsLogInfo = new SynchronizationSettingsLogInfo(this,
                        currentLogInfo, isRunInBackEnd);
                        DocKITRequestManager.SafeMethodInvoke(
                        Pelvera.SharePoint.Remoting.RequestManagement.RequestType.List_Operation_Library_Update,
                        syncSettingsLogInfo, false, "");
                    }
                } catch (SoapException exp) {
                    // For SOAP faults, the detail element's inner text is logged when present, and
                    // the exception message otherwise.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to PostSynchronizationSettingsLogInfo\nErrorMessage:{0}\nActionParameter:{1}",
                    exp.Detail != null ? exp.Detail.InnerText : exp.Message, currentLogInfo.GetActionParameter());
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to PostSynchronizationSettingsLogInfo\nErrorMessage:{0}\nActionParameter:{1}",
                    ex.Message, currentLogInfo.GetActionParameter());
                } finally {
                    syncSettingsLogInfo = null;
                }
            }
        }

        /// <summary>
        /// Asks whether a valid report name already exists for uniqueId. It returns true when
        /// isThereWebServiceError is not set or when the call fails, so false can only come from
        /// the info object's answer.
        /// </summary>
        internal bool
        IsValidReportNameAlreadyExists(SynchronizationLogInfo currentLogInfo,
        double uniqueId) {
            bool isValidReportNameAlreadyExists = true;
            if (isThereWebServiceError) {
                ValidReportNameExistenceInfo validReportNameExistenceInfo = null;
                this.ActionIdentifier = UserActionIdentifiers.SYNCHRONIZATION_SETTINGS_LOG;
                this.ActionParameter = currentLogInfo.GetActionParameter();
                ConfigureDocKITRequestContext();
                try {
                    validReportNameExistenceInfo = new ValidReportNameExistenceInfo(this,
                    currentLogInfo, uniqueId);
                    DocKITRequestManager.SafeMethodInvoke(
                    Pelvera.SharePoint.Remoting.RequestManagement.RequestType.List_Operation_Library_Update,
                    validReportNameExistenceInfo, false, "");
                    // The answer is read from the info object after SafeMethodInvoke returns.
                    isValidReportNameAlreadyExists = validReportNameExistenceInfo.IsValidReportNameAlreadyExists;
                } catch (SoapException exp) {
                    isValidReportNameAlreadyExists = true;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to IsValidReportNameAlreadyExists\nErrorMessage:{0}\nActionParameter:{1}",
                    exp.Detail != null ? exp.Detail.InnerText : exp.Message, currentLogInfo.GetActionParameter());
                } catch (Exception ex) {
                    isValidReportNameAlreadyExists = true;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to IsValidReportNameAlreadyExists\nErrorMessage:{0}\nActionParameter:{1}",
                    ex.Message, currentLogInfo.GetActionParameter());
                } finally {
                    validReportNameExistenceInfo = null;
                }
            }
            return isValidReportNameAlreadyExists;
        }

        /// <summary>
        /// Requests the move of the mapping tab id to the logs. It uses the same guard, setup order
        /// and log-on-failure handling as PostSynchronizationSettingsLogInfo, but with
        /// MOVE_MAPPING_TAB_ID_TO_LOGS and the move request type.
        /// </summary>
        internal void
        MoveMappingTabIdToLogs(SynchronizationLogInfo currentLogInfo,
        bool isRunInBackEnd) {
            if (isThereWebServiceError) {
                MoveMappingTabIdToLogsInfo logsInfo = null;
                this.ActionIdentifier = UserActionIdentifiers.MOVE_MAPPING_TAB_ID_TO_LOGS;
                this.ActionParameter = currentLogInfo.GetActionParameter();
                ConfigureDocKITRequestContext();
                try {
                    logsInfo = new MoveMappingTabIdToLogsInfo(this, currentLogInfo,
                    isRunInBackEnd);
                    DocKITRequestManager.SafeMethodInvoke(
                    Pelvera.SharePoint.Remoting.RequestManagement.RequestType.List_Operation_Library_Move,
                    logsInfo, false, "");
                } catch (SoapException exp) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to MoveMappingTabIdToLogs\nErrorMessage:{0}\nActionParameter:{1}",
                    exp.Detail != null ? exp.Detail.InnerText : exp.Message, currentLogInfo.GetActionParameter());
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName,
                    "Failed to MoveMappingTabIdToLogs\nErrorMessage:{0}\nActionParameter:{1}",
                    ex.Message, currentLogInfo.GetActionParameter());
                } finally {
                    logsInfo = null;
                }
            }
        }

        /// <summary>
        /// Audiences keyed by lowercased name, as filled by FillGlobalAudienceInfo.
        /// </summary>
        public Dictionary<string, Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPGlobalAudience> GlobalAudienceData {
            get {
                return globalAudienceData;
            }
        }

        /// <summary>
        /// Reads and writes runInBackEnd.
        /// </summary>
        public bool IsRunInBackEnd {
            get {
                return runInBackEnd;
            }
            set {
                runInBackEnd = value;
            }
        }

        /// <summary>
        /// Rebuilds the audience cache only when the servicing info exists and its daemon is
        /// running; otherwise the previous dictionary is kept.
        /// </summary>
        internal void
        FillGlobalAudienceInfo() {
            if ((DocKITSPUpdateServicingInfo != null) && DocKITSPUpdateServicingInfo.IsDaemonRunning) {
                // The dictionary is created before the fetch, so after a failure the property
                // exposes a new dictionary holding whatever was added before the error.
                globalAudienceData = new Dictionary<string, Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPGlobalAudience>();
                Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPGlobalAudience[] globalAudiences;
                try {
                    globalAudiences = null;
                    globalAudiences = DocKITSPUpdateServicingInfo.GetSPAudience();
                    if ((globalAudiences != null)) {
                        foreach (Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPGlobalAudience globalAudience in globalAudiences) {
                            // Keys are lowercased with the invariant culture so lookups ignore
                            // case. Two names that differ only in case make Add throw, which ends
                            // the loop through the catch.
                            globalAudienceData.Add(globalAudience.AudienceName.ToLowerInvariant(),
                            globalAudience);
                        }
                    }
                } catch (Exception ex) {
                    // The logged message names the site URL from serverConnection, ended with
                    // HTML_SEMICOLON.
                    string errorMessage = string.Concat("GetSPAudience function failed for ",
                                        serverConnection.GetSiteInfo().GetSiteUrl(), HTML_SEMICOLON);

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DocKITTaskName, "{0} Exception Message:{1}",
                    errorMessage, ex.Message);
                }
            }
        }
    }
}
