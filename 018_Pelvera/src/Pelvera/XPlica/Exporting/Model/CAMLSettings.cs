/*
 * Turns textual filter rules into CAML query parts. GetCAMLProperties splits a rule into relation,
 * field, operator and value, matches the field against a supplied SPField list, and passes the
 * value through GetFieldValue to convert dates, booleans, users and sizes. All state is static and
 * shared by every caller. ComplexCondition sets the split token that SplitCondition and
 * ComplexConditionRelation read afterwards, and BaseType, SourceListTimeZone and sourceWeb must be
 * assigned before the methods that read them. The parsing methods log exceptions instead of
 * throwing, so on failure their outputs keep whatever they held before.
 */
using System;
using System.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.XPlica.Exporting.Model
{
    class CAMLSettings
    {
        /// <summary>
        /// Split token from the last ComplexCondition call. Until that call it is empty, so
        /// SplitCondition returns a one-element array holding an empty string.
        /// </summary>
        private static string _splitCondition = String.Empty;
        private static int _baseType;
        private static int _timeZone;

        /// <summary>
        /// Chooses between the two relation tokens by checking whether the query contains the first
        /// one. If it does not, the second one is chosen, even when the query contains neither
        /// token. A null query throws inside the try block; the error is logged and the previous
        /// token is returned unchanged.
        /// </summary>
        public static string ComplexCondition(string itemConditionQuery)
        {
            try
            {

                string and = br.adg();
                string or = br.adh();

                if (itemConditionQuery.Contains(and))
                {
                    _splitCondition = and;
                }
                else
                {
                    _splitCondition = or;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.adk(), ex.Message);
            }

            return _splitCondition;
        }

        /// <summary>
        /// Splits on ';' and trims '#', spaces and ';' from each piece. Pieces that end up empty
        /// are dropped, and the rest are joined with br.adj(). For example, "1;#A" splits into "1"
        /// and "#A", which become "1" and "A". Input with no ';' is returned exactly as given,
        /// untrimmed.
        /// </summary>
        public static string GetMultiTypePropertyValue(string MultiTypePropertyValue)
        {
            string outputValue = string.Empty;
            string[] seperator = MultiTypePropertyValue.Split(';');
            char[] trimEnd = new char[] { '#', ' ', ';' };

            if (seperator.Length > 1)
            {
                foreach (string strValue in seperator)
                {
                    if (!string.IsNullOrEmpty(strValue.Trim(trimEnd)))
                        outputValue += strValue.Trim(trimEnd) + br.adj();
                }
                // Only trailing '#', space and ';' characters are removed from the joined text.
                // Leading ones and anything else left by the joining stay.
                return outputValue.TrimEnd(trimEnd);
            }
            else
                return MultiTypePropertyValue;
        }

        /// <summary>
        /// Returns the second relation token when the text contains br.adi(), and the first token
        /// otherwise. Unlike ComplexCondition, it does not touch the shared split token.
        /// </summary>
        public static string GetComplexRelation(string relation)
        {
            string and = br.adg();
            string or = br.adh();

            if (relation.Contains(br.adi()))
            {
                return or;
            }
            else
            {
                return and;
            }
        }

        /// <summary>
        /// The stored split token with surrounding spaces and parentheses removed. It is empty
        /// until ComplexCondition has run.
        /// </summary>
        public static string ComplexConditionRelation
        {
            get { return _splitCondition.Trim(new char[] { ' ', '(', ')' }); }
        }

        public static string[] SplitCondition()
        {
            return new string[] { _splitCondition };
        }

        /// <summary>
        /// The input must be a whole number, because Convert.ToInt64 rejects decimals. For example,
        /// "3" becomes 3072. Zero and negative values give an empty string. Text that is not
        /// numeric throws inside the try, is logged, and also gives an empty string.
        /// </summary>
        public static string GetSizeFromKBToBytes(string fileSize)
        {
            string filesize = string.Empty;

            try
            {
                double fileSizeInKB = Convert.ToInt64(fileSize);
                if (fileSizeInKB > 0)
                {
                    filesize = (fileSizeInKB * 1024).ToString();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.adf(), ex.Message);
            }

            return filesize;
        }

        /// <summary>
        /// The ref outputs are written one by one. An exception part-way, such as a missing marker
        /// making IndexOf return -1 and Substring throw, leaves the later outputs at the caller's
        /// values. fieldName and fieldType stay unchanged when no field matches.
        /// </summary>
        public static void GetCAMLProperties(string rule, ref string relation, ref string fieldName, ref string fieldType, ref string fieldValue, ref string operatorName, System.Collections.Generic.IEnumerable<SPField> fieldCollection)
        {
            try
            {
                string leftStatement = string.Empty;
                string rightStatement = string.Empty;
                string InternalFieldName = string.Empty;

                int indexleftStart = rule.IndexOf(br.abr());
                int indexRightStart = rule.IndexOf(br.abs());
                char[] trimStartEnd = new char[] { '#', ' ', '\'', '(', ')' };

                // The rule is cut at the first occurrence of each marker. The relation is the text
                // before the left marker, the field text lies between the markers, and the
                // operator and value follow the right marker.
                rightStatement = rule.Substring(indexRightStart + 1).Trim();
                relation = rule.Substring(0, indexleftStart).Trim(trimStartEnd);

                leftStatement = rule.Substring(indexleftStart + 1, indexRightStart - (indexleftStart + 1)).Trim();

                if (leftStatement.Contains(br.abt()))
                {
                    leftStatement = leftStatement.Replace(br.abt(), "").Trim();
                }
                else if (leftStatement.Contains(br.abu()))
                {
                    leftStatement = leftStatement.Replace(br.abu(), "").Trim();
                }

                // The arguments are deliberately swapped. InternalFieldName receives the raw text
                // between the markers, and leftStatement is overwritten with the mapped name from
                // GetFieldDisplayName. The field lookup below and the check at 175 depend on this
                // order.
                GetFieldDisplayName(rule, ref InternalFieldName, ref leftStatement);

                if (string.Equals(leftStatement, br.vr(), StringComparison.InvariantCultureIgnoreCase)
                    || string.Equals(leftStatement, br.acw(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // sourceWeb must be set before this point. When it is null the exception is
                    // caught and logged, and all later outputs are skipped.
                    if (sourceWeb.Site.SoftwareVersion == SPVersionFamily.SPVersionFamily14)
                    {
                        leftStatement = br.ace();
                    }
                }

                // The first field whose internal name or display name equals the mapped name,
                // ignoring case, wins.
                foreach (SPField fieldItem in fieldCollection)
                {
                    if (string.Equals(fieldItem.InternalName, leftStatement, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = fieldItem.InternalName;
                        fieldType = fieldItem.SPType;
                        break;
                    }
                    else if (string.Equals(fieldItem.DisplayName, leftStatement, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = fieldItem.InternalName;
                        fieldType = fieldItem.SPType;
                        break;
                    }
                    else if (string.Equals(fieldItem.DisplayName, leftStatement, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = fieldItem.InternalName;
                        fieldType = fieldItem.SPType;
                        break;
                    }
                }

                // When the whole right part equals one of these two tokens, it is taken as the
                // operator on its own. In that case fieldValue is not assigned.
                if (string.Equals(rightStatement, br.acx()) || string.Equals(rightStatement, br.acy()))
                {
                    operatorName = rightStatement;
                }
                else
                {

                    // The operator is the text before the first br.acz(). If that marker is
                    // absent, IndexOf returns -1 and Substring throws, which is logged.
                    int indexOperatorStart = rightStatement.IndexOf(br.acz());
                    operatorName = rightStatement.Substring(0, indexOperatorStart);

                    if (string.Equals(InternalFieldName, br.acc(), StringComparison.InvariantCultureIgnoreCase)
                        || string.Equals(InternalFieldName, br.abv(), StringComparison.InvariantCultureIgnoreCase))
                    {

                        // For the two field names checked above, operator br.ada() is rewritten to
                        // br.yt() before the checks that follow.
                        if (string.Equals(operatorName, br.ada()))
                        {
                            operatorName = br.yt();
                        }
                    }

                    if (string.Equals(operatorName, br.adb(), StringComparison.InvariantCultureIgnoreCase)
                        || string.Equals(operatorName, br.adc(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Removing the operator text shortens rightStatement, so the value cut
                        // below starts at its beginning.
                        rightStatement = rightStatement.Replace(operatorName, "").Trim();
                        indexOperatorStart = 0;
                    }

                    // The value runs from the operator marker's index to the end. Its leading and
                    // trailing '#', spaces, quotes and parentheses are trimmed before conversion.
                    int valueLenght = rightStatement.Length - indexOperatorStart;
                    fieldValue = rightStatement.Substring(indexOperatorStart, valueLenght).TrimEnd(trimStartEnd);
                    fieldValue = GetFieldValue(fieldValue.TrimStart(trimStartEnd), fieldType, fieldName, operatorName);

                    // For this operator, '*' characters are stripped from both ends of the
                    // converted value.
                    if (string.Equals(operatorName, br.abm(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldValue = fieldValue.Trim(new char[] { '*' });
                    }

                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.ade(), ex.Message);
            }

        }

        /// <summary>
        /// Maps the text between the rule's markers to an internal field name. Names that match no
        /// case pass through unchanged. Two cases also replace originalName. Unlike
        /// GetFieldDisplayName, only br.abt() is removed from the name, without trimming
        /// afterwards.
        /// </summary>
        public static void GetFieldInternalName(string rule, ref string originalName, ref string internalName)
        {
            try
            {
                int indexleftStart = rule.IndexOf(br.abr());
                int indexRightEnd = rule.IndexOf(br.abs());

                originalName = rule.Substring(indexleftStart + 1, indexRightEnd - (indexleftStart + 1)).Trim();

                if (originalName.Contains(br.abt()))
                {
                    originalName = originalName.Replace(br.abt(), "");
                }

                string name = originalName;

                if (name == br.abv() || name == br.abw() || name == br.abx())
                {
                    // BaseType is static and shared, so it must be set for the current list before
                    // this runs.
                    if (BaseType == 1)
                        internalName = br.ach();
                    else
                        internalName = br.aci();
                }
                else if (name == br.aby())
                {
                    internalName = br.ps();
                }
                else if (name == br.abz())
                {
                    internalName = br.acj();
                }
                else if (name == br.aca())
                {
                    internalName = br.mf();
                }
                else if (name == br.acb())
                {
                    internalName = br.ack();
                }
                else if (name == br.acf())
                {
                    internalName = br.acm();
                }
                else if (name == br.acg())
                {
                    internalName = br.acn();
                }
                else if (name == br.acc() || name == br.acd())
                {
                    internalName = br.acl();
                }
                else if (name == br.acp())
                {
                    internalName = br.acr();
                }
                else if (name == br.ace() || name == br.vr())
                {
                    internalName = br.md();
                }
                else if (name == br.acq())
                {
                    originalName = br.abn();
                    internalName = br.acs();
                }
                else if (name == br.xd())
                {
                    originalName = br.act();
                    internalName = br.acu();
                }
                else
                {
                    internalName = originalName;
                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.acv(), ex.Message);
            }
        }

        /// <summary>
        /// Follows the same mapping as GetFieldInternalName, but also removes br.abu(). It does not
        /// have the two cases that rewrite originalName.
        /// </summary>
        public static void GetFieldDisplayName(string rule, ref string originalName, ref string internalName)
        {
            try
            {
                int indexleftStart = rule.IndexOf(br.abr());
                int indexRightEnd = rule.IndexOf(br.abs());

                originalName = rule.Substring(indexleftStart + 1, indexRightEnd - (indexleftStart + 1)).Trim();

                if (originalName.Contains(br.abt()))
                {
                    originalName = originalName.Replace(br.abt(), "").Trim();
                }
                else if (originalName.Contains(br.abu()))
                {
                    originalName = originalName.Replace(br.abu(), "").Trim();
                }

                string name = originalName;

                if (name == br.abv() || name == br.abw() || name == br.abx())
                {
                    if (BaseType == 1)
                        internalName = br.ach();
                    else
                        internalName = br.aci();
                }
                else if (name == br.aby())
                {
                    internalName = br.ps();
                }
                else if (name == br.abz())
                {
                    internalName = br.acj();
                }
                else if (name == br.aca())
                {
                    internalName = br.mf();
                }
                else if (name == br.acb())
                {
                    internalName = br.ack();
                }
                else if (name == br.acc() || name == br.acd())
                {
                    internalName = br.acl();
                }
                else if (name == br.ace() || name == br.vr())
                {
                    internalName = br.md();
                }
                else if (name == br.acf())
                {
                    internalName = br.acm();
                }
                else if (name == br.acg())
                {
                    internalName = br.acn();
                }
                else
                {
                    internalName = originalName;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.aco(), ex.Message);
            }
        }

        /// <summary>
        /// Converts the value according to fieldType, or fieldName for the size case. The boolean,
        /// user and size branches return straight away without HTML-encoding. Every other path,
        /// including a failed date parse or a caught exception, returns the current fieldValue
        /// HTML-encoded.
        /// </summary>
        private static string GetFieldValue(string fieldValue, string fieldType, string fieldName, string operatorName)
        {
            DateTime dateTimeValue = DateTime.MinValue;
            try
            {
                if (string.Equals(fieldType, br.aau(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (DateTime.TryParse(fieldValue, out dateTimeValue))
                    {
                        // The value is shifted back by SourceListTimeZone minutes before the time
                        // is dropped. For example, with 60, a value of 00:30 moves to 23:30 of the
                        // previous day, so the previous day's date is formatted.
                        DateTime dt = dateTimeValue.AddMinutes((-1) * SourceListTimeZone);
                        dt = dt.Date;
                        return dt.ToString(br.abf());
                    }
                }
                else if (string.Equals(fieldType, br.abk(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return GetBooleanValue(fieldValue);
                }
                else if (string.Equals(fieldType, br.aay(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (fieldValue.Contains(br.abl()))
                    {
                        // Only the text after the first br.abl() is kept.
                        fieldValue = fieldValue.Substring(fieldValue.IndexOf(br.abl()) + 1);
                    }

                    if (string.Equals(operatorName, br.abm(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        return fieldValue;
                    }
                    else
                    {
                        // For other operators, the display name is resolved to a user ID through
                        // sourceWeb, so sourceWeb must be set beforehand.
                        return sourceWeb.GetUserID(fieldValue, UserIDQueryType.DisplayName, ref fieldValue);
                    }
                }
                else if (string.Equals(fieldName, br.abn(), StringComparison.InvariantCultureIgnoreCase)
                    && (string.Equals(fieldType, br.abo(), StringComparison.InvariantCultureIgnoreCase)))
                {
                    return GetSizeFromKBToBytes(fieldValue);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.abp(), br.abq(), ex.Message);
            }
            return HttpUtility.HtmlEncode(fieldValue);
        }

        /// <summary>
        /// Compares the lowercased value against two fixed sets and returns br.lb() or br.ns() for
        /// a match. Anything else comes back lowercased. A null value throws, and the caller's
        /// catch logs it.
        /// </summary>
        private static string GetBooleanValue(string fieldValue)
        {
            string tmpValue = fieldValue.ToLower();

            if (tmpValue.Equals(br.abb()) || tmpValue.Equals(br.abc()) || tmpValue.Equals(br.abd()) ||
                tmpValue.Equals(br.abe()) || tmpValue.Equals(br.abf()) || tmpValue.Equals(br.abg()) ||
                tmpValue.Equals(br.ku()) || tmpValue.Equals(br.lb()))
            {
                return br.lb();
            }
            else if (tmpValue.Equals(br.abh()) || tmpValue.Equals(br.abi()) ||
                tmpValue.Equals(br.abj()) || tmpValue.Equals(br.ns()))
            {
                return br.ns();
            }
            else
            {
                return fieldValue.ToLower();
            }
        }

        /// <summary>
        /// Shared by all callers. The value 1 selects br.ach() over br.aci() in both name-mapping
        /// methods.
        /// </summary>
        public static int BaseType
        {
            get { return _baseType; }
            set { _baseType = value; }
        }

        /// <summary>
        /// Offset in minutes that GetFieldValue subtracts from parsed dates.
        /// </summary>
        public static int SourceListTimeZone
        {
            get { return _timeZone; }
            set { _timeZone = value; }
        }

        /// <summary>
        /// Web that GetCAMLProperties reads for its version check and GetFieldValue uses for user
        /// lookups. It is static, so it must be set before parsing starts.
        /// </summary>
        public static SPWeb sourceWeb
        {
            get; set;
        }


    }
}
