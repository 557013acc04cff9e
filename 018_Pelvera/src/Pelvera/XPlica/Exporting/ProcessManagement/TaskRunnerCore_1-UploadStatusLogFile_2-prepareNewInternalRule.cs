/*
 * Builds the metadata filtering state used when migration conditions are on.
 * PrepareMetadataFilterConditions creates the temporary metadata table from a cloned column schema
 * plus fixed columns. It then hands the list, folder and item rule sets, in that order, to three
 * converters that join each rule's InternalRule text into per-level filter string fields. The
 * folder and item converters also rewrite rules carrying relative date keywords into explicit
 * dates, changing the rule objects in place. PrepareNewColumnsIfRequired later widens the same
 * table with one column per metadata property. Each method catches its exceptions and reports them
 * through OnAddExceptionErrorLog.
 */
using System;
using System.Text;
using System.Security.Principal;
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.Common;
using System.Security;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.Model;
using System.Data;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// TaskRunnerCore 
    /// </summary>
    public  partial class TaskRunnerCore : TaskRunnerBase
    {
        /// <summary>
        /// Builds the temporary metadata table and the three rule filter strings, but only when the
        /// item, folder or list rule settings ask for migration conditions.
        /// </summary>
        private void PrepareMetadataFilterConditions()
        {
          try
           {
            blnConditionApplyFlag = bsSettings.ItemRuleSettings.ApplyMigrationCondition || bsSettings.FolderRuleSettings.ApplyMigrationCondition || bsSettings.ListRuleSettings.ApplyMigrationCondition;
            // When the flag is false nothing below runs, so dtMetadataTempTable keeps its earlier
            // value and the filter string fields are left as they were.
            if (blnConditionApplyFlag)
            {
                // Starts empty so the fixed columns below can still be added when there is no
                // source column table.
                dtMetadataTempTable = new DataTable();
                if (dtWSSColumnsValue != null)
                {
                    // Clone copies only the column schema of the source table, not its rows.
                    dtMetadataTempTable = dtWSSColumnsValue.Clone();

                    foreach (DataColumn objColumn in dtMetadataTempTable.Columns)
                    {
                        // Renaming happens on the clone's own columns, so dtWSSColumnsValue keeps
                        // its original column names while each copy gets the u suffix.
                        objColumn.ColumnName = objColumn.ColumnName + ProgressConstants.u;
                    }
                }

                // Adds 21 fixed columns: four DateTime, two double and fifteen string. If a name
                // is already in the table, Add throws DuplicateNameException; the outer catch logs
                // it and the rule conversion below is skipped.
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avh, typeof(DateTime)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avi, typeof(DateTime)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avj, typeof(DateTime)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avk, typeof(DateTime)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avl, typeof(double)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avm, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avn, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avq, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avt, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avr, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avs, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avx, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avw, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avy, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avv, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avu, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avo, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avp, typeof(double)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.awa, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.awb, typeof(string)));
                dtMetadataTempTable.Columns.Add(new DataColumn(ProgressConstants.avz, typeof(string)));
              
                #region "Prepare Rules Filter Conditions"
                // Each converter catches its own exceptions, so this handler mostly sees failures
                // while reading the rule settings; an error here stops the remaining levels from
                // being converted.
                try
                {
                #region "Converting List Filter Conditions"
                            // A level is converted only when IsNull() reports its rule settings as
                            // present and its rule list has at least one entry; each level writes
                            // its own filter string field.
                            List<MigrationRules> arrListFilterForLevel = bsSettings.ListRuleSettings.IsNull() ? null : bsSettings.ListMetadataRules;
                            if (arrListFilterForLevel != null && arrListFilterForLevel.Count > 0)
                            {
                                PrepareAndShowFilterConditionFromRules(arrListFilterForLevel);
                            }
                            #endregion
                #region "Converting Folder Filter Conditions"
                            List<MigrationRules> arrFolderFilterForLevel = bsSettings.FolderRuleSettings.IsNull() ? null : bsSettings.FolderMetadataRules;
                            if (arrFolderFilterForLevel != null && arrFolderFilterForLevel.Count > 0)
                            {
                                PrepareAndShowFilterConditionFromRulesForFolder(arrFolderFilterForLevel);
                            }
                            #endregion
                #region "Converting Item Filter Conditions"
                            List<MigrationRules> arrItemFilterForLevel = bsSettings.ItemRuleSettings.IsNull() ? null : bsSettings.ItemMetadataRules;
                            if (arrItemFilterForLevel != null && arrItemFilterForLevel.Count > 0)
                            {
                                PrepareAndShowFilterConditionFromRulesForItems(arrItemFilterForLevel);
                            }
                            #endregion
                }
                catch (Exception ex)
                {
                    OnAddExceptionErrorLog(InformationLog.UnableToConvertFilterConditions, ex.Message);
                }
                #endregion
            }
           }
           catch (Exception ex)
           {
               // Failures while building the table land here, and then no filter strings are
               // prepared in this call.
               OnAddExceptionErrorLog(InformationLog.UnableToGetFilterConditions, ex.Message);
           }
        }

        /// <summary>
        /// Joins every list-level rule's InternalRule, each followed by the s56 separator, into
        /// strFilterConditionForlisttRuleFilters. It also decides
        /// blnFlagRulesMetaDataFolderCTNotUsed along the way. Unlike the folder and item versions,
        /// it reads the rules without rewriting them.
        /// </summary>
        private void PrepareAndShowFilterConditionFromRules(List<MigrationRules> arrFromListFilterCondition)
        {
            try
            {
                StringBuilder sbFilterCondition = new StringBuilder();
                // The flag starts true and can only be switched off. Because each pass combines it
                // with &&, one matching rule name, or the UseDefault folder content type option,
                // leaves it false for the rest of the loop.
                blnFlagRulesMetaDataFolderCTNotUsed = true;
                foreach (MigrationRules ruleList in arrFromListFilterCondition)
                {
                    // A null or empty InternalRule still adds the separator, since concatenating
                    // null with a string yields just that string.
                    sbFilterCondition.Append(ruleList.InternalRule + ProgressConstants.s56);

                    string strRuleName = string.Empty;
                    if (!string.IsNullOrEmpty(ruleList.InternalRule))
                    {
                        // The rule name lies between the first s19 and the first s12. For example,
                        // with s19 at index 4 and s12 at index 12, Substring(5, 7) takes the seven
                        // characters in between. If s12 is missing (-1) or comes before s19, the
                        // length is negative, Substring throws, and the catch below logs it.
                        int intIndex = ruleList.InternalRule.IndexOf(ProgressConstants.s19);
                        int intEndIndex = ruleList.InternalRule.IndexOf(ProgressConstants.s12);
                        int intLengthOfRuleFilter = ruleList.InternalRule.Length;
                        strRuleName = ruleList.InternalRule.Substring(intIndex + 1, intEndIndex - (intIndex + 1)).Trim();

                        // A name ending with s52 (compared case-insensitively) switches the flag
                        // off, unless it equals one of ayb, ayc, ayd or aye; those four are
                        // compared case-sensitively.
                        if (strRuleName.EndsWith(ProgressConstants.s52, StringComparison.InvariantCultureIgnoreCase)
                            && strRuleName != ProgressConstants.ayb && strRuleName != ProgressConstants.ayc
                            && strRuleName != ProgressConstants.ayd && strRuleName != ProgressConstants.aye)
                        {
                            blnFlagRulesMetaDataFolderCTNotUsed = false;
                        }
                    }
                    // Applied for every rule, including ones with empty InternalRule: when the
                    // folder content type option is UseDefault, the flag ends false whatever the
                    // rule names are.
                    blnFlagRulesMetaDataFolderCTNotUsed = blnFlagRulesMetaDataFolderCTNotUsed && !(bsSettings.Metadata.FolderContentTypeOption == ContentTypeOptions.UseDefault);

                    // Assigned inside the loop, so after the last rule the field holds the full
                    // joined string. If a later rule throws, it holds the rules joined up to the
                    // previous one; a throw on the first rule leaves the old value.
                    strFilterConditionForlisttRuleFilters = sbFilterCondition.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                OnAddExceptionErrorLog(InformationLog.UnableToGetFilterConditions, ex.Message);
            }
        }

        /// <summary>
        /// This procedure will be used for preparing the list of rules to be filter while preparing the parameter for the source server.
        /// It will read each rules and prepare into a string.
        /// </summary>
        private void PrepareAndShowFilterConditionFromRulesForFolder(List<MigrationRules> arrFromFolderFilterCondition)
        {
            try
            {
                StringBuilder sbFilterCondition = new StringBuilder();
                foreach (MigrationRules ruleList in arrFromFolderFilterCondition)
                {
                    int intIndex;
                    int intIndexTemp;
                    int intLengthList = 0;

                    // Rules with null or empty InternalRule skip all parsing and are appended
                    // unchanged.
                    if (!string.IsNullOrEmpty(ruleList.InternalRule))
                    {
                        intIndex = ruleList.InternalRule.IndexOf(ProgressConstants.s19);
                        intIndexTemp = ruleList.InternalRule.IndexOf(ProgressConstants.s12);
                        intLengthList = ruleList.InternalRule.Length;

                        // The prefix is taken without checking intIndex, so a rule with no s19
                        // makes Substring(0, -1) throw, and the whole method ends in the catch.
                        string strTempFirstPart = ruleList.InternalRule.Substring(0, intIndex);

                        // The trimmed text between the first s19 and the first s12 is the field
                        // slice; in range rules below it appears twice.
                        string strTempSecondPart = ruleList.InternalRule.Substring(intIndex + 1, intIndexTemp - (intIndex + 1)).Trim();

                        // Only rules whose InternalRule contains s37 are candidates for date
                        // expansion; the keyword itself is read from DisplayRule, not from
                        // InternalRule.
                        if (ruleList.InternalRule.Contains(ProgressConstants.s37))
                        {
                            // Takes the text after the last s19 in DisplayRule and drops its final
                            // character. For example, with length 20 and the last s19 at index 10,
                            // the start is 11 and the length is 20 - 1 - 11 = 8, covering indexes
                            // 11 to 18. A null DisplayRule throws here.
                            string strWhichRuleValue = ruleList.DisplayRule.Substring(ruleList.DisplayRule.LastIndexOf(ProgressConstants.s19) + 1, ruleList.DisplayRule.Length - 1 - (ruleList.DisplayRule.LastIndexOf(ProgressConstants.s19) + 1));

                            // The keyword is matched case-insensitively against q35 to q42; a
                            // keyword matching none of them leaves the rule as it was.
                            if (string.Equals(strWhichRuleValue, ProgressConstants.q35, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinThisWeek, out dtStartDate, out dtEndDate);
                                // A range rule becomes: prefix, s19, field, s38, start date, s39,
                                // field again, s40, end date, ale. ToShortDateString formats with
                                // the current thread culture, so the date text follows those
                                // settings.
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                // Writing back to ruleList changes the MigrationRules object
                                // inside bsSettings.FolderMetadataRules, so later readers of those
                                // rules see the expanded dates rather than the keyword.
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q36, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinThisMonth, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q37, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinLastWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q38, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinLastMonth, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q39, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.ChangedOnToday, out dtStartDate, out dtEndDate);
                                // Single-day keywords produce only s41 followed by the end date;
                                // the start date returned by GetStartAndEndDate is not used in
                                // this form.
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s41 + dtEndDate.ToShortDateString()
                                    + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q40, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.ChangedOnYesterday, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s41 + dtEndDate.ToShortDateString()
                                    + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q41, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.LastOneWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q42, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.LastTwoWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                        }
                    }
                    // Appended after any rewrite, so the joined string carries the concrete dates.
                    sbFilterCondition.Append(ruleList.InternalRule + ProgressConstants.s56);
                }
                // Assigned only after the loop. If any rule throws, this field is not updated,
                // though rules handled before the failure may already have been rewritten in
                // place.
                strFilterConditionForFolderRuleFilters = sbFilterCondition.ToString().Trim();
            }
            catch (Exception ex)
            {
                OnAddExceptionErrorLog(InformationLog.UnableToGetFilterConditions, ex.Message);
            }
        }

        /// <summary>
        /// This procedure will be used for preparing the list of rules to be filter while preparing the parameter for the source server.
        /// It will read each rules and prepare into a string.
        /// </summary>
        private void PrepareAndShowFilterConditionFromRulesForItems(List<MigrationRules> arrFromItemFilterCondition)
        {
            // Same expansion as the folder version, but for item rules, writing
            // strFilterConditionForItemRuleFilters; the differing step is how the prefix before
            // s19 is taken.
            try
            {
                StringBuilder sbFilterCondition = new StringBuilder();
                foreach (MigrationRules ruleList in arrFromItemFilterCondition)
                {
                    int intIndex;
                    int intIndexTemp;
                    int intLengthList = 0;

                    string strTempFirstPart = string.Empty;

                    if (!string.IsNullOrEmpty(ruleList.InternalRule))
                    {
                        intIndex = ruleList.InternalRule.IndexOf(ProgressConstants.s19);
                        intIndexTemp = ruleList.InternalRule.IndexOf(ProgressConstants.s12);
                        intLengthList = ruleList.InternalRule.Length;

                        // The prefix is taken only when s19 sits past index 0, so a missing marker
                        // (-1) or one at the start leaves it empty instead of throwing. For
                        // example, with no s19 and s12 at index 6, the field slice below is
                        // Substring(0, 6).
                        if (intIndex > 0)
                        {
                            strTempFirstPart = ruleList.InternalRule.Substring(0, intIndex);
                        }

                        string strTempSecondPart = ruleList.InternalRule.Substring(intIndex + 1, intIndexTemp - (intIndex + 1)).Trim();

                        if (ruleList.InternalRule.Contains(ProgressConstants.s37))
                        {
                            // Same DisplayRule keyword slice as the folder version: the text after
                            // the final s19, minus its last character.
                            string strWhichRuleValue = ruleList.DisplayRule.Substring(ruleList.DisplayRule.LastIndexOf(ProgressConstants.s19) + 1, ruleList.DisplayRule.Length - 1 - (ruleList.DisplayRule.LastIndexOf(ProgressConstants.s19) + 1));

                            if (string.Equals(strWhichRuleValue, ProgressConstants.q35, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinThisWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                // As in the folder version, the rewrite changes the rule objects
                                // held in bsSettings.ItemMetadataRules.
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q36, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinThisMonth, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q37, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinLastWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q38, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.WithinLastMonth, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q39, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.ChangedOnToday, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s41 + dtEndDate.ToShortDateString()
                                    + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q40, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.ChangedOnYesterday, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s41 + dtEndDate.ToShortDateString()
                                    + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q41, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.LastOneWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                            else if (string.Equals(strWhichRuleValue, ProgressConstants.q42, StringComparison.InvariantCultureIgnoreCase))
                            {
                                DateTime dtStartDate;
                                DateTime dtEndDate;

                                GetStartAndEndDate(DateRangeEnum.LastTwoWeek, out dtStartDate, out dtEndDate);
                                string strRuleValue = strTempFirstPart + ProgressConstants.s19 + strTempSecondPart
                                    + ProgressConstants.s38 + dtStartDate.ToShortDateString()
                                    + ProgressConstants.s39 + strTempSecondPart + ProgressConstants.s40
                                    + dtEndDate.ToShortDateString() + ProgressConstants.ale;
                                ruleList.InternalRule = strRuleValue;
                            }
                        }
                    }
                    sbFilterCondition.Append(ruleList.InternalRule + ProgressConstants.s56);
                }
                // Set only once every rule is processed; a failure on any rule leaves the previous
                // value.
                strFilterConditionForItemRuleFilters = sbFilterCondition.ToString().Trim();
            }
            catch (Exception ex)
            {
                OnAddExceptionErrorLog(InformationLog.UnableToGetFilterConditions, ex.Message);
            }
        }

        /// <summary>
        /// Adds a column to dtMetadataTempTable for each metadata property, named InternalName plus
        /// the avb suffix, with its type picked from the property's DataType. Does nothing while
        /// the table is null, for example when conditions were off and no table had been assigned.
        /// </summary>
        private void PrepareNewColumnsIfRequired()
        {
            try
            {
                if (dtMetadataTempTable != null)
                {
                    // ToArray makes a new array, so the loop iterates over a snapshot of
                    // AllProperties.
                    foreach (IInformationPathModel strAdditionalPropertyName in bsSettings.Metadata.AllProperties.ToArray())
                    {
                        // A property whose InternalName equals vm never gets a column.
                        if (strAdditionalPropertyName.InternalName != ProgressConstants.vm)
                        {
                            // The Contains check skips names already present. Repeated calls, or
                            // two properties with the same InternalName, therefore add the column
                            // once rather than throwing DuplicateNameException.
                            if (!dtMetadataTempTable.Columns.Contains(strAdditionalPropertyName.InternalName + ProgressConstants.avb))
                            {
                                // DataType aep maps to DateTime, and avc and avd both map to
                                // double; any other value, including null, falls through to
                                // string.
                                if (strAdditionalPropertyName.DataType == ProgressConstants.aep)
                                {
                                    dtMetadataTempTable.Columns.Add(new DataColumn(strAdditionalPropertyName.InternalName + ProgressConstants.avb, typeof(DateTime)));
                                }
                                else if (strAdditionalPropertyName.DataType == ProgressConstants.avc)
                                {
                                    dtMetadataTempTable.Columns.Add(new DataColumn(strAdditionalPropertyName.InternalName + ProgressConstants.avb, typeof(double)));
                                }
                                else if (strAdditionalPropertyName.DataType == ProgressConstants.avd)
                                {
                                    dtMetadataTempTable.Columns.Add(new DataColumn(strAdditionalPropertyName.InternalName + ProgressConstants.avb, typeof(double)));
                                }
                                else
                                {
                                    dtMetadataTempTable.Columns.Add(new DataColumn(strAdditionalPropertyName.InternalName + ProgressConstants.avb, typeof(string)));
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure stops further columns from being added, while columns added earlier
                // in the loop stay in the table.
                OnAddExceptionErrorLog(InformationLog.UnableGetWSSDatas, ex.Message, true);
            }
        }
    }
}
