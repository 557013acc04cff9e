/*
 * Turns a list of export rules into one XPath filter expression. Each rule passes through
 * AppendRule, which takes the field name from between two markers, lets ParseRule split off
 * operator, value, prefix and suffix, and appends one condition to a shared StringBuilder. The
 * joined conditions are wrapped in two StringTable constants and compiled by IsValidXPath; an
 * expression that does not compile, or an exception reaching BuildFilter, gives an empty string.
 * Each method logs its own exceptions and carries on, so a rule that fails to parse adds an empty
 * condition instead of stopping the build.
 */
namespace App.ExportFilters
{
    #region References


    using System;
    using System.Web;
    using System.Text;
    using System.Xml;
    using System.Xml.XPath;
    using System.Data.OleDb;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.Windows.Application;
    using System.Collections.Generic;
    using ListExport;

    #endregion

    public class ExportRuleBuilder
    {
        /// <summary>
        /// Conditions follow the order of the list, and isSimple reaches every AppendRule call
        /// unchanged. An empty list still yields the two wrapping constants, validated like any
        /// other expression; a null list throws inside the try, is logged, and gives an empty
        /// string.
        /// </summary>
        public static string BuildFilter(List<ExportRules> rules, bool isSimple)
        {
            StringBuilder builder = new StringBuilder();
            string filter = string.Empty;
            string expression = string.Empty;
            try
            {
                foreach (ExportRules rule in rules)
                {
                    AppendRule(rule.DisplayRule, rule.InternalRule, ref builder, isSimple);
                }
                expression = StringTable.ќ() + builder.ToString() + StringTable.ReadStringAt114Len2();
                if (IsValidXPath(expression))
                {
                    filter = expression;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ю(), StringTable.ў(), ex.Message);
            }
            return filter;
        }

        /// <summary>
        /// Checks syntax only: the expression is compiled against a navigator over an empty
        /// document and never evaluated, so field names that match nothing still pass. Exceptions
        /// other than XPathException reach BuildFilter's handler.
        /// </summary>
        private static bool IsValidXPath(string expression)
        {
            XmlDocument document = new XmlDocument();
            XPathNavigator navigator = document.CreateNavigator();
            try
            {
                navigator.Compile(expression);
            }
            catch (XPathException ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ю(), StringTable.ћ(), ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Builds and appends one condition. Fields п() and р() are parsed from internalRule, с()
        /// and т() from displayRule, each mapped to its own output field name. Any other field
        /// skips ParseRule, so operatorName and value stay empty and the final else branch uses the
        /// field name as read.
        /// </summary>
        private static void AppendRule(string displayRule, string internalRule, ref StringBuilder builder, bool isSimple)
        {
            string condition = "";
            try
            {
                string value = string.Empty;
                string operatorName = string.Empty;
                string prefix = string.Empty;
                string suffix = "";
                string caseFunction = StringTable.н();
                int openIndex = displayRule.IndexOf(StringTable.о());
                int closeIndex = displayRule.IndexOf(StringTable.ReadStringAt114Len2());
                // Example: open marker at index 3 and close marker at 10 give Substring(4, 6), the
                // text strictly between them. Without a close marker closeIndex is -1, the length
                // goes negative and Substring throws, which the catch turns into an empty
                // condition.
                string fieldName = displayRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                if (fieldName == StringTable.п() || fieldName == StringTable.р())
                {
                    // ParseRule reuses the marker positions found in displayRule, so internalRule
                    // must have its markers at the same indexes.
                    operatorName = ParseRule(ref internalRule, closeIndex, openIndex, ref value, ref prefix, ref suffix);
                    fieldName = string.Equals(fieldName, StringTable.п(), StringComparison.InvariantCultureIgnoreCase) ? StringTable.у() : StringTable.ф();
                }
                else if (fieldName == StringTable.с())
                {
                    operatorName = ParseRule(ref displayRule, closeIndex, openIndex, ref value, ref prefix, ref suffix);
                    fieldName = StringTable.Ж();
                }
                else if (fieldName == StringTable.т())
                {
                    operatorName = ParseRule(ref displayRule, closeIndex, openIndex, ref value, ref prefix, ref suffix);
                    value = AppendValueSuffix(value);
                    fieldName = StringTable.ч();
                }
                // In non-simple mode ц() follows the rule's own prefix, and ά() is appended after
                // the condition at the end of the method.
                if (!isSimple)
                {
                    prefix = prefix + StringTable.ц();
                }
                // Operators match case-insensitively. The з(), я()/ё(), і() and fallback branches
                // pair caseFunction with value.ToUpper(); the и() branch places the field three
                // times and the raw value twice; а() and б() use no value.
                if (string.Equals(operatorName, StringTable.з(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.ReadStringAt18932Len46() + fieldName + StringTable.ReadStringAt2160Len2() + caseFunction + StringTable.ш() + value.ToUpper() + StringTable.й() + suffix;
                }
                else if (string.Equals(operatorName, StringTable.и(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.щ() + fieldName + StringTable.ъ() + fieldName + StringTable.ы() + value + StringTable.ь() + fieldName + StringTable.э() + value + StringTable.ю() + suffix;
                }
                else if (string.Equals(operatorName, StringTable.я(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(operatorName, StringTable.ё(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.ђ() + fieldName + StringTable.ReadStringAt2160Len2() + caseFunction + StringTable.ш() + value.ToUpper() + StringTable.й() + suffix;
                }
                else if (string.Equals(operatorName, StringTable.а(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.ѓ() + fieldName + StringTable.є() + suffix;
                }
                else if (string.Equals(operatorName, StringTable.б(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.ѓ() + fieldName + StringTable.ѕ() + suffix;
                }
                else if (string.Equals(operatorName, StringTable.і(), StringComparison.InvariantCultureIgnoreCase))
                {
                    condition = prefix + StringTable.ї() + fieldName + StringTable.ReadStringAt2160Len2() + caseFunction + StringTable.ј() + value.ToUpper() + StringTable.ю() + suffix;
                }
                else
                {
                    // Any other operator lands here, including the empty one left when ParseRule
                    // was skipped or failed; only љ() differs from the і() branch.
                    condition = prefix + StringTable.ї() + fieldName + StringTable.ReadStringAt2160Len2() + caseFunction + StringTable.љ() + value.ToUpper() + StringTable.ю() + suffix;
                }
            }
            catch (Exception ex)
            {
                // condition stays empty and is still appended below, so the remaining rules are
                // processed.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ю(), StringTable.њ(), ex.Message);
            }
            if (!isSimple)
            {
                builder.Append(condition + StringTable.ά());
                return;
            }
            builder.Append(condition);
        }

        /// <summary>
        /// The text before openIndex becomes prefix, and the text after closeIndex is read either
        /// as a value-less operator (а() or б() after trimming) or as operator, separator ж() and
        /// value; only the latter rewrites rule, removing the characters at both marker positions.
        /// Results come back through ref parameters with the operator as the return value; on an
        /// exception the operator found so far, often empty, is returned.
        /// </summary>
        private static string ParseRule(ref string rule, int closeIndex, int openIndex, ref string value, ref string prefix, ref string suffix)
        {
            string operatorName = string.Empty;
            try
            {
                char[] trimChars = new char[] { '#', ' ', ')', '(', '\\', '\'' };
                prefix = rule.Substring(0, openIndex);
                string remainder = rule.Substring(closeIndex + 1).Trim();
                string trimmedRemainder = remainder.Trim(trimChars);
                if (string.Equals(trimmedRemainder, StringTable.а(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(trimmedRemainder, StringTable.б(), StringComparison.InvariantCultureIgnoreCase))
                {
                    operatorName = trimmedRemainder;
                    // Prefixes в() and д(), compared trimmed, become г() and е(); any other prefix
                    // stays as the raw text before the marker.
                    if (string.Equals(prefix.Trim(), StringTable.в(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        prefix = StringTable.г();
                    }
                    else if (string.Equals(prefix.Trim(), StringTable.д(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        prefix = StringTable.е();
                    }
                    if (remainder.EndsWith(StringTable.ά()))
                    {
                        suffix = StringTable.ά();
                    }
                }
                else
                {
                    // Without ж() separatorIndex is -1 and Substring(0, -1) throws, so the rule
                    // yields no operator.
                    int separatorIndex = remainder.IndexOf(StringTable.ж());
                    operatorName = remainder.Substring(0, separatorIndex);
                    if (string.Equals(operatorName, StringTable.з(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(operatorName, StringTable.и(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        remainder = remainder.Replace(operatorName, "").Trim();
                        separatorIndex = 0;
                    }
                    // Example: a remainder of length 12 with the separator at index 4 gives length
                    // 8, the last eight characters starting at the separator; the trims below then
                    // strip trimChars from both ends.
                    int length = remainder.Length - separatorIndex;
                    value = remainder.Substring(separatorIndex, length);
                    // The suffix test uses й() but stores ά(), and it runs before the value is
                    // trimmed.
                    if (value.EndsWith(StringTable.й()))
                    {
                        suffix = StringTable.ά();
                    }
                    value = value.TrimEnd(trimChars).TrimStart(trimChars);
                    // The close marker goes first so openIndex, which lies before it, still points
                    // at the open marker; the reverse order would shift closeIndex by one.
                    rule = rule.Remove(closeIndex, 1);
                    rule = rule.Remove(openIndex, 1);
                    if (string.Equals(prefix.Trim(trimChars), StringTable.д(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        prefix = prefix.Replace(StringTable.д(), StringTable.к());
                        rule = rule.Remove(0, openIndex);
                        rule = prefix + rule;
                    }
                    else if (string.Equals(prefix.Trim(trimChars), StringTable.в(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        prefix = prefix.Replace(StringTable.в(), StringTable.л());
                        rule = rule.Remove(0, openIndex);
                        rule = prefix + rule;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ю(), StringTable.м(), ex.Message);
            }
            return operatorName;
        }

        /// <summary>
        /// A null value skips Contains and takes the else branch, where concatenation treats null
        /// as empty, giving just Э().
        /// </summary>
        private static string AppendValueSuffix(string value)
        {
            string result = "";
            string marker = StringTable.Ы();
            try
            {
                if (value != null && value.Contains(marker))
                {
                    result = value + StringTable.Ь();
                }
                else
                {
                    result = value + StringTable.Э();
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ю(), StringTable.Я(), ex.Message);
            }
            return result;
        }
    }
}
