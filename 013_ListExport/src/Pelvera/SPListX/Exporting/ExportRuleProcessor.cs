/*
 * Turns the export settings' condition rules into concrete filter text and prepares a DataTable
 * whose columns those conditions refer to. It also has helpers that map column types to metadata
 * formats, resolve or trim column keys, and strip HTML tags. InitializeExportConditions creates
 * conditionTable with fixed typed columns only when any of the list, folder or item settings
 * applies conditions. It then runs the three rule builders, which rewrite date-range rules in
 * place and join them into metadataString, folderString and itemString. AddConditionColumns acts
 * only once conditionTable exists, so it depends on that call coming first. Failures are logged
 * and swallowed, never rethrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Pelvera.Common.Logging;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Constants;
using System.Data;
using System.Text.RegularExpressions;

namespace Pelvera.SPListX.Exporting
{
    public partial class ExportRuleProcessor : ExportBase, IExportTask, IConditionExport
    {
        /// <summary>
        /// Folds related column types onto one representative type and returns the first entry of
        /// Shared.MetadataTypeCustomization whose columnType equals that representative, ignoring
        /// case. For example, both Calculated and Number look up the Number entry. The switch
        /// itself matches columnType exactly and case-sensitively, so a type in other casing, an
        /// unlisted type or null falls through every case and the method returns null. An exception
        /// is logged under MetadataValues, and result stays null because it is assigned only after
        /// Find returns.
        /// </summary>
        private MetadataFormats GetMetadataFormat(string columnType)
        {
            MetadataFormats result = null;
            try
            {
                // Case labels must be constants with distinct values, so each Strings member used
                // here is const, and a new label equal to an existing one will not compile.
                switch (columnType)
                {
                    case Strings.Lookup:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Lookup, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.MultiChoice:
                    case Strings.Choice:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Choice, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.File:
                    case Strings.Attachments:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Attachments, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.ManagedMetadata:
                    case Strings.MultiChoice2:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.ManagedMetadata, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.Calculated:
                    case Strings.Number:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Number, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.HyperLink:
                    case Strings.Person:
                    case Strings.RecurringEvent:
                        // HyperLink, Person and RecurringEvent all share the Person entry, so
                        // editing that one entry affects all three types.
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Person, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.ContentTypeId:
                    case Strings.DateTime:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.DateTime, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.WorkFlowStatus:
                    case Strings.Currency:
                    case Strings.URL:
                        // WorkFlowStatus, Currency and URL all resolve to the WorkFlowStatus
                        // entry.
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.WorkFlowStatus, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.FileSrcId:
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.FileSrcId, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case Strings.Guid:
                        // Guid looks up the Computed entry, not one named after its own label.
                        result = Shared.MetadataTypeCustomization.Find(obj => obj.columnType.Equals(Strings.Computed, StringComparison.InvariantCultureIgnoreCase));
                        break;
                }
            }
            catch (Exception ex)
            {
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Strings.ClassName, Strings.MetadataValues, ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Rewrites a person, Created or Modified placeholder in fieldValue into the real column
        /// name found by columnKey in metadataColumns, and records missing columns in
        /// messageBuilder. The three checks run one after another, not as alternatives, so the text
        /// left by an earlier step, including the columnKey fallback, is tested again by the later
        /// ones. The result is fieldValue after these rewrites. The exceptions are when
        /// GetPersonColumnName has filled columnName, or when anything throws; in both cases
        /// columnKey is returned.
        /// </summary>
        private string ResolveColumnName(string fieldValue, string columnKey, ListMetadataColumns metadataColumns)
        {
            string columnName = string.Empty;
            try
            {
                // Unlike the Created and Modified checks, this one needs the whole value to equal
                // PersonOrGroup, not just to contain it.
                if (fieldValue.Equals(Strings.PersonOrGroup))
                {
                    // Colons become pipes before the lookup, and columnKey keeps this form for the
                    // later lookups, the fallbacks and every return. For example, a key "a:b" is
                    // looked up and returned as "a|b".
                    if (columnKey.Contains(':'))
                        columnKey = columnKey.Replace(':', '|');

                    ListColumnForFiels listColumnForFiels = metadataColumns.GetColumn(columnKey);

                    // GetPersonColumnName receives columnName by reference. When it leaves a
                    // non-empty value there, the check near the end reports it and returns
                    // columnKey instead of the rewritten fieldValue.
                    if (listColumnForFiels != null)
                        fieldValue = fieldValue.Replace(Strings.PersonOrGroup, metadataColumns.GetPersonColumnName(listColumnForFiels.columnName, columnKey, ref columnName));
                    else
                    {
                        // Appending is skipped whenever messageBuilder's text already contains
                        // Indicator; the same guard precedes every append in this method.
                        if (!messageBuilder.ToString().Contains(Indicator))
                            messageBuilder.AppendFormat(Constants.Strings.ColumnNewLine, StartLine, Indicator, EndLine, Strings.NotExistMsg, Constants.Strings.NewLine);

                        // With no matching column, the raw key replaces the whole value, so the
                        // Created and Modified checks below test the key text.
                        fieldValue = columnKey;
                    }
                }
                // This uses Contains, not equality: only the Created substring is replaced, with
                // the column's columnName, and any surrounding text stays in place.
                if (fieldValue.Contains(Strings.Created))
                {
                    ListColumnForFiels listColumnForFiels = metadataColumns.GetColumn(columnKey);

                    if (listColumnForFiels != null)
                        fieldValue = fieldValue.Replace(Strings.Created, listColumnForFiels.columnName);
                    else
                    {
                        if (!messageBuilder.ToString().Contains(Indicator))
                            messageBuilder.AppendFormat(Constants.Strings.ColumnNewLine, StartLine, Indicator, EndLine, Strings.NotExistMsg, Constants.Strings.NewLine);

                        fieldValue = columnKey;
                    }
                }
                if (fieldValue.Contains(Strings.Modified))
                {
                    ListColumnForFiels listColumnForFiels = metadataColumns.GetColumn(columnKey);

                    // Modified is replaced with the column's InternalName, whereas Created above
                    // uses columnName, although both come from the same columnKey lookup.
                    if (listColumnForFiels != null)
                        fieldValue = fieldValue.Replace(Strings.Modified, listColumnForFiels.InternalName);
                    else
                    {
                        if (!messageBuilder.ToString().Contains(Indicator))
                            messageBuilder.AppendFormat(Constants.Strings.ColumnNewLine, StartLine, Indicator, EndLine, Strings.NotExistMsg, Constants.Strings.NewLine);

                        fieldValue = columnKey;
                    }
                }
                // columnName can be non-empty here only after the person branch found a column and
                // GetPersonColumnName set it. Its text becomes the message, and the caller gets
                // the key instead of fieldValue.
                if (!string.IsNullOrEmpty(columnName))
                {
                    if (!messageBuilder.ToString().Contains(Indicator))
                        messageBuilder.AppendFormat(Constants.Strings.ColumnNewLine, StartLine, Indicator, EndLine, columnName, Constants.Strings.NewLine);

                    return columnKey;
                }
            }
            catch (Exception ex)
            {
                // A null fieldValue, for one, throws at the first Equals and lands here. The
                // message becomes ex.Message under the same Indicator guard, the error is logged
                // under ValidateIntervalValues, and the caller gets columnKey in whatever form it
                // had reached.
                if (!messageBuilder.ToString().Contains(Indicator))
                    messageBuilder.AppendFormat(Constants.Strings.ColumnNewLine, StartLine, Indicator, EndLine, ex.Message, Constants.Strings.NewLine);

                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Strings.ClassName, Strings.ValidateIntervalValues, ex.Message);

                return columnKey;
            }
            return fieldValue;

        }
        /// <summary>
        /// Removes every run of characters from a '&lt;' through the next '&gt;' in one pass. Only
        /// characters outside such runs are copied, into a buffer the size of the input, which is
        /// enough because the output never grows. For example, "&lt;b&gt;Hi&lt;/b&gt; there" gives
        /// "Hi there". Tags do not nest: "&lt;a&lt;b&gt;c&gt;d" gives "cd". An unclosed '&lt;'
        /// drops everything after it, a stray '&gt;' is itself dropped, entities are left as they
        /// are, and a null source throws.
        /// </summary>
        public static string StripHtmlTags(string source)
        {
            char[] array = new char[source.Length];
            int arrayIndex = 0;
            bool inside = false;

            for (int i = 0; i < source.Length; i++)
            {
                char let = source[i];
                if (let == '<')
                {
                    inside = true;
                    continue;
                }
                if (let == '>')
                {
                    inside = false;
                    continue;
                }
                if (!inside)
                {
                    array[arrayIndex] = let;
                    arrayIndex++;
                }
            }
            // Only the first arrayIndex characters were written, so the string is cut there; an
            // empty input gives an empty string.
            return new string(array, 0, arrayIndex);
        }
        /// <summary>
        /// Cuts a prefix off columnKey. For GroupMembership keys it keeps the text after the first
        /// Pipe; for the multichoice and date-time renderer keys it keeps the text after the first
        /// Hash. Only the first matching test of that chain applies. For example, a GroupMembership
        /// key whose first Pipe is at index 5 yields the text from index 6 on. If the separator is
        /// absent, IndexOf gives -1, the start becomes 0 and the whole key comes back. An
        /// exception, such as from a null key, is logged and columnKey is returned.
        /// </summary>
        private string ValidateColumnName(string columnKey)
        {
            string ColumnName = columnKey;
            try
            {
                if (columnKey.Contains(Constants.Strings.GroupMembership))
                    ColumnName = columnKey.Substring(columnKey.IndexOf(Constants.Strings.Pipe) + 1);
                else if (columnKey.Contains(Constants.Strings.MultichoiceEditRenderer))
                    ColumnName = columnKey.Substring(columnKey.IndexOf(Constants.Strings.Hash) + 1);
                else if (columnKey.Contains(Constants.Strings.DateTimeEditRenderer))
                    ColumnName = columnKey.Substring(columnKey.IndexOf(Constants.Strings.Hash) + 1);

                // This test stands apart from the chain above and runs last, so when it matches,
                // its cut replaces any earlier result. It cuts from the original columnKey, not
                // from ColumnName, so the two cuts never stack.
                if (columnKey.Contains(Constants.Strings.DirectorSuggestionsRenderer))
                    ColumnName = columnKey.Substring(columnKey.IndexOf(Constants.Strings.Hash) + 1);
                return ColumnName;
            }
            catch (Exception ex)
            {
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Strings.ClassName, Strings.ValidateColumnName,ex.Message);
                return columnKey;
            }
        }

        /// <summary>
        /// Decides whether conditions apply at all. Only if they do, it builds the typed
        /// conditionTable and then the three rule strings. When none of the three settings applies
        /// conditions, conditionTable and the rule strings are left as they were.
        /// </summary>
        private void InitializeExportConditions()
        {
            try
            {
                // True when any of the list, folder or item settings asks for conditions. The flag
                // is written on every call, even when it ends up false.
                ApplyExportCondition = ModelProperties.ListRuleSettings.ApplyExportCondition || ModelProperties.FolderRuleSettings.ApplyExportCondition || ModelProperties.ItemRuleSettings.ApplyExportCondition;

                if (ApplyExportCondition)
                {
                    // A fresh table replaces any earlier one, so calling this again drops the
                    // columns AddConditionColumns had added.
                    conditionTable = new DataTable();

                    // The fixed columns are typed: Created, Modified, Published and Expires hold
                    // DateTime, ID and Cost_Price hold double, and the rest hold string.
                    // AddConditionColumns skips any field whose name is already a column, so these
                    // types win over the ones it would pick.
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Created, typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Modified, typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Published, typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Expires, typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.ID, typeof(double)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Title, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.FSObjType, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Author, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Editor, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.File, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.WikiField, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Department, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Location, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Contacts, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.HomeBusinessPhone, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.MobilePhone, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.EmSil, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Cost_Price, typeof(double)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.AssignedTo, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Priority, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Status, typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(Constants.Strings.Attachments, typeof(string)));

                    try
                    {
                        ListRuleSettings lrs = ModelProperties.ListRuleSettings;
                        List<ExportRules> lstMetadataRules = ModelProperties.MetadataRules;
                        // The builders read MetadataRules, FolderMetadataRules and
                        // ItemMetadataRules in turn and each writes its own string. Each catches
                        // its own exceptions, so a failure inside one, including a null list
                        // making its foreach throw, does not stop the next.
                        this.BuildListRules(lstMetadataRules);

                        FolderRuleSettings frs = ModelProperties.FolderRuleSettings;
                        List<ExportRules> lstFolderMetadataRules = ModelProperties.FolderMetadataRules;
                        this.BuildFolderRules(lstFolderMetadataRules);

                        ItemRuleSettings irs = ModelProperties.ItemRuleSettings;
                        List<ExportRules> lstItemMetadataRules = ModelProperties.ItemMetadataRules;
                        this.BuildItemRules(lstItemMetadataRules);
                    }
                    catch (Exception ex)
                    {
                        // This catch only sees failures outside the builders, such as reading the
                        // ModelProperties rule properties, because each builder logs its own. The
                        // table built above stays in place.
                        Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.ExportClassName, Strings.ExportErrorText, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {               
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.ExportClassName, Strings.ExportErrorText, ex.Message);
            }
        }

        /// <summary>
        /// Walks the list-level rules and rewrites each date-function rule whose display name is a
        /// known relative range into explicit date comparisons, using the dates from getWeek. It
        /// then joins every rule's InternalRule into metadataString. The rewrite is assigned to the
        /// rule object itself, so it stays in ModelProperties.MetadataRules after this call.
        /// </summary>
        private void BuildListRules(List<ExportRules> lstMetadataRules)
        {
            try
            {
                StringBuilder ruleBuilder = new StringBuilder();
                string ruleName; string ruleString;
                foreach (ExportRules rules in lstMetadataRules)
                {

                    // Null or empty rules skip parsing but still reach the Append below, adding
                    // just a BlankText.
                    if (!string.IsNullOrEmpty(rules.InternalRule))
                    {
                        // The column name is the text between the first Comma and the first
                        // CloseBracket, trimmed. For example, with the Comma at index 4 and the
                        // CloseBracket at 12, it is the 7 characters at 5 through 11. A rule with
                        // no CloseBracket, or with it before the Comma, gives a negative length
                        // and throws.
                        int firstComma = rules.InternalRule.IndexOf(Constants.Strings.Comma);
                        int lastBracket = rules.InternalRule.IndexOf(Constants.Strings.CloseBracket);
                        int lenth = rules.InternalRule.Length; ;
                        string columnName = rules.InternalRule.Substring(firstComma + 1, lastBracket - (firstComma + 1)).Trim();
                        if (rules.InternalRule.Contains(Strings.DateFunc))
                        {
                            DateTime todaysDate; DateTime nextWeekDate;
                            // Math.Max turns a missing Comma (index -1) into an empty prefix here,
                            // where the folder and item builders throw instead.
                            string firstColumnName = rules.InternalRule.Substring(0, Math.Max(firstComma, 0));
                            // ruleName runs from just after the DisplayRule's last Comma up to,
                            // but not including, its final character. For a 20-character
                            // DisplayRule whose last Comma is at 9, it is the 9 characters at 10
                            // through 18. With no Comma the start is 0, and a DisplayRule ending
                            // in its Comma gives length -1 and throws.
                            ruleName = rules.DisplayRule.Substring(rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1,
                                            rules.DisplayRule.Length - 1 - (rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1));

                            // Names are compared ignoring case. A ruleName matching none of them
                            // leaves InternalRule as it was, and it is appended unchanged.
                            if (string.Equals(ruleName, Strings.Within_This_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Whatever the range, todaysDate becomes the lower bound and
                                // nextWeekDate the upper bound. Both bounds are inclusive, through
                                // GreaterThanEqual and LessThanEqual.
                                getWeek(Constants.DateRangeEnum.WithinThisWeek, out todaysDate, out nextWeekDate);
                                // The rewritten list rule keeps the text before the first Comma,
                                // as the folder and item builders do. ToShortDateString uses the current culture,
                                // so the date text depends on the machine's regional settings.
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Within_This_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinThisMonth, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastWeek, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastMonth, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Today, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnToday, out todaysDate, out nextWeekDate);
                                // The two ChangedOn cases build a single EqualTo test from
                                // nextWeekDate alone; getWeek also fills todaysDate, but it is not
                                // used.
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Y_day, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnYesterday, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Last_One_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastOneWeek, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                            else if (string.Equals(ruleName, Strings.Last_Two_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastTwoWeek, out todaysDate, out nextWeekDate);
                                ruleString = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                             Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                                rules.InternalRule = ruleString;
                            }
                        }
                    }
                    // Each rule, rewritten or not, is followed by BlankText, and Trim removes
                    // whitespace at both ends of the joined text.
                    ruleBuilder.Append(rules.InternalRule + Constants.Strings.BlankText);
                    // This is assigned inside the loop, unlike folderString and itemString. An
                    // empty list therefore leaves metadataString untouched, and an exception
                    // leaves it holding the rules joined before the failing one.
                    metadataString = ruleBuilder.ToString().Trim();
                }                
            }
            catch (Exception ex)
            {                
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.ExportClassName, Strings.Metadata, ex.Message);
            }
        }

        /// <summary>
        /// Same rewrite as BuildListRules, keeping the text before the first Comma, with the
        /// result going into folderString.
        /// </summary>
        private void BuildFolderRules(List<ExportRules> lstMetadataRules)
        {
            // folderString is assigned once, after the loop, so an empty list sets it to an empty
            // string. An exception anywhere leaves folderString as it was and skips the remaining
            // rules, while the rules before the failing one stay rewritten on their objects.
            try
            {
                StringBuilder ruleBuilder = new StringBuilder();
                string ruleName;                
                foreach (ExportRules rules in lstMetadataRules)
                {
                    if (!string.IsNullOrEmpty(rules.InternalRule))
                    {
                        int firstComma = rules.InternalRule.IndexOf(Constants.Strings.Comma);
                        int lastBracket = rules.InternalRule.IndexOf(Constants.Strings.CloseBracket);
                        int lenth = rules.InternalRule.Length;

                        // With no Comma, firstComma is -1 and this Substring throws, which the
                        // catch below logs. This applies to every non-empty rule, date-based or
                        // not, because the prefix is taken before the DateFunc test.
                        string firstColumnName = rules.InternalRule.Substring(0, firstComma);
                        string columnName = rules.InternalRule.Substring(firstComma + 1, lastBracket - (firstComma + 1)).Trim();
                        if (rules.InternalRule.Contains(Strings.DateFunc))
                        {
                            DateTime todaysDate; DateTime nextWeekDate;                            
                            ruleName = rules.DisplayRule.Substring(rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1,
                                            rules.DisplayRule.Length - 1 - (rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1));

                            if (string.Equals(ruleName, Strings.Within_This_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinThisWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual +
                                    todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Within_This_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinThisMonth, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                              
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastMonth, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Today, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnToday, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Y_day, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnYesterday, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                            else if (string.Equals(ruleName, Strings.Last_One_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastOneWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;
                            }
                            else if (string.Equals(ruleName, Strings.Last_Two_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastTwoWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                        }
                    }                                          
                    ruleBuilder.Append(rules.InternalRule + Constants.Strings.BlankText);
                }
                folderString = ruleBuilder.ToString().Trim();               
            }
            catch (Exception ex)
            {                
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.ExportClassName, Strings.Metadata, ex.Message);
            }
        }
        /// <summary>
        /// Applies the same rewrite to the item-level rules and joins them into itemString,
        /// matching BuildFolderRules step for step. The prefix before the first Comma is taken with
        /// no guard, so a rule without a Comma throws and leaves itemString unassigned. itemString
        /// is set once, after the loop, and becomes empty for an empty list.
        /// </summary>
        private void BuildItemRules(List<ExportRules> lstMetadataRules)
        {
            try
            {
                StringBuilder ruleBuilder = new StringBuilder();
                string ruleName;                
                foreach (ExportRules rules in lstMetadataRules)
                {
                    if (!string.IsNullOrEmpty(rules.InternalRule))
                    {
                        int firstComma = rules.InternalRule.IndexOf(Constants.Strings.Comma);
                        int lastBracket = rules.InternalRule.IndexOf(Constants.Strings.CloseBracket);
                        int lenth = rules.InternalRule.Length;

                        string firstColumnName = rules.InternalRule.Substring(0, firstComma);
                        string columnName = rules.InternalRule.Substring(firstComma + 1, lastBracket - (firstComma + 1)).Trim();
                        if (rules.InternalRule.Contains(Strings.DateFunc))
                        {
                            DateTime todaysDate; DateTime nextWeekDate; 
                            ruleName = rules.DisplayRule.Substring(rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1,
                                            rules.DisplayRule.Length - 1 - (rules.DisplayRule.LastIndexOf(Constants.Strings.Comma) + 1));

                            if (string.Equals(ruleName, Strings.Within_This_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinThisWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual +
                                    todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Within_This_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinThisMonth, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Within_Last_Month, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.WithinLastMonth, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;                                
                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Today, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnToday, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                            else if (string.Equals(ruleName, Strings.Changed_On_Y_day, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.ChangedOnYesterday, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.EqualTo + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                            else if (string.Equals(ruleName, Strings.Last_One_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastOneWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;
                            }
                            else if (string.Equals(ruleName, Strings.Last_Two_Week, StringComparison.InvariantCultureIgnoreCase))
                            {
                                getWeek(Constants.DateRangeEnum.LastTwoWeek, out todaysDate, out nextWeekDate);
                                rules.InternalRule = firstColumnName + Constants.Strings.Comma + columnName + Constants.Strings.GreaterThanEqual + todaysDate.ToShortDateString() + Constants.Strings.CloseBracket +
                                 Constants.Strings.AND + columnName + Constants.Strings.LessThanEqual + nextWeekDate.ToShortDateString() + Constants.Strings.Semicolon;

                            }
                        }
                    }                                          
                    ruleBuilder.Append(rules.InternalRule + Constants.Strings.BlankText);
                }
                itemString = ruleBuilder.ToString().Trim();                
            }
            catch (Exception ex)
            {                
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.ExportClassName, Strings.Metadata, ex.Message);
            }
        }
        /// <summary>
        /// Extends conditionTable with a column for each list field chosen in
        /// ModelProperties.FieldNameCollection, named by the field's FieldType(). Nothing happens
        /// while conditionTable is null. InitializeExportConditions, which builds the table only
        /// when conditions apply, has to run first for any column to be added.
        /// </summary>
        private void AddConditionColumns()
        {
            try
            {
                if (conditionTable != null)
                {
                    foreach (FieldNameCollection collection in ModelProperties.FieldNameCollection)
                    {
                        // For the Created, Modified, Expires, Published and File entries, matched
                        // ignoring case, DisplayName is overwritten with the display name of the
                        // column found under SysId, when one exists. This changes the entry object
                        // inside ModelProperties.FieldNameCollection, and the match below then
                        // uses the new name.
                        if (string.Equals(collection.DisplayName, Strings.Created, StringComparison.InvariantCultureIgnoreCase) ||
                           string.Equals(collection.DisplayName, Strings.Modified, StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(collection.DisplayName, Constants.Strings.Expires, StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(collection.DisplayName, Constants.Strings.Published, StringComparison.InvariantCultureIgnoreCase) ||
                             string.Equals(collection.DisplayName, Constants.Strings.File, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (Shared.ListColumnForFiel.FindColumn(Strings.SysId) != null)
                                collection.DisplayName = Shared.ListColumnForFiel.FindColumn(Strings.SysId).GetDisplayName();
                        }


                        // Every list column whose display name equals the entry's, ignoring case,
                        // is considered. Two list columns sharing a display name can therefore add
                        // two columns if their FieldType() values differ.
                        foreach (ListMetadataColumns lstSite in Shared.ListColumnForFiel)
                        {
                            if (string.Equals(collection.DisplayName, lstSite.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Group fields are skipped. The Contains check keeps Add from
                                // throwing on a name already present, whether it is one of the
                                // fixed columns or one added for an earlier entry.
                                if (lstSite.FieldType() != Constants.Indicator.Group && !conditionTable.Columns.Contains(lstSite.FieldType()))
                                {
                                    // Column types are compared with ==, which is ordinal and
                                    // case-sensitive, unlike the display-name match above. A type
                                    // in other casing falls to the string branch; DateTime becomes
                                    // DateTime, and Currency and Number become double.
                                    if (lstSite.GetColumnType() == Strings.DateTime)
                                        conditionTable.Columns.Add(new DataColumn(lstSite.FieldType(), typeof(DateTime)));
                                    else if (lstSite.GetColumnType() == Strings.Currency)
                                        conditionTable.Columns.Add(new DataColumn(lstSite.FieldType(), typeof(double)));
                                    else if (lstSite.GetColumnType() == Strings.Number)
                                        conditionTable.Columns.Add(new DataColumn(lstSite.FieldType(), typeof(double)));
                                    else
                                        conditionTable.Columns.Add(new DataColumn(lstSite.FieldType(), typeof(string)));
                                }
                            }
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                // An exception stops both loops. Columns already added stay in conditionTable, and
                // the error is logged under Sitename and ColumnsForFields.
                Pelvera.SPListX.Utilities.ExceptionHandling.LoggingService.WriteToLog(Constants.Strings.Sitename, Strings.ColumnsForFields, ex.Message);
            }
        }
    }
}
