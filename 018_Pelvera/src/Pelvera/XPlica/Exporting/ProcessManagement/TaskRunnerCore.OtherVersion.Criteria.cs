/*
 * Copies the files selected in a task's list view to a target location, and builds CAML
 * where-clauses from migration rules. threadStart walks the selected file URLs, updates the
 * per-file counters and hands each file's binary stream to FileOperation. SubFilter expands a rule
 * whose text value holds several options into one rule per option. createRuleSetCriteria splits
 * the shared rulesSyntax text into bracketed sets, or falls back to noOperator. Both pass each
 * rule to createSyntSyntaxranteCriteria, which grows a running Criteria/Expression pair through
 * createRelationCriteria and dateRange. Every successful step rewrites the migData field with the
 * whole query built so far.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

using Pelvera.Office.SharePoint;
using Pelvera.Office.SharePoint.Client.Administration;
using Pelvera.Office.SharePoint.Client;
using Pelvera.Office.SharePoint.Client.Client2007;
using Pelvera.Office.SharePoint.Client.Client2010;

using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.DAL;
using Pelvera.XPlica.App.Messaging;
using Pelvera.XPlica.App;
using Pelvera.XPlica.Core;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// The query builders communicate through the instance fields migData, onlyor and rulesSyntax
    /// rather than through return values, so they must not be run at the same time on one instance.
    /// </summary>
    public class TaskRunnerCore : TaskRunnerBase, ITaskRunnerCore
    {       
        /// <summary>
        /// Processes one task: every selected file is fetched, counted and written to a destination
        /// built from processOption.TargetUrl and the file name. If there is no selection, the task
        /// is flagged as having no files instead.
        /// </summary>
        private void threadStart(TaskToRunCore taskCore, ProcessOptionsCore processOption)
        {
            WebObject sourceWeb = null;
            System.IO.Stream stream = null;
            try
            {
                // A null TaskWeb and an empty selection both fall through to the "no files
                // selected" branch; the selection is fetched again for the loop below.
                if ((taskCore.TaskWeb != null) && (taskCore.TaskWeb.GetFileUrlsSelectedInListView()).Count > 0)
                {
                    WebObject targetWeb;
                    foreach (string url in taskCore.TaskWeb.GetFileUrlsSelectedInListView())
                    {
                        // Each file has its own try block, so one failing file is logged and the
                        // loop moves on to the next URL.
                        try
                        {
                            sourceWeb = taskCore.TaskWeb.GetFileObject(url);
                            CurrentCTypeFName = sourceWeb.SourceCTypeFName;
                            // CurrentFilesCount holds the count for this file only, while
                            // ArcFilesCount keeps a running total over all files in the loop.
                            CurrentFilesCount = getArchivedFilesCount(sourceWeb.Url);
                            CurrentFilesCountText = CurrentFilesCount.ToString();
                            ArcFilesCount += CurrentFilesCount;
                            stream = sourceWeb.GetBinaryStream();
                            // The destination URL is TargetUrl, then the slash constant, then the
                            // file name; for example a target of ".../lib" and a file "a.docx"
                            // gives ".../lib" + slash + "a.docx".
                            targetWeb = utility.GetDestWeb(sourceWeb.Name, processOption.TargetUrl + TaskConstant.SYMBOL_FSLASH + sourceWeb.Name);
                            FileOperation(targetWeb, taskCore.SourceCTypeFName, 1, stream);
                        }
                        catch (Exception ex)
                        {
                            LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE, TaskConstant.METHOD_THREADSTART_FILE, ex.Message);
                        }
                    }
                }
                else
                {
                    // TaskClass and TaskStatusMessage are set before EditItem is called, so
                    // EditItem sees the skip state.
                    TaskClass = SkipCounts.NoFilesSelected;
                    TaskStatusMessage = TaskConstant.MSG_NO_FILES_SELECTED;
                    EditItem();
                }
            }
            catch (Exception ex)
            {
                // The outer catch only sees failures outside the per-file block, such as an
                // exception thrown while reading the selection.
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE, TaskConstant.METHOD_THREADSTART, ex.Message);
            }
        }
        /// <summary>
        /// Returns a new list in the same order as the input. Most rules are copied as they are; a
        /// text-like rule whose value contains COMMA_SPACE is replaced by one new rule per
        /// non-empty option. If an exception occurs, the list built so far is returned after
        /// logging, so later rules are dropped.
        /// </summary>
        private List<MigrationRules> SubFilter(List<MigrationRules> rules)
        {
            List<MigrationRules> RulesOutput = new List<MigrationRules>();
            try
            {
                string[] customOpt;
                int count, indexDisplay;
                string displayString, relation, complexRule;
                MigrationRules newRule;
                foreach (MigrationRules rule in rules)
                {
                    // Rules without SubRules cannot be expanded and are passed through unchanged.
                    if (rule.SubRules != null)
                    {
                        switch (rule.SubRules.Type)
                        {
                            case TaskConstant.stringField:
                            case TaskConstant.multilineField:
                            case TaskConstant.titleField:
                            case TaskConstant.webThreeDR:
                            case TaskConstant.htmlUrlField:
                            case TaskConstant.choiceField:
                            case TaskConstant.multiChoiceField:
                            case TaskConstant.noteField:
                                // The test is for COMMA_SPACE, but the split below uses ';'.
                                // Example: value "a1;a2;;" yields the options "a1", "a2", "" and
                                // "", and only the two non-empty ones become rules.
                                if (rule.SubRules.Value.Contains(TaskConstant.COMMA_SPACE))
                                {
                                    //Separate the values with ";" (Ex. Value='a1;a2;a3';)
                                    customOpt = rule.SubRules.Value.Split(';');
                                    count = 0;
                                    // If DisplayRule has no DOTSPLIT, IndexOf returns -1 and
                                    // Substring(0, -1) throws ArgumentOutOfRangeException. That
                                    // lands in the outer catch and ends the expansion early.
                                    indexDisplay = rule.DisplayRule.IndexOf(TaskConstant.DOTSPLIT);
                                    displayString = rule.DisplayRule.Substring(0, indexDisplay);
                                    // relation is DisplayRule up to and including the first
                                    // CloseBracket. If none is present, IndexOf gives -1, plus 1
                                    // is 0, and relation becomes empty.
                                    relation = rule.DisplayRule.Substring(0, rule.DisplayRule.IndexOf(TaskConstant.CloseBracket) + 1);
                                    if (!String.IsNullOrEmpty(displayString))
                                    {
                                        // The display text inside relation is swapped for its
                                        // complex-relation form, so each generated rule carries
                                        // the expanded relation.
                                        relation = relation.Replace(displayString, BLSqlQuery.Instance.GetComplexRelation(displayString));
                                    }
                                    //Separate the values with ";" and create the new rule Eg.({first rule}[Or|And]({multiple display}({1st value}Or|And2nd value}Or|And3rd value})).
                                    foreach (string option in customOpt)
                                    {
                                        if (!String.IsNullOrEmpty(option))
                                        {
                                            count++;
                                            // Each option becomes relation + COMMA + operator +
                                            // Open_Bracket + option + Close_Bracket; with two
                                            // options, count goes 1 then 2.
                                            complexRule = relation + TaskConstant.COMMA + rule.SubRules.Operator + TaskConstant.Open_Bracket + option + TaskConstant.Close_Bracket;
                                            // Only the first generated rule keeps the relation
                                            // prefix. Every later one gets OREXP in front, and
                                            // when displayString is set the complex relation text
                                            // is stripped out of it.
                                            if (count > 1)
                                            {
                                                //Remove(Skipp) the first rule of the next rule set
                                                if (string.IsNullOrEmpty(displayString))
                                                {
                                                    complexRule = TaskConstant.OREXP + complexRule;
                                                }
                                                else
                                                {
                                                    complexRule = TaskConstant.OREXP + complexRule.Replace(BLSqlQuery.Instance.GetComplexRelation(displayString), TaskConstant.STRING_EMPTY);
                                                }
                                            }
                                            // The new rule's second constructor argument is
                                            // STRING_EMPTY.
                                            newRule = new MigrationRules(complexRule, TaskConstant.STRING_EMPTY);
                                            // The SubRules copy keeps the original display name,
                                            // internal name, operator and type, but holds one
                                            // option and TaskConstant.noInclusion.
                                            newRule.SubRules = new MetadataSubRules(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, option, rule.SubRules.Type, TaskConstant.noInclusion);
                                            //Add the new rule in Rules List.
                                            RulesOutput.Add(newRule);
                                        }
                                    }
                                }
                                else
                                {
                                    RulesOutput.Add(rule);
                                }
                                break;
                            default:
                                // Types outside the listed text and choice kinds are never
                                // expanded, even if their value contains separators.
                                RulesOutput.Add(rule);
                                break;
                        }
                    }
                    else
                    {
                        RulesOutput.Add(rule);
                    }
                }
            }
            catch (Exception ex)
            {
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE, TaskConstant.METHOD_SUBFILTER, ex.Message);
            }
            // On success this holds every input rule or its expansion; after an exception it holds
            // only those processed before the failure.
            return RulesOutput;
        }
        //Create complex multiple CAMLS based on '()' & [AND|OR]
        //Eg: (STR1 AND STR2) AND (STR3) OR (STR4 AND STR5)
        private bool createRuleSetCriteria(List<MigrationRules> rules, Web sourceweb)
        {
            // Builds the query for rulesSyntax that holds a complex condition, and returns true
            // unless an exception is logged. Rules are matched in order against the syntax split
            // into sets, and each set's expression is collected into onlyor. When rulesSyntax
            // holds no complex condition, the work is handed to noOperator.
            Criteria camlExp = null;
            Expression tempExp = null;
            int set = 0;
            try
            {
                // Trailing ')', '(' and spaces are trimmed from InternalRule so that a rule
                // matches its set even when the set text splits its brackets differently.
                char[] bracketChar = { ')', '(', ' ' };
                if (rulesSyntax.Contains(BLSqlQuery.Instance.ComplexCondition(rulesSyntax)))
                {
                    //Remove(Skipp) the single (Empty & Empty)
                    string[] ruleArray = rulesSyntax.Split(BLSqlQuery.Instance.SplitCondition(), StringSplitOptions.RemoveEmptyEntries);
                    foreach (var rule in rules)
                    {
                        // set only ever moves forward by one, so rules must arrive in the same
                        // order as the sets. If more boundaries occur than ruleArray has entries,
                        // the index goes out of range and the method logs the exception and
                        // returns false.
                        if (ruleArray[set].Contains(rule.InternalRule.TrimEnd(bracketChar)))
                        {
                            //Create the camlexpression from Syntax
                            createSyntSyntaxranteCriteria(rule, ref camlExp, ref tempExp, sourceweb);
                        }
                        else
                        {
                            // The rule that causes the advance is taken as the first rule of the
                            // next set without being checked against that set's text.
                            set += 1;
                            //Added camlexpression to expression list for inserted into main querywithout ( )
                            onlyor = new List<Expression>();
                            // onlyor is replaced by a new list holding just the finished set's
                            // expression. Clearing camlExp and tempExp makes the next rule start a
                            // fresh first clause.
                            onlyor.Add(tempExp);
                            camlExp = null; tempExp = null;
                            //Create the camlexpression from Syntax
                            createSyntSyntaxranteCriteria(rule, ref camlExp, ref tempExp, sourceweb);
                        }
                    }
                    //Added camlexpression to expression list for inserted into main query with ( )
                    if (tempExp != null)
                        onlyor.Add(tempExp);
                    // When two or more set expressions were gathered, only onlyor[0] and onlyor[1]
                    // are combined, with Expression's overloaded * operator.
                    if (onlyor.Count > 1)
                    {
                        //Last Expression will be inserted into main query with or | and
                        tempExp = null;
                        tempExp = onlyor[0] * onlyor[1];
                        migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                    }
                    else
                    {
                        // With one set expression, it is joined by And with camlExp, the last
                        // first-clause Criteria, which is still set when the final set held a
                        // single rule.
                        tempExp = Operator.And(onlyor[0], camlExp);
                        migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                        tempExp = null;
                        camlExp = null;
                    }
                }
                else
                {
                    //To return the function that has or operator
                    return noOperator(rules, sourceweb);
                }
            }
            catch (Exception e)
            {
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE_QUERY, TaskConstant.METHOD_CREATERULES, e.Message);
                return false;
            }
            return true;
        }
        //Create multiple camls
        private bool noOperator(List<MigrationRules> rules, Web sourceweb)
        {
            // Chains every rule into one running expression, and returns false only if an
            // exception escapes the loop. Because camlExp and tempExp are shared across
            // iterations, each rule extends the previous ones, and migData ends up holding the
            // last complete query. The bool returned by createSyntSyntaxranteCriteria is ignored,
            // so a rule that fails inside it leaves migData empty but the loop still continues.
            Criteria camlExp = null;
            Expression tempExp = null;
            try
            {
                //Each rule will be inserted into main query with and Eg(STR1 AND STR2 AND STR3)
                onlyor = new List<Expression>();
                foreach (var rule in rules)
                {
                    //Create the camlexpression from Syntax
                    createSyntSyntaxranteCriteria(rule, ref camlExp, ref tempExp, sourceweb);
                }
            }
            catch (Exception e)
            {
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE_QUERY, TaskConstant.METHOD_NOOPERATOR, e.Message);
                return false;
            }
            return true;
        }
        //Create CAML based on syntx
        //Format => display + relation + field + condition + value
        private bool createSyntSyntaxranteCriteria(MigrationRules rule, ref Criteria camlExp, ref Expression tempExp, Web sourceWeb)
        {
            // Adds one rule to the running pair. If tempExp exists it is extended. If only camlExp
            // exists, camlExp is combined with the new clause into tempExp. If both are null, a
            // first clause is built. Returns false after logging, with migData cleared, when any
            // step throws.
            try
            {
                string dispRule = string.Empty;
                string filSyntax = string.Empty;
                string value = string.Empty;
                string fieldType = string.Empty;
                string condtion = string.Empty;

                //If the display rule is not empty
                if (!string.IsNullOrEmpty(rule.DisplayRule))
                {
                    //Get the display,relation,field,value from syntax
                    BLSqlQuery.Instance.GetCAMLProperties(rule.DisplayRule, ref dispRule, ref filSyntax, ref fieldType, ref value, ref condtion, sourceWeb);
                }
                if (tempExp != null)
                {
                    //Create relational camlexp
                    tempExp = createRelationCriteria(tempExp, dispRule, condtion, filSyntax, fieldType, value);
                    migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                    //First part of syntax after condition eg( and (first part) relation (second part) )
                    if (string.IsNullOrEmpty(dispRule))
                    {
                        // An empty dispRule clears both expressions after migData has been
                        // written, so the next rule begins a new first clause.
                        tempExp = null;
                        camlExp = null;
                    }
                }
                //First part of syntax in second incrementation eg(Modified by = A AND Created = B) 
                else if (tempExp == null && camlExp != null)
                {
                    // The combined result goes into tempExp while camlExp is kept, so the next
                    // rule takes the first branch and extends tempExp.
                    tempExp = createRelationCriteria(camlExp, dispRule, condtion, filSyntax, fieldType, value);
                    migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                }
                else
                {
                    //date range(Last x days) based "And" relation,
                    //Ex Modified = Today without date range(Last x days) the camlexp will be created here eg(Modified = Today)
                    if (rule.DisplayRule.Contains(TaskConstant.DEQ))
                    {
                        condtion = value;
                        DateTime startTime, endTime;
                        if (string.Equals(condtion, TaskConstant.ChangedOnToday, StringComparison.InvariantCultureIgnoreCase))
                        {
                            getDateInterval(DateRangeEnum.ChangedOnToday, out startTime, out endTime);
                            // For ChangedOnToday only endTime of the interval is used, in an Eq
                            // against the parsed fieldType. ChangedOnYesterday below uses the
                            // DAYDT type instead.
                            camlExp = Criteria.Eq(filSyntax, fieldType, endTime.ToString(TaskConstant.TimeFormat));
                            migData = TaskConstant.WHR + camlExp.GetCAML() + TaskConstant.ENDWHR;
                        }
                        else if (string.Equals(condtion, TaskConstant.ChangedOnYesterday, StringComparison.InvariantCultureIgnoreCase))
                        {
                            getDateInterval(DateRangeEnum.ChangedOnYesterday, out startTime, out endTime);
                            camlExp = Criteria.Eq(filSyntax, TaskConstant.DAYDT, endTime.ToString(TaskConstant.TimeFormat));
                            migData = TaskConstant.WHR + camlExp.GetCAML() + TaskConstant.ENDWHR;
                        }
                        else
                        {
                            // Other date keywords produce a range stored in tempExp, not camlExp.
                            // dateRange returns null for an unknown keyword, so GetCAML then
                            // throws and is logged.
                            tempExp = dateRange(condtion, filSyntax);
                            migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                        }
                    }
                    else
                    {
                        // Non-date rules start the chain with a single typed comparison held in
                        // camlExp.
                        camlExp = givecamlinDataType(condtion, filSyntax, fieldType, value);
                        migData = TaskConstant.WHR + camlExp.GetCAML() + TaskConstant.ENDWHR;
                    }
                }
            }
            catch (Exception e)
            {
                migData = string.Empty;
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE_QUERY, TaskConstant.METHOD_ADDRULE, e.Message);
                return false;
            }
            return true;
        }
        //Returns the boolean from display rule
        //Parse the display and check the camlexp relation based on or and and
        private bool createSyntSyntaxranteCriteria(ListField rules, string relation, ref Criteria camlExp, ref Expression tempExp)
        {
            // Adds one field-equality clause for a ListField. The field is its InternalName, the
            // type is its FieldType and the compared value is the relation argument. The selector
            // is fixed to DyFields.SyntaxField and the condition to DyFields.equal, so every
            // clause after the first is joined with And. It uses the same three-state chaining and
            // error handling as the rule-based overload.
            try
            {
                string dispRule = rules.InternalName;
                string value = relation;
                string relt = rules.FieldType;
                string filSyntax = DyFields.SyntaxField;
                string condtion = DyFields.equal;
                if (tempExp != null)
                {
                    tempExp = createRelationCriteria(tempExp, filSyntax, condtion, dispRule, relt, value);
                    migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                    //First part of syntax after condition eg( and (first part) relation (second part) )
                    if (string.IsNullOrEmpty(filSyntax))
                    {
                        tempExp = null;
                        camlExp = null;
                    }
                }
                //First part of syntax in second incrementation eg(Modified by = A AND Created = B) 
                else if (tempExp == null && camlExp != null)
                {
                    tempExp = createRelationCriteria(camlExp, filSyntax, condtion, dispRule, relt, value);
                    migData = TaskConstant.WHR + tempExp.GetCAML() + TaskConstant.ENDWHR;
                }
                else
                {
                    camlExp = givecamlinDataType(condtion, dispRule, relt, value);
                    migData = TaskConstant.WHR + camlExp.GetCAML() + TaskConstant.ENDWHR;
                }
            }
            catch (Exception e)
            {
                migData = string.Empty;
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE_QUERY, TaskConstant.METHOD_ADDRULE, e.Message);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Turns a date keyword into an And of Geq start and Leq end on the field. Both bounds use
        /// the DAYDT type and TimeFormat, and each bound comes from getDateInterval for the
        /// matching DateRangeEnum. Keywords are matched ignoring case with the invariant culture.
        /// An unmatched keyword, or an exception, yields null.
        /// </summary>
        private Expression dateRange(string interval, string field)
        {
            Expression tempexp = null;
            string relation = TaskConstant.DAYDT;
            try
            {
                DateTime startTime, endTime;
                //Date Range
                //Create the query based on date range streat and end date
                if (string.Equals(interval, TaskConstant.WithinThisWeek, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.WithinThisWeek, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
                else if (string.Equals(interval, TaskConstant.WithinThisMonth, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.WithinThisMonth, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
                else if (string.Equals(interval, TaskConstant.WithinLastWeek, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.WithinLastWeek, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
                else if (string.Equals(interval, TaskConstant.WithinLastMonth, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.WithinLastMonth, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
                else if (string.Equals(interval, TaskConstant.LastOneWeek, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.LastOneWeek, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
                else if (string.Equals(interval, TaskConstant.LastTwoWeek, StringComparison.InvariantCultureIgnoreCase))
                {
                    getDateInterval(DateRangeEnum.LastTwoWeek, out startTime, out endTime);
                    tempexp = Operator.And(Criteria.Geq(field, relation, startTime.ToString(TaskConstant.TimeFormat)), Criteria.Leq(field, relation, endTime.ToString(TaskConstant.TimeFormat)));
                }
            }
            catch (Exception e)
            {
                // The interval text is logged alongside the message, so an unknown or failing
                // keyword can be traced.
                LogHelper.GetInstance().WriteToLog(TaskConstant.CLASS_TASKRUNNERCORE_QUERY, TaskConstant.METHOD_CREATEDATERANGE, interval, e.Message);
            }
            return tempexp;
        }
        /// <summary>
        /// Joins camlExp with one new comparison. syntaxField chooses And for DyFields.SyntaxField
        /// or Or for DyFields.Column, ignoring case. condtion picks the Criteria method, using
        /// ordinal and case-sensitive matching. An unmatched selector or condition returns null.
        /// </summary>
        private Expression createRelationCriteria(Criteria camlExp, string syntaxField, string condtion, string displayStr, string displayCondition, string value)
        {
            Expression tempexp = null;
            try
            {
                if (string.Equals(syntaxField, DyFields.SyntaxField, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (string.Equals(condtion, DyFields.equal))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Eq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.GreaterThan))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Gt(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.LessThan))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Lt(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.GreaterThanorEqual))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Geq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.LessThanOrEqual))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Leq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.NotEqual))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Neq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.BeginsWith))
                    {
                        tempexp = Operator.And(camlExp, Criteria.BeginsWith(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.IsNull))
                    {
                        // IsNull and IsNotNull take only the field name; displayCondition and
                        // value are ignored for these conditions.
                        tempexp = Operator.And(camlExp, Criteria.IsNull(displayStr));
                    }
                    else if (string.Equals(condtion, DyFields.IsNotNull))
                    {
                        tempexp = Operator.And(camlExp, Criteria.IsNotNull(displayStr));
                    }
                    else if (string.Equals(condtion, DyFields.Includes))
                    {
                        // Includes, Contains and thumbnailContainedWithin all build the same
                        // Criteria.Contains clause.
                        tempexp = Operator.And(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.Contains))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.thumbnailContainedWithin))
                    {
                        tempexp = Operator.And(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                }
                else if (string.Equals(syntaxField, DyFields.Column, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (string.Equals(condtion, DyFields.equal))
                    {
                        // This branch mirrors the And branch condition by condition, differing
                        // only in joining with Operator.Or.
                        tempexp = Operator.Or(camlExp, Criteria.Eq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.GreaterThan))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Gt(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.LessThan))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Lt(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.GreaterThanorEqual))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Geq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.LessThanOrEqual))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Leq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.NotEqual))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Neq(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.BeginsWith))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.BeginsWith(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.IsNull))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.IsNull(displayStr));
                    }
                    else if (string.Equals(condtion, DyFields.IsNotNull))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.IsNotNull(displayStr));
                    }
                    else if (string.Equals(condtion, DyFields.Includes))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.Contains))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                    else if (string.Equals(condtion, DyFields.thumbnailContainedWithin))
                    {
                        tempexp = Operator.Or(camlExp, Criteria.Contains(displayStr, displayCondition, value));
                    }
                }
            }
            catch (Exception e)
            {
                // Failures are logged and null is returned, so callers that call GetCAML on the
                // result throw and log in their own catch.
                LogHelper.GetInstance().WriteToLog(Exporting.DAL.TaskConstant.CLASS_TASKRUNNERCORE_QUERY, Exporting.DAL.TaskConstant.METHOD_CRERELCAM, e.Message);
            }
            return tempexp;
        }
    }
}
