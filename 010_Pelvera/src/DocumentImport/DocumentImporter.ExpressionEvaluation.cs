/*
 * Turns one expression row into a text value for a document field and resolves the operands the
 * expressions refer to. EvaluateExpression picks a branch by Fieldtype and reads its operands from
 * columns of dr. An operand containing the bvh marker is replaced through ReadDocumentProperty
 * with the bvi source and the file path. An operand containing the bvj marker is replaced from
 * SuppliedDataRow with the buh source. The isDateTime field, which EvaluateExpression resets and
 * the bvd branch sets, tells ReadDocumentProperty whether file times carry a clock part. Failures
 * inside ReadDocumentProperty are reported through the strDKITErrorMsg field, not thrown, and
 * UnescapeValue decodes percent-escaped text.
 */
using System;
using System.Web;
using System.Data;
using System.IO;
using System.Globalization;
using DSOFile;
using Logging;
using ResourceStrings = Resources.ResourceStrings;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        #region Private Functions:

        /// <summary>
        /// Returns the value of one expression: dr supplies the operand in column bvg and,
        /// depending on the branch, a mode, count or operator in bvk, match text in bvl and
        /// true/false results in bvr and bvs. The result is empty when Fieldtype matches no branch,
        /// or when a text branch finds an empty operand.
        /// </summary>
        private string EvaluateExpression(string Fieldtype, DataRow dr, DataRow SuppliedDataRow, string FilePath)
        {
            // Starts empty so that any branch whose guard fails returns an empty string rather
            // than null.
            string metaName = string.Empty;
            // Reset on every call, so a file time read by an earlier call in the bvd branch does
            // not make this call's file times carry a clock part.
            isDateTime = false;
            // Substring branch: the cut is made either at the first occurrence of a marker text or
            // at a numeric position, both taken from column bvl.
            if (Fieldtype == ResourceStrings.buq())
            {
                // The operand is the raw expression text; the two checks below may replace it with
                // a property value.
                string strColumnValue = dr[ResourceStrings.bvg()].ToString();

                // For text such as "Title.abc", the part before the last '.' ("Title") is the
                // property name passed on, and the returned value replaces the whole operand.
                if (strColumnValue != null && strColumnValue.Contains(ResourceStrings.bvh()))
                {
                    strColumnValue = ReadDocumentProperty(strColumnValue.Substring(0, strColumnValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                // Runs on the value as it stands after the first check, so a value read from the
                // file that itself contains the bvj marker is resolved again from SuppliedDataRow.
                if (strColumnValue != null && strColumnValue.Contains(ResourceStrings.bvj()))
                {
                    strColumnValue = ReadDocumentProperty(strColumnValue.Substring(0, strColumnValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }

                //--apply the SubString--//
                int strLength = strColumnValue.Length;
                // Mname chooses one of four cut modes; any other value leaves metaName empty.
                string Mname = dr[ResourceStrings.bvk()].ToString();
                // For the first two modes this is marker text, and for the last two it is a number
                // parsed with int.Parse.
                string charCountTo = dr[ResourceStrings.bvl()].ToString();

                // Keeps everything from the first occurrence of the marker onward, the marker
                // included: "ab-cd" with "-" gives "-cd".
                if (Mname == ResourceStrings.bvm())
                {
                    if (!string.IsNullOrEmpty(strColumnValue))
                    {
                        metaName = strColumnValue.Substring(strColumnValue.IndexOf(charCountTo));
                    }
                }
                else if (Mname == ResourceStrings.bvn())
                {
                    // Keeps everything up to and including the first occurrence of a
                    // single-character marker: "ab-cd" with "-" gives "ab-".
                    if (!string.IsNullOrEmpty(strColumnValue))
                    {
                        metaName = strColumnValue.Substring(0, strColumnValue.IndexOf(charCountTo) + 1);
                    }
                }
                else if (Mname == ResourceStrings.bvo())
                {
                    // Drops the first N characters: "abcdef" with "2" gives "cdef".
                    if (!string.IsNullOrEmpty(strColumnValue))
                    {
                        metaName = strColumnValue.Substring(int.Parse(charCountTo));
                    }
                }
                else if (Mname == ResourceStrings.bvp())
                {
                    // Keeps N + 1 characters, so the count is treated as a zero-based end index:
                    // "abcdef" with "2" gives "abc".
                    if (!string.IsNullOrEmpty(strColumnValue))
                    {
                        metaName = strColumnValue.Substring(0, int.Parse(charCountTo) + 1);
                    }
                }
            }
            else if (Fieldtype == ResourceStrings.bur())
            {
                // Token branch: picks one backslash-separated part of the operand, counted from
                // the end.
                string strOriginalValue = dr[ResourceStrings.bvg()].ToString();
                // The token index counts from the last part, starting at zero.
                int intTokenCount = int.Parse(dr[ResourceStrings.bvk()].ToString());
                // Counts down from the number of parts as the loop walks forward, so tokenCount -
                // 1 is the current part's distance from the end.
                int tokenCount = 0;
                if ((strOriginalValue != null) && (strOriginalValue.Contains(ResourceStrings.bvh())))
                {
                    strOriginalValue = ReadDocumentProperty(strOriginalValue.Substring(0, strOriginalValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strOriginalValue != null) && (strOriginalValue.Contains(ResourceStrings.bvj())))
                {
                    strOriginalValue = ReadDocumentProperty(strOriginalValue.Substring(0, strOriginalValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                // An empty operand is returned as it is, and is not split.
                if (!string.IsNullOrEmpty(strOriginalValue) && (strOriginalValue != null))
                {
                    // Trace for "a\b\c" with index 0: three parts; "a" tests 2, "b" tests 1, and
                    // "c" tests 0 and is returned trimmed. Index 2 returns "a", and an index of 3
                    // or more matches no part, so metaName stays empty.
                    string[] splitValue = strOriginalValue.Split('\\');
                    tokenCount = splitValue.Length;
                    foreach (string strSplitValue in splitValue)
                    {
                        if ((tokenCount - 1) == intTokenCount)
                        {
                            metaName = strSplitValue.Trim();
                            break;
                        }
                        tokenCount--;
                    }
                }
                else
                    metaName = strOriginalValue;
            }
            else if (Fieldtype == ResourceStrings.bus() || Fieldtype == ResourceStrings.but())
            {
                // Leading-characters branch: keeps the first N characters.
                string strSlashValue = dr[ResourceStrings.bvg()].ToString();
                int slashCountPoint = int.Parse(dr[ResourceStrings.bvk()].ToString());
                if ((strSlashValue != null) && (strSlashValue.Contains(ResourceStrings.bvh())))
                {
                    strSlashValue = ReadDocumentProperty(strSlashValue.Substring(0, strSlashValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strSlashValue != null) && (strSlashValue.Contains(ResourceStrings.bvj())))
                {
                    strSlashValue = ReadDocumentProperty(strSlashValue.Substring(0, strSlashValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                if (!string.IsNullOrEmpty(strSlashValue))
                {
                    // "abcdef" with 3 gives "abc"; a value no longer than N is returned whole.
                    if (strSlashValue.Length > slashCountPoint)
                        metaName = strSlashValue.Substring(0, slashCountPoint);
                    else
                        metaName = strSlashValue;
                }
            }
            else if (Fieldtype == ResourceStrings.buu() || Fieldtype == ResourceStrings.buv())
            {
                // Trailing-characters branch: keeps the last N characters.
                string strSlashPointValue = dr[ResourceStrings.bvg()].ToString();
                int SlashCount = int.Parse(dr[ResourceStrings.bvk()].ToString());
                if ((strSlashPointValue != null) && (strSlashPointValue.Contains(ResourceStrings.bvh())))
                {
                    strSlashPointValue = ReadDocumentProperty(strSlashPointValue.Substring(0, strSlashPointValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strSlashPointValue != null) && (strSlashPointValue.Contains(ResourceStrings.bvj())))
                {
                    strSlashPointValue = ReadDocumentProperty(strSlashPointValue.Substring(0, strSlashPointValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                if (!string.IsNullOrEmpty(strSlashPointValue))
                {
                    // The start index is Length - N, so "abcdef" with 2 gives "ef"; a value no
                    // longer than N is returned whole.
                    if (strSlashPointValue.Length > SlashCount)
                        metaName = strSlashPointValue.Substring(strSlashPointValue.Length - SlashCount, SlashCount);
                    else
                        metaName = strSlashPointValue;
                }
            }
            else if (Fieldtype == ResourceStrings.buw() || Fieldtype == ResourceStrings.bux())
            {
                // Drop-leading branch: removes the first N characters.
                string strValueTill = dr[ResourceStrings.bvg()].ToString();
                int CountTill = int.Parse(dr[ResourceStrings.bvk()].ToString());
                if ((strValueTill != null) && (strValueTill.Contains(ResourceStrings.bvh())))
                {
                    strValueTill = ReadDocumentProperty(strValueTill.Substring(0, strValueTill.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strValueTill != null) && (strValueTill.Contains(ResourceStrings.bvj())))
                {
                    strValueTill = ReadDocumentProperty(strValueTill.Substring(0, strValueTill.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                if (!string.IsNullOrEmpty(strValueTill))
                {
                    // "abcdef" with 2 gives "cdef"; a value whose length is N or less gives an
                    // empty string.
                    if (strValueTill.Length > CountTill)
                        metaName = strValueTill.Substring(CountTill, strValueTill.Length - CountTill);
                    else
                        metaName = string.Empty;
                }
            }
            else if (Fieldtype == ResourceStrings.buy() || Fieldtype == ResourceStrings.buz())
            {
                // Drop-trailing branch: removes the last N characters.
                string strValueEnd = dr[ResourceStrings.bvg()].ToString();
                int CountEnd = int.Parse(dr[ResourceStrings.bvk()].ToString());
                if ((strValueEnd != null) && (strValueEnd.Contains(ResourceStrings.bvh())))
                {
                    strValueEnd = ReadDocumentProperty(strValueEnd.Substring(0, strValueEnd.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strValueEnd != null) && (strValueEnd.Contains(ResourceStrings.bvj())))
                {
                    strValueEnd = ReadDocumentProperty(strValueEnd.Substring(0, strValueEnd.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                if (!string.IsNullOrEmpty(strValueEnd))
                {
                    // Uses >= so a length equal to N takes Substring(0, 0) and yields empty:
                    // "abcdef" with 2 gives "abcd", "ab" with 2 gives "".
                    if (strValueEnd.Length >= CountEnd)
                        metaName = strValueEnd.Substring(0, strValueEnd.Length - CountEnd);
                    else
                        metaName = string.Empty;
                }
            }
            else if (Fieldtype == ResourceStrings.bva())
            {
                // Conditional branch: compares the operand with match text and returns one of two
                // result values.
                string strCompareValue = dr[ResourceStrings.bvg()].ToString();
                string strCondition = dr[ResourceStrings.bvk()].ToString();
                string strMatchValue = dr[ResourceStrings.bvl()].ToString();
                string strTrueValue = dr[ResourceStrings.bvr()].ToString();
                string strFalseValue = dr[ResourceStrings.bvs()].ToString();
                if ((strCompareValue != null) && (strCompareValue.Contains(ResourceStrings.bvh())))
                {
                    strCompareValue = ReadDocumentProperty(strCompareValue.Substring(0, strCompareValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strCompareValue != null) && (strCompareValue.Contains(ResourceStrings.bvj())))
                {
                    strCompareValue = ReadDocumentProperty(strCompareValue.Substring(0, strCompareValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                // The result values are resolved the same way as the operand, so either result may
                // come from the file or from the supplied row.
                if ((strTrueValue != null) && (strTrueValue.Contains(ResourceStrings.bvh())))
                {
                    strTrueValue = ReadDocumentProperty(strTrueValue.Substring(0, strTrueValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strTrueValue != null) && (strTrueValue.Contains(ResourceStrings.bvj())))
                {
                    strTrueValue = ReadDocumentProperty(strTrueValue.Substring(0, strTrueValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }
                if ((strFalseValue != null) && (strFalseValue.Contains(ResourceStrings.bvh())))
                {
                    strFalseValue = ReadDocumentProperty(strFalseValue.Substring(0, strFalseValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                }
                if ((strFalseValue != null) && (strFalseValue.Contains(ResourceStrings.bvj())))
                {
                    strFalseValue = ReadDocumentProperty(strFalseValue.Substring(0, strFalseValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                }

                // Only the operator is trimmed here; an operator other than the three below leaves
                // metaName empty.
                string strOperator = strCondition.Trim();
                if (strOperator == ResourceStrings.bvm())
                {
                    // Starts-with test: the operand is trimmed, but the match text is not, and the
                    // test is case-sensitive.
                    if (strCompareValue.Trim().StartsWith(strMatchValue))
                        metaName = strTrueValue;
                    else
                        metaName = strFalseValue;
                }
                else if (strOperator == ResourceStrings.bvq())
                {
                    // Equality test: both sides are trimmed and compared ignoring case, so " ABC "
                    // matches "abc".
                    if (string.Compare(strCompareValue.Trim(), strMatchValue.Trim(), true) == 0)
                        metaName = strTrueValue;
                    else
                        metaName = strFalseValue;
                }
                else if (strOperator == ResourceStrings.bvn())
                {
                    // Ends-with test: the operand is trimmed, but the match text is not, and the
                    // test is case-sensitive.
                    if (strCompareValue.Trim().EndsWith(strMatchValue))
                        metaName = strTrueValue;
                    else
                        metaName = strFalseValue;
                }
            }
            else if (Fieldtype == ResourceStrings.bvb())
            {
                // Day branch: it falls back to today when the operand is empty or contains neither
                // marker.
                DateTime dtDay = DateTime.Now;
                string strDayValue = dr[ResourceStrings.bvg()].ToString();
                string strDateFormat = string.Empty;
                if (AppConfig2 != null)
                {
                    // The dbh format stays empty when there is no configuration. A value equal to
                    // bvt selects the general parse, and any other value is treated as an exact
                    // pattern.
                    strDateFormat = AppConfig2.DateFormats.dbh;
                }
                if (!string.IsNullOrEmpty(strDayValue))
                {
                    // Values read from the file are parsed with the current culture they are
                    // formatted in. Only supplied values use the configured format.
                    if ((strDayValue != null) && (strDayValue.Contains(ResourceStrings.bvh())))
                    {
                        strDayValue = ReadDocumentProperty(strDayValue.Substring(0, strDayValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtDay = DateTime.Parse(strDayValue, CultureInfo.CurrentCulture);
                    }
                    if ((strDayValue != null) && (strDayValue.Contains(ResourceStrings.bvj())))
                    {
                        strDayValue = ReadDocumentProperty(strDayValue.Substring(0, strDayValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        // With an exact pattern, a supplied value that does not match makes
                        // ParseExact throw FormatException, and this method does not catch it.
                        if (string.Equals(strDateFormat, ResourceStrings.bvt(), StringComparison.InvariantCultureIgnoreCase))
                            dtDay = DateTime.Parse(strDayValue, CultureInfo.InvariantCulture);
                        else
                            dtDay = DateTime.ParseExact(strDayValue, strDateFormat, CultureInfo.InvariantCulture);
                    }
                }
                // Day of month without padding: day 5 gives "5", not "05".
                metaName = dtDay.Day.ToString();
            }
            else if (Fieldtype == ResourceStrings.bvc())
            {
                // Month branch: unlike the day and year branches, it returns an empty string when
                // the operand is empty.
                DateTime dtMonth = DateTime.Now;
                string strMonthValue = dr[ResourceStrings.bvg()].ToString();
                // The month format chooses between a number, the first three characters of the
                // name, or the name with its last two characters removed.
                string strMonthFormat = dr[ResourceStrings.bvk()].ToString();
                string strDateFormat = string.Empty;
                if (AppConfig2 != null)
                {
                    strDateFormat = AppConfig2.DateFormats.dbh;
                }
                string strMonth = string.Empty;
                if (!string.IsNullOrEmpty(strMonthValue))
                {
                    if ((strMonthValue != null) && (strMonthValue.Contains(ResourceStrings.bvh())))
                    {
                        strMonthValue = ReadDocumentProperty(strMonthValue.Substring(0, strMonthValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtMonth = DateTime.Parse(strMonthValue, CultureInfo.CurrentCulture);
                    }
                    if ((strMonthValue != null) && (strMonthValue.Contains(ResourceStrings.bvj())))
                    {
                        strMonthValue = ReadDocumentProperty(strMonthValue.Substring(0, strMonthValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        if (string.Equals(strDateFormat, ResourceStrings.bvt(), StringComparison.InvariantCultureIgnoreCase))
                            dtMonth = DateTime.Parse(strMonthValue, CultureInfo.InvariantCulture);
                        else
                            dtMonth = DateTime.ParseExact(strMonthValue, strDateFormat, CultureInfo.InvariantCulture);
                    }
                    // Numeric month without padding, for example "3".
                    if (string.Equals(strMonthFormat, ResourceStrings.bvu(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        strMonth = dtMonth.Month.ToString();
                    }
                    else if (string.Equals(strMonthFormat, ResourceStrings.dgf(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The name is rendered with pattern bvu in the fixed culture bvv, so the
                        // output does not depend on the machine's culture; the first three
                        // characters are kept.
                        string strMonthName = dtMonth.ToString(ResourceStrings.bvu(), CultureInfo.CreateSpecificCulture(ResourceStrings.bvv()));
                        strMonth = strMonthName.Trim().Substring(0, 3);
                    }
                    else
                    {
                        string strMonthName = dtMonth.ToString(ResourceStrings.bvu(), CultureInfo.CreateSpecificCulture(ResourceStrings.bvv()));
                        // Drops the last two characters of the trimmed name: a 7-character name
                        // yields its first 5 characters.
                        strMonth = strMonthName.Trim().Remove(strMonthName.Trim().Length - 2, 2).Trim();
                    }
                }
                metaName = strMonth;
            }
            else if (Fieldtype == ResourceStrings.bvd())
            {
                // Time branch: it returns the time of day of the operand, or of now.
                DateTime dtTime = DateTime.Now;
                string strTimeValue = dr[ResourceStrings.bvg()].ToString();
                string strDatePart = AppConfig2.DateFormats.dbh;
                string strTimePart = AppConfig2.DateFormats.TimeFormat;
                // Set before any property is read, so ReadDocumentProperty returns file creation
                // and modification times with their clock part, and the time parses below have one
                // to read.
                isDateTime = true;
                // The exact pattern is the dbh date format followed by Ө and the time format; only
                // a combined pattern equal to bvw selects the general parse.
                string strDateTimeFormat = strDatePart + ResourceStrings.Ө() + strTimePart;
                if (!string.IsNullOrEmpty(strTimeValue))
                {
                    if (strTimeValue.Contains(ResourceStrings.bvh()))
                    {
                        strTimeValue = ReadDocumentProperty(strTimeValue.Substring(0, strTimeValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtTime = DateTime.Parse(strTimeValue, CultureInfo.CurrentCulture);
                    }
                    if (strTimeValue.Contains(ResourceStrings.bvj()))
                    {
                        strTimeValue = ReadDocumentProperty(strTimeValue.Substring(0, strTimeValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        if (string.Equals(strDateTimeFormat, ResourceStrings.bvw(), StringComparison.InvariantCultureIgnoreCase))
                            dtTime = DateTime.Parse(strTimeValue, CultureInfo.InvariantCulture);
                        else
                            dtTime = DateTime.ParseExact(strTimeValue, strDateTimeFormat, CultureInfo.InvariantCulture);
                    }
                }
                // TimeSpan text: 14:05:30 gives "14:05:30", and the default DateTime.Now also
                // carries a fraction such as "14:05:30.1234567".
                metaName = dtTime.TimeOfDay.ToString();
            }
            else if (Fieldtype == ResourceStrings.bve())
            {
                // Year branch: it falls back to the current year when there is no operand.
                DateTime dtYear = DateTime.Now;
                string strYearValue = dr[ResourceStrings.bvg()].ToString();
                string strYearFormat = dr[ResourceStrings.bvk()].ToString();
                string strDateFormat = string.Empty;
                if (AppConfig2 != null)
                {
                    strDateFormat = AppConfig2.DateFormats.dbh;
                }
                if (!string.IsNullOrEmpty(strYearValue))
                {
                    if (strYearValue.Contains(ResourceStrings.bvh()))
                    {
                        strYearValue = ReadDocumentProperty(strYearValue.Substring(0, strYearValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtYear = DateTime.Parse(strYearValue, CultureInfo.CurrentCulture);
                    }
                    if (strYearValue.Contains(ResourceStrings.bvj()))
                    {
                        strYearValue = ReadDocumentProperty(strYearValue.Substring(0, strYearValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        if (string.Equals(strDateFormat, ResourceStrings.bvt(), StringComparison.InvariantCultureIgnoreCase))
                            dtYear = DateTime.Parse(strYearValue, CultureInfo.InvariantCulture);
                        else
                            dtYear = DateTime.ParseExact(strYearValue, strDateFormat, CultureInfo.InvariantCulture);
                    }
                }
                // The year has no padding; the check below can shorten it.
                metaName = dtYear.Year.ToString();
                // The bvx format keeps the last two digits: Substring(2) on a four-digit year
                // drops the first two.
                if (string.Equals(strYearFormat, ResourceStrings.bvx(), StringComparison.InvariantCultureIgnoreCase))
                {
                    metaName = metaName.Substring(2);
                }
            }
            else if (Fieldtype == ResourceStrings.bvf())
            {
                // Difference branch: both dates default to now, so a missing side measures against
                // the moment of the call.
                DateTime dtFrom = DateTime.Now;
                DateTime dtTo = DateTime.Now;
                string strFromValue = dr[ResourceStrings.bvg()].ToString();
                string strToValue = dr[ResourceStrings.bvk()].ToString();
                // The dbh format is used for both dates when they come from the supplied row.
                string strDateFormat = AppConfig2.DateFormats.dbh;
                if (!string.IsNullOrEmpty(strFromValue))
                {
                    if ((strFromValue != null) && (strFromValue.Contains(ResourceStrings.bvh())))
                    {
                        strFromValue = ReadDocumentProperty(strFromValue.Substring(0, strFromValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtFrom = DateTime.Parse(strFromValue, CultureInfo.CurrentCulture);
                    }
                    if ((strFromValue != null) && (strFromValue.Contains(ResourceStrings.bvj())))
                    {
                        strFromValue = ReadDocumentProperty(strFromValue.Substring(0, strFromValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        if (string.Equals(strDateFormat, ResourceStrings.bvt(), StringComparison.InvariantCultureIgnoreCase))
                            dtFrom = DateTime.Parse(strFromValue, CultureInfo.InvariantCulture);
                        else
                            dtFrom = DateTime.ParseExact(strFromValue, strDateFormat, CultureInfo.InvariantCulture);
                    }
                }
                if (!string.IsNullOrEmpty(strToValue))
                {
                    if ((strToValue != null) && (strToValue.Contains(ResourceStrings.bvh())))
                    {
                        strToValue = ReadDocumentProperty(strToValue.Substring(0, strToValue.LastIndexOf('.')), ResourceStrings.bvi(), null, FilePath);
                        dtTo = DateTime.Parse(strToValue, CultureInfo.CurrentCulture);
                    }
                    if ((strToValue != null) && (strToValue.Contains(ResourceStrings.bvj())))
                    {
                        strToValue = ReadDocumentProperty(strToValue.Substring(0, strToValue.LastIndexOf('.')), ResourceStrings.buh(), SuppliedDataRow, FilePath);
                        if (string.Equals(strDateFormat, ResourceStrings.bvt(), StringComparison.InvariantCultureIgnoreCase))
                            dtTo = DateTime.Parse(strToValue, CultureInfo.InvariantCulture);
                        else
                            dtTo = DateTime.ParseExact(strToValue, strDateFormat, CultureInfo.InvariantCulture);
                    }
                }
                // TotalDays keeps fractions, and a negative difference loses its sign through
                // TrimStart('-'): From 3 days before To gives "-3", then "3", and 1.5 days gives
                // "1.5" in the current culture's number format.
                TimeSpan tsDifference = dtFrom.Subtract(dtTo);
                metaName = tsDifference.TotalDays.ToString().TrimStart('-');
            }
            else
            {
                // An unknown Fieldtype yields an empty result.
                metaName = "";
            }

            return metaName;
        }

        /// <summary>
        /// Resolves one named value for an expression operand. With source buh it reads a column of
        /// the supplied row; with source bul it reads file-system facts or OLE document summary
        /// properties of sFilepath. Any other source returns empty. Errors are written to
        /// strDKITErrorMsg, which is not cleared here, so callers see only the last message set.
        /// </summary>
        public string ReadDocumentProperty(string PropertyName, string strGettingFrom, DataRow drSuppliedProperties, string sFilepath)
        {
            string strValue = string.Empty;
            // The same bug value is passed to both the open helpers and CloseDocumentProperties.
            string CompleteFilePath = ResourceStrings.bug();
            _OleDocumentProperties oDocpro = null;
            // Supplied-row source: the trimmed property name is used as the column name.
            if (string.Equals(strGettingFrom, ResourceStrings.buh(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    if (drSuppliedProperties == null)
                    {
                        // With no row, an error message is set and the result stays empty.
                        strDKITErrorMsg = ResourceStrings.bui();
                    }
                    else
                        strValue = Convert.ToString(drSuppliedProperties[PropertyName.Trim()]);
                }
                catch (Exception)
                {
                    // The DataRow indexer throws when the column does not exist; the name is then
                    // reported in the message and the result stays empty.
                    strDKITErrorMsg = ResourceStrings.buj() + PropertyName + ResourceStrings.buk();
                }
            }
            else if (string.Equals(strGettingFrom, ResourceStrings.bul(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // TryOpenOleFile is tried first and TryOpenOleDocument only when it fails; the
                    // outcome is kept in the isLoadDocProSuccess field.
                    isLoadDocProSuccess = TryOpenOleFile(sFilepath, CompleteFilePath, ref oDocpro);
                    if (!isLoadDocProSuccess)
                    {
                        isLoadDocProSuccess = TryOpenOleDocument(sFilepath, CompleteFilePath, ref oDocpro);
                    }
                    // The comparisons below are ordinal and case-sensitive on the trimmed name.
                    string strPropertyName = PropertyName.Trim();
                    // The path-name, full-path, file-time and extension cases read only sFilepath,
                    // not oDocpro.
                    if (strPropertyName == ResourceStrings.avu())
                        strValue = GetNameFromPath(true, sFilepath);
                    else if (strPropertyName == ResourceStrings.bum())
                        strValue = GetNameFromPath(false, sFilepath);
                    else if (strPropertyName == ResourceStrings.aqi())
                        strValue = sFilepath;
                    else if (strPropertyName == ResourceStrings.bea())
                        strValue = oDocpro.SummaryProperties.Author;
                    else if (strPropertyName == ResourceStrings.beb())
                        strValue = oDocpro.SummaryProperties.Category;
                    else if (strPropertyName == ResourceStrings.bec())
                        strValue = oDocpro.SummaryProperties.Comments;
                    else if (strPropertyName == ResourceStrings.bed())
                        strValue = oDocpro.SummaryProperties.Company;
                    else if (strPropertyName == ResourceStrings.aux())
                        strValue = oDocpro.SummaryProperties.Keywords;
                    else if (strPropertyName == ResourceStrings.bee())
                        strValue = oDocpro.SummaryProperties.Manager;
                    else if (strPropertyName == ResourceStrings.bdz())
                        strValue = oDocpro.SummaryProperties.Subject;
                    else if (strPropertyName == ResourceStrings.asf())
                        strValue = oDocpro.SummaryProperties.Title;
                    else if (strPropertyName == ResourceStrings.bun())
                    {
                        // isDateTime comes from EvaluateExpression. Full text suits the time
                        // branch, and the short date suits the date branches; both use the current
                        // culture.
                        if (isDateTime)
                            strValue = File.GetCreationTime(sFilepath).ToString();
                        else
                            strValue = File.GetCreationTime(sFilepath).ToShortDateString();
                    }
                    else if (strPropertyName == ResourceStrings.buo())
                    {
                        if (isDateTime)
                            strValue = File.GetLastWriteTime(sFilepath).ToString();
                        else
                            strValue = File.GetLastWriteTime(sFilepath).ToShortDateString();
                    }
                    else if (strPropertyName == ResourceStrings.bup())
                    {
                        // Extension includes the leading dot, for example ".docx"; a path without
                        // one gives an empty string.
                        FileInfo fileInfo = new FileInfo(sFilepath);
                        strValue = fileInfo.Extension;
                    }
                    else if (strPropertyName == ResourceStrings.bdc())
                        strValue = oDocpro.SummaryProperties.ApplicationName;
                    else if (strPropertyName == ResourceStrings.bdd())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.ByteCount);
                    else if (strPropertyName == ResourceStrings.bde())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.CharacterCount);
                    else if (strPropertyName == ResourceStrings.bdf())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.CharacterCountWithSpaces);
                    else if (strPropertyName == ResourceStrings.bcy())
                    {
                        // A missing date becomes an empty string rather than the text of a default
                        // value.
                        if (oDocpro.SummaryProperties.DateCreated != null)
                            strValue = Convert.ToString(oDocpro.SummaryProperties.DateCreated);
                        else
                            strValue = "";
                    }
                    else if (strPropertyName == ResourceStrings.bcz())
                    {
                        if (oDocpro.SummaryProperties.DateLastPrinted != null)
                            strValue = Convert.ToString(oDocpro.SummaryProperties.DateLastPrinted);
                        else
                            strValue = "";
                    }
                    else if (strPropertyName == ResourceStrings.bda())
                    {
                        if (oDocpro.SummaryProperties.DateLastSaved != null)
                            strValue = Convert.ToString(oDocpro.SummaryProperties.DateLastSaved);
                        else
                            strValue = "";
                    }
                    else if (strPropertyName == ResourceStrings.bdg())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.HiddenSlideCount);
                    else if (strPropertyName == ResourceStrings.bdh())
                        strValue = oDocpro.SummaryProperties.LastSavedBy;
                    else if (strPropertyName == ResourceStrings.bdi())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.LineCount);
                    else if (strPropertyName == ResourceStrings.bdj())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.MultimediaClipCount);
                    else if (strPropertyName == ResourceStrings.bdk())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.NoteCount);
                    else if (strPropertyName == ResourceStrings.bdl())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.PageCount);
                    else if (strPropertyName == ResourceStrings.bdm())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.ParagraphCount);
                    else if (strPropertyName == ResourceStrings.bdn())
                        strValue = oDocpro.SummaryProperties.PresentationFormat;
                    else if (strPropertyName == ResourceStrings.bdb())
                        strValue = oDocpro.SummaryProperties.RevisionNumber;
                    else if (strPropertyName == ResourceStrings.bdo())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.SharedDocument);
                    else if (strPropertyName == ResourceStrings.bdp())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.SlideCount);
                    else if (strPropertyName == ResourceStrings.bdq())
                        strValue = oDocpro.SummaryProperties.Template;
                    else if (strPropertyName == ResourceStrings.bdr())
                    {
                        if (oDocpro.SummaryProperties.Thumbnail != null)
                            strValue = Convert.ToString(oDocpro.SummaryProperties.Thumbnail);
                        else
                            strValue = "";
                    }
                    else if (strPropertyName == ResourceStrings.bds())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.TotalEditTime);
                    else if (strPropertyName == ResourceStrings.aqk())
                        strValue = oDocpro.SummaryProperties.Version;
                    else if (strPropertyName == ResourceStrings.bdt())
                        strValue = Convert.ToString(oDocpro.SummaryProperties.WordCount);
                    else
                    {
                        // An unrecognised name yields empty text and an error message naming it.
                        strValue = string.Empty;
                        strDKITErrorMsg = ResourceStrings.θ() + PropertyName.Trim() + ResourceStrings.dge();
                    }
                    // Releases the properties opened above on the normal path.
                    CloseDocumentProperties(oDocpro, CompleteFilePath);
                }
                catch (Exception ex)
                {
                    // Any exception from opening or reading is reported by its message, and an
                    // empty value is returned.
                    strDKITErrorMsg = ex.Message;
                    strValue = "";
                }
            }
            // Empty unless one of the sources above produced a value.
            return strValue;
        }

        /// <summary>
        /// Decodes percent-escaped text: "a%20b" becomes "a b". It returns an empty string when
        /// both decoders fail.
        /// </summary>
        private string UnescapeValue(string strValueToBeConverted)
        {
            string strTempValue = string.Empty;
            try
            {
                // A null argument makes Uri.UnescapeDataString throw, which moves control to the
                // fallback.
                strTempValue = Uri.UnescapeDataString(strValueToBeConverted);
            }
            catch (Exception ex)
            {
                // The original text and the failure message are logged before the fallback is
                // tried.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.buf(), strValueToBeConverted, ex.Message);
                try
                {
                    // UrlDecode also turns '+' into a space, unlike the first decoder.
                    strTempValue = System.Web.HttpUtility.UrlDecode(strValueToBeConverted);
                }
                catch (Exception)
                {
                    strTempValue = string.Empty;
                }
            }
            return strTempValue;
        }

        #endregion
    }
}
