/*
 * Builds query markup from migration mapping rules and then prepares the remigration query by
 * filling its placeholders. The two parsers walk the rules returned by GetValidRuleList and look
 * up each subrule's column in myContentTypeColumn by display name. They check type compatibility
 * through IsMatched and append an operator- and type-specific fragment to the rule's InternalRule,
 * accumulating every rule into _sessionQuery (add) or _query (modify). Failures clear isRuleValid
 * and are written to _failedRule and the log rather than thrown. TaskRunnerCore_Remigrate clears
 * temporary state and copies _query into _wqpModify, replacing timestamp and ID placeholders with
 * values from migration history or objMigrationStatusTable, so the modify parser has to run before
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Common;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Report;
using Pelvera.XPlica.Logging;
using Pelvera.XPlica.Services12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Summary description for TaskRunnercore.
    /// </summary>
    public class TaskRunnerCore : TaskRunnerBase
    {
        #region private methods

        /// <summary>
        /// Turns the validated rules into the add-time query in _sessionQuery. For each subrule
        /// that names an existing column of a compatible type, one fragment, chosen first by
        /// operator and then by column type, is appended to that rule's InternalRule. Every valid
        /// rule, with or without a subrule, then adds its InternalRule plus CAMLValueBeginTag to
        /// the running query.
        /// </summary>
        private void ParseMappingRuleForAdd(List<MigrationRules> mappingRuleCollection)
        {
            // Both query fields are cleared first, so an empty rule list, or an exception before
            // the first rule finishes, leaves them empty.
            _query = string.Empty;
            _sessionQuery = string.Empty;
            // i counts rules whose column is missing; the first starts the missing-columns message
            // and later ones are joined to it with SepColon.
            int i = 0;
            String DisplayNames = string.Empty;

            MetadataSubRules subMMRule;
            // isColumn is set on every column compared: false on a name mismatch, true on a match
            // (after which the scan breaks). After the scan it is true only when a column matched.
            bool isColumn = false;

            StringBuilder con = new StringBuilder();
            string caml = string.Empty;

            try
            {
                // Starts valid and is cleared by any type mismatch, missing column or exception
                // below; nothing in this method sets it back to true.
                isRuleValid = true;
				// Only the rules returned by GetValidRuleList are parsed; the raw collection is
				// not read again.
				List<MigrationRules> valRuleList = GetValidRuleList(mappingRuleCollection);
                foreach (MigrationRules rule in valRuleList)
                {
                    // A rule without a subrule skips column matching, but its existing
                    // InternalRule is still appended to the query below.
                    if (rule.SubRules != null)
                    {
                        foreach (AvailableColumnStruct column in myContentTypeColumn)
                        {
                            // Display names are compared ignoring case under the invariant
                            // culture, and the first name match ends the scan whether or not its
                            // type fits.
                            if (string.Equals(column.DisplayName, rule.SubRules.DisplayName,StringComparison.InvariantCultureIgnoreCase))
                            {
                                isColumn = true;

                                // The column's type goes first and the rule's type second;
                                // IsMatched only restricts rule types that belong to one of its
                                // listed groups.
                                if (IsMatched(column.Type, rule.SubRules.Type))
                                {
                                    subMMRule = rule.SubRules;

                                    // The subrule's names are overwritten with the matched
                                    // column's names plus suffixes, so the fragments below use the
                                    // column's internal name with SuffixDUP appended, not the name
                                    // from the rule.
                                    subMMRule.DisplayName = column.DisplayName + Constants.RenameSuffix;
                                    subMMRule.InternalName = column.InternalName + Constants.SuffixDUP;

                                    string Relation = subMMRule.Relation;
                                    // Null checks compare against no value, so their fragment ends
                                    // at the operator with no value part.
                                    if (subMMRule.Operator == Constants.IsNull || subMMRule.Operator == Constants.IsNotNull)
                                    {
                                        caml = subMMRule.Relation + Constants.NamebeginTag + rule.SubRules.InternalName + Constants.CAMLOperatorBeginTag + rule.SubRules.Operator;
                                    }
                                    else if (subMMRule.Operator == Constants.BeginsWith)
                                    {
                                        // For BeginsWith, ValueEndTag follows the value inside the
                                        // encoded text; for NotBeginsWith below, it comes before
                                        // the value instead.
                                        caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(subMMRule.Value + Constants.ValueEndTag);
                                    }
                                    else if (subMMRule.Operator == Constants.NotBeginsWith)
                                    {
                                        caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + subMMRule.Value);
                                    }                                    
                                    else if (subMMRule.Operator == Constants.Classify)
                                    {
                                        // The listed multi-valued types produce one fragment per
                                        // value. Any other type under Classify produces a single
                                        // fragment for the whole value.
                                        if (subMMRule.Type == Constants.URLContentType || subMMRule.Type == Constants.HyperLink || subMMRule.Type == Constants.ChoiceContentType || subMMRule.Type == Constants.Taxonomy || subMMRule.Type == Constants.KeywordContentType || subMMRule.Type == Constants.dlc_categoryContentType || subMMRule.Type == Constants.RecordSeriesContentType || subMMRule.Type == Constants.RecordCategoryContentType)
                                        {
                                            // Example: a value of "A;;B" splits into "A", "" and
                                            // "B". The empty piece is skipped, so two fragments
                                            // are built, each repeating Relation, the column name
                                            // and CompleteEndTag.
                                            string[] subRuleValue = subMMRule.Value.Split(';');

                                            caml = string.Empty;
                                            if (subRuleValue.Length > 0)
                                            {
                                                foreach (string value in subRuleValue)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        caml = caml + Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + value + Constants.ValueEndTag) + Constants.CompleteEndTag;
                                                    }
                                                }
                                            }
                                            // TrimEnd treats its arguments as a set of characters,
                                            // not as a word, so it strips any trailing run of
                                            // spaces and the letters a, n and d. If every piece
                                            // was empty, caml stays empty and nothing is appended
                                            // below.
                                            caml = caml.TrimEnd(' ', 'a', 'n', 'd');
                                        }
                                        else
                                        {
                                            // A single-valued type under Classify has its whole
                                            // value wrapped in ValueEndTag on both sides and
                                            // encoded as one piece.
                                            caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + subMMRule.Value + Constants.ValueEndTag);
                                        }
                                    }
                                    else if (subMMRule.Operator == Constants.IN)
                                    {
                                        // IN produces three parts on the same internal name,
                                        // separated by InEndTag and closed with EndTag. They are
                                        // the value inside InValue tags under BeginsWithTag, the
                                        // bare encoded value under InEqualsTag, and the value
                                        // wrapped in ValueEndTag under BeginsWithTag. The modify
                                        // parser builds only the first two.
                                        caml = subMMRule.Relation + Constants.InBeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.InValueBeginTag + subMMRule.Value + Constants.InValueEndTag) + Constants.InEndTag +
                                        subMMRule.InternalName + Constants.InEqualsTag + SPBase.Encode(subMMRule.Value) + Constants.InEndTag +
                                        subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + subMMRule.Value + Constants.ValueEndTag) + Constants.EndTag;
                                    }
                                    else if (subMMRule.Type == Constants.COLUMNDateTime)
                                    {
                                        DateTime dateValue = DateTime.MinValue;
                                        // The value is parsed as universal time with the invariant
                                        // culture. If parsing fails, caml is left empty and nothing
                                        // is appended for this rule.
                                        caml = string.Empty;
                                        if (DateTime.TryParse(subMMRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateValue))
                                        {
                                            // Only the date part of the universal-time value is
                                            // written, formatted with CAMLValueFormat under the
                                            // invariant culture. Input with an offset is shifted
                                            // to universal time first, so the written day can
                                            // differ from the day typed.
                                            caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLDateValueBeginTag + dateValue.Date.ToString(Constants.CAMLValueFormat, CultureInfo.InvariantCulture) + Constants.CAMLValueEndTag;
                                        }
                                    }
                                    else if (subMMRule.Type == Constants.RenderingColumncontent || subMMRule.Type == Constants.Number)
                                    {
                                        // Number and rendering-column values are appended without
                                        // SPBase.Encode, unlike the default text branch below.
                                        caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + subMMRule.Value;
                                    }
                                    else if (subMMRule.Type == Constants.Currency)
                                    {
                                        // GetCurrency returns an empty string for unrecognised
                                        // input, leaving the fragment ending at CAMLValueBeginTag;
                                        // in this parser the result is not encoded.
                                        string currency = GetCurrency(subMMRule.Value);
                                        caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + currency;
                                    }
                                    else
                                    {
                                        // Every other type compares the encoded raw value using
                                        // the rule's own operator.
                                        caml = subMMRule.Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + SPBase.Encode(subMMRule.Value);
                                    }

                                    // An identical fragment already present is not added twice. An
                                    // empty caml, such as from a failed date parse, also counts as
                                    // present because every string contains the empty string, so
                                    // nothing is appended.
                                    if (rule.InternalRule.Contains(caml))
                                        break;
                                    else
                                        rule.InternalRule = rule.InternalRule + caml;

                                    // Ends the column scan after the first column whose name and
                                    // type both fit.
                                    break;
                                }
                                else
                                {
                                    // A type mismatch adds to _failedRule. A later missing column
                                    // in the same call rebuilds _failedRule from scratch and drops
                                    // this text.
                                    isRuleValid = false;
                                    _failedRule = _failedRule + Constants.Columns + rule.SubRules.DisplayName + Constants.DoesNotExist;
                                    _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, Constants.Columns + rule.SubRules.DisplayName + Constants.DoesNotExist);
                                    break;
                                }
                            }
                            else
                            {
                                isColumn = false;
                            }                                                                 
                        }
                        // isColumn is false here when no column matched this rule's display name.
                        if (!isColumn)
                        {
                            isRuleValid = false;
                            i++;
                            // Example: missing columns X and then Y produce first MissingColumns +
                            // X + DoNotExist, then MissingColumns + X SepColon Y + DoNotExist. The
                            // growing message is logged once per missing rule.
                            if (i == 1)
                            {
                                DisplayNames = rule.SubRules.DisplayName;
                                _failedRule = Constants.MissingColumns + DisplayNames + Constants.DoNotExist;
                            }
                            else
                            {
                                DisplayNames = DisplayNames + Constants.SepColon + rule.SubRules.DisplayName;
                                _failedRule = Constants.MissingColumns + DisplayNames + Constants.DoNotExist;
                            }
                            _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, _failedRule);
                        }


                    }
                    // Runs for every valid rule, including mismatched and missing-column ones, so
                    // their InternalRule still enters the query unchanged.
                    con.Append(rule.InternalRule + Constants.CAMLValueBeginTag);

                    // The query field is rewritten after each rule, so if an exception stops the
                    // loop, it holds everything up to the last completed rule.
                    _sessionQuery = con.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged; the query fields keep whatever was built before it
                // was thrown, and isRuleValid is cleared.
                isRuleValid = false;
                _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, ex.Message);
            }
           
        }

        /// <summary>
        /// Builds the modify-time query into _query the same way as the add parser, with these
        /// differences. _sessionQuery is left untouched and leading parentheses are trimmed from
        /// InternalRule. BeginTag and EndTag markers in InternalRule change how the fragment is
        /// joined, IN has two parts, and choice, currency and document-name values get extra
        /// handling.
        /// </summary>
        private void ParseMappingRuleForModify(List<MigrationRules> mappingRuleCollection)
        {
            _query = string.Empty;
            int i = 0;
            String DisplayNames = string.Empty;            

            MetadataSubRules subMMRule;
            bool isColumn = false;
            
            StringBuilder con = new StringBuilder();

            string caml = string.Empty;
            // These characters are stripped from the start of InternalRule before a fragment is
            // joined to it.
            char[] characters = new char[] { '(', ')' };

            try
            {
                isRuleValid = true;
				List<MigrationRules> valRuleList = GetValidRuleList(mappingRuleCollection);
                foreach (MigrationRules rule in valRuleList)
                {
                    if (rule.SubRules != null)
                    {
                        foreach (AvailableColumnStruct column in myContentTypeColumn)
                        {
                            if (string.Equals(column.DisplayName, rule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                isColumn = true;

                                if (IsMatched(column.Type, rule.SubRules.Type))
                                {
                                    subMMRule = rule.SubRules;

                                    subMMRule.DisplayName = column.DisplayName + Constants.RenameSuffix;
                                    subMMRule.InternalName = column.InternalName + Constants.SuffixDUP;

                                    string Relation = subMMRule.Relation;
                                    // The text before trimming is kept so that the checks below
                                    // can tell whether the rule was exactly BeginTag or exactly
                                    // EndTag.
                                    string internalrule = rule.InternalRule;
                                    // TrimStart removes every leading '(' and ')' character, not
                                    // just one. This change stays on the rule even when no
                                    // fragment is appended later.
                                    rule.InternalRule = rule.InternalRule.TrimStart(characters);
                                    // A rule that is exactly BeginTag gets BeginTag placed after
                                    // the relation, so every fragment built below starts with it,
                                    // including each value of a Classify list.
                                    if (string.Equals(internalrule, Constants.BeginTag))
                                    {
                                        Relation = Relation + Constants.BeginTag;
                                    }

                                    // Unlike the add parser, every branch here uses the local
                                    // Relation, so the BeginTag adjustment above reaches all
                                    // fragments.
                                    if (subMMRule.Operator == Constants.IsNull || subMMRule.Operator == Constants.IsNotNull)
                                    {
                                        caml = Relation + Constants.NamebeginTag + rule.SubRules.InternalName + Constants.CAMLOperatorBeginTag + rule.SubRules.Operator;
                                    }
                                    else if (subMMRule.Operator == Constants.BeginsWith)
                                    {
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(subMMRule.Value + Constants.ValueEndTag);
                                    }
                                    else if (subMMRule.Operator == Constants.NotBeginsWith)
                                    {
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + subMMRule.Value);
                                    }                                    
                                    else if (subMMRule.Operator == Constants.Classify)
                                    {
                                        if (subMMRule.Type == Constants.URLContentType || subMMRule.Type == Constants.HyperLink || subMMRule.Type == Constants.ChoiceContentType || subMMRule.Type == Constants.Taxonomy || subMMRule.Type == Constants.KeywordContentType || subMMRule.Type == Constants.dlc_categoryContentType || subMMRule.Type == Constants.RecordSeriesContentType || subMMRule.Type == Constants.RecordCategoryContentType)
                                        {
                                            string[] subRuleValue = subMMRule.Value.Split(';');

                                            caml = string.Empty;
                                            if (subRuleValue.Length > 0)
                                            {
                                                foreach (string value in subRuleValue)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        caml = caml + Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + value + Constants.ValueEndTag) + Constants.CompleteEndTag;
                                                    }
                                                }
                                            }
                                            caml = caml.TrimEnd(' ', 'a', 'n', 'd');
                                        }
                                        else
                                        {
                                            caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.ValueEndTag + subMMRule.Value + Constants.ValueEndTag);
                                        }
                                    }
                                    else if (subMMRule.Operator == Constants.IN)
                                    {
                                        // Two-part IN: the value inside InValue tags under
                                        // BeginsWithTag, then the bare encoded value under
                                        // InEqualsTag, closed with EndTag.
                                        caml = Relation + Constants.InBeginTag + subMMRule.InternalName + Constants.BeginsWithTag + SPBase.Encode(Constants.InValueBeginTag + subMMRule.Value + Constants.InValueEndTag) + Constants.InEndTag +
                                        subMMRule.InternalName + Constants.InEqualsTag + SPBase.Encode(subMMRule.Value) + Constants.EndTag;
                                    }
                                    else if (subMMRule.Type == Constants.COLUMNDateTime)
                                    {
                                        DateTime dateValue = DateTime.MinValue;
                                        caml = string.Empty;
                                        if (DateTime.TryParse(subMMRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateValue))
                                        {
                                            // Same universal-date handling as in the add parser; a
                                            // failed parse leaves caml empty, so nothing is
                                            // appended.
                                            caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLDateValueBeginTag + dateValue.Date.ToString(Constants.CAMLValueFormat, CultureInfo.InvariantCulture) + Constants.CAMLValueEndTag;
                                        }
                                    }
                                    else if (subMMRule.Type == Constants.RenderingColumncontent || subMMRule.Type == Constants.Number)
                                    {
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + subMMRule.Value;
                                    }
                                    else if (subMMRule.Type == Constants.ChoiceContentType)
                                    {
                                        // Reached only when the operator is not Classify. The
                                        // value is cut to start one character after the position
                                        // where the first ChoiceSeperator begins, and the
                                        // shortened value is written back to the subrule. Example:
                                        // a separator at index 2 keeps the text from index 3
                                        // onward.
                                        if (subMMRule.Value.Contains(Constants.ChoiceSeperator))
                                        {
                                            subMMRule.Value = subMMRule.Value.Substring(subMMRule.Value.IndexOf(Constants.ChoiceSeperator) + 1);
                                        }
                                        // The value passes through CommonUtils.GetUTF in VALUE
                                        // mode and then through SPBase.Encode.
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + SPBase.Encode(Common.CommonUtils.GetUTF(subMMRule.Value, UserNameQueryType.VALUE));
                                    }
                                    else if (subMMRule.Type == Constants.Currency)
                                    {
                                        string currency = GetCurrency(subMMRule.Value);
                                        // Here the currency text is encoded, unlike in the add
                                        // parser.
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + SPBase.Encode(currency);
                                    }
                                    else if (subMMRule.DisplayName.ToLower() == Constants.DocumentName && subMMRule.Type == Constants.Text)
                                    {
                                        // dotIndex <= 0 covers both no dot and a dot only at the
                                        // start. Example: "report" gives -1 and ".cfg" gives 0, so
                                        // both get CamlQueryExtension appended; "a.pdf" gives 1
                                        // and is left unchanged. The extended value is written
                                        // back to the subrule.
                                        int dotIndex = subMMRule.Value.LastIndexOf('.');
                                        if (dotIndex <= 0)
                                        {
                                            subMMRule.Value = subMMRule.Value + Constants.CamlQueryExtension;
                                        }
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + SPBase.Encode(subMMRule.Value);
                                    }
                                    else
                                    {
                                        caml = Relation + Constants.NamebeginTag + subMMRule.InternalName + Constants.CAMLOperatorBeginTag + subMMRule.Operator + Constants.CAMLValueBeginTag + SPBase.Encode(subMMRule.Value);
                                    }

                                    // A rule whose text was exactly EndTag gets the fragment
                                    // followed by EndTag. An already-present or empty caml appends
                                    // nothing, not even EndTag.
                                    if (rule.InternalRule.Contains(caml))
                                        break;
                                    else if(string.Equals(internalrule,Constants.EndTag))
                                        rule.InternalRule =rule.InternalRule+caml + Constants.EndTag;
                                    else
                                        rule.InternalRule = rule.InternalRule + caml;

                                    break;
                                }
                                else
                                {
                                    // Same mismatch reporting as in the add parser; a later
                                    // missing column overwrites this _failedRule text.
                                    isRuleValid = false;
                                    _failedRule = _failedRule + Constants.Columns + rule.SubRules.DisplayName + Constants.DoesNotExist;
                                    _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, Constants.Columns + rule.SubRules.DisplayName + Constants.DoesNotExist);
                                    break;
                                }
                            }
                            else
                            {
                                isColumn = false;
                            }
                        }
                        // Missing-column reporting identical to the add parser, with the same
                        // growing SepColon-joined message.
                        if (!isColumn)
                        {
                            isRuleValid = false;
                            i++;
                            if (i == 1)
                            {
                                DisplayNames = rule.SubRules.DisplayName;
                                _failedRule = Constants.MissingColumns + DisplayNames + Constants.DoNotExist;
                            }
                            else
                            {
                                DisplayNames = DisplayNames + Constants.SepColon + rule.SubRules.DisplayName;
                                _failedRule = Constants.MissingColumns + DisplayNames + Constants.DoNotExist;
                            }
                            _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, _failedRule);
                        }                

                   }
                    // Same per-rule append as in the add parser, but the result goes to _query,
                    // which TaskRunnerCore_Remigrate reads.
                    con.Append(rule.InternalRule + Constants.CAMLValueBeginTag);
                    _query = con.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                isRuleValid = false;
                _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.ParseMappingRule, ex.Message);
            }
          
        }

        /// <summary>
        /// Reports whether column type s1 fits rule type s2. When the rule type is in one of the
        /// listed groups, the column type must be in that same group. Example: a rule of type
        /// Number with a column of type Note gives true, while a rule of type DateTime with a
        /// column of type Number gives false.
        /// </summary>
        private bool IsMatched(string s1, string s2)
        {
            bool flag = false;
            try
            {
                switch (s2)
                {
                    case Constants.HyperLink: case Constants.dlc_categoryContentType: case Constants.KeywordContentType:
                        switch (s1)
                        {
                            case Constants.HyperLink: case Constants.dlc_categoryContentType: case Constants.KeywordContentType:
                                flag = true;
                                break;
                        }
                        break;
                    case Constants.URLContentType: case Constants.Taxonomy:
                        switch (s1)
                        {
                            case Constants.URLContentType: case Constants.Taxonomy:
                                flag = true;
                                break;
                        }
                        break;
                    case Constants.COLUMNDateTime:
                        switch (s1)
                        {
                            case Constants.COLUMNDateTime:
                                flag = true;
                                break;
                        }
                        break;
                    case Constants.RenderingColumncontent: case Constants.Number: case Constants.Note:
                        switch (s1)
                        {
                            case Constants.RenderingColumncontent: case Constants.Number: case Constants.Note:
                                flag = true;
                                break;
                        }
                        break;
                    case Constants.ChoiceContentType: case Constants.RecordCategoryContentType: case Constants.RecordSeriesContentType:
                        switch (s1)
                        {
                            case Constants.ChoiceContentType: case Constants.RecordCategoryContentType: case Constants.RecordSeriesContentType:
                                flag = true;
                                break;
                        }
                        break;
                    // Rule types outside every group, including null (a switch on a null string
                    // falls to default), are not checked against the column.
                    default:
                        flag = true;
                        break;
                }
            }
            catch (Exception ex)
            {
                flag = false;
                _documentSetManager.Logger.WriteToLog(Constants.ParseMapping, Constants.IsMatchedRule, ex.Message);
            }

            return flag;
        }

        /// <summary>
        /// Maps the code, word or symbol of each listed currency to one shared result string; any
        /// other input gives an empty string.
        /// </summary>
        private string GetCurrency(string value)
        {
            string amt = string.Empty;
                        
            // The input is lower-cased with the current culture before matching. A null value
            // throws here, and the parsers' catch blocks log it.
            switch (value.ToLower())
            {
                case Constants.DollarCode:
                case Constants.dollar:
                case Constants.DollarSymbol:
                    amt = Pelvera.XPlica.Exporting.Constants.dollar;
                    break;
                case Constants.PoundCode:
                case Constants.pound:
                case Constants.PoundSymbol:
                    amt = Pelvera.XPlica.Exporting.Constants.pound;
                    break;
                default:
                    break;
            }
            return amt;
        }

        // Delete a temp table
        private void DeleteTempTable()
        {
            // Deleting and then nulling the reporter makes a second call skip the delete.
            if (objBliDataReporter != null)
            {
                objBliDataReporter.Delete();
                objBliDataReporter = null;
            }

            // Clean session table
            if (objSessionTable != null)
            {
                // Rows.Clear empties the session table but keeps its columns, so it can be
                // refilled without rebuilding its schema.
                objSessionTable.Rows.Clear();

            }

        }
        /// <summary>
        /// Clears the temporary reporter and session rows the same way DeleteTempTable does, then
        /// builds _wqpModify from _query. Each placeholder present is replaced with a boundary
        /// taken from migrationHistory or objMigrationStatusTable. Exceptions are logged, and
        /// _wqpModify keeps whatever substitutions were done before the exception.
        /// </summary>
        private void TaskRunnerCore_Remigrate(MigrationHistory migrationHistory)
        {
            try
            {
                // Starts false and becomes true once any of the four placeholders is found in the
                // query.
                _readTimeStamp = false;
                // Clean temp table
                if (objBliDataReporter != null)
                {
                    objBliDataReporter.Delete();
                    objBliDataReporter = null;
                }
                // Clean session table
                if (objSessionTable != null)
                {
                    objSessionTable.Rows.Clear();
                }

                // Copies _query, which ParseMappingRuleForModify fills; if that has not run, the
                // placeholders checked below are not present.
                _wqpModify = _query.ToString();

                // Replace swaps every occurrence of the placeholder, not just the first.
                if (_wqpModify.Contains(Constants.syncColumn))
                {
                    _readTimeStamp = true;
                    DateTime createdStart = DateTime.MinValue;
                    // With history, the lower bound is one second after LastMigratedTimeStamp;
                    // without history, it is DateTime.MinValue. No format provider is given, so
                    // formatting uses the current culture.
                    if (migrationHistory.HasHistory)
                        createdStart = migrationHistory.LastMigratedTimeStamp.AddSeconds(1);
                    else
                        createdStart = DateTime.MinValue;

                    _wqpModify = _wqpModify.Replace(Constants.syncColumn,
                        Constants.syncStart + createdStart.ToString(Constants.CAMLValueFormat) + Constants.CAMLValueEndTag);
                }

                if (_wqpModify.Contains(Constants.metaSyncColumn))
                {
                    _readTimeStamp = true;
                    DataRow[] foundRow = null;
                    string lastSynced;
                    // ResetStatus runs on migrationHistory before HasHistory is read below.
                    migrationHistory.ResetStatus();
                    if (migrationHistory.HasHistory)
                    {
                        // The status table is filtered by MigStatus plus the encoded library name.
                        // Only a result of exactly one row is used, and its second column is taken
                        // as text; zero or several rows fall back to DateTime.MinValue as text.
                        foundRow = objMigrationStatusTable.Select(Constants.MigStatus + SPBase.Encode(migrationHistory.LibraryName));
                        if (foundRow != null && foundRow.Length == 1)
                        {
                            object[] items = foundRow[0].ItemArray;
                            lastSynced = items[1].ToString();
                        }
                        else
                        {
                            lastSynced = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        lastSynced = DateTime.MinValue.ToString();
                    }
                    // The stored text is inserted as-is, not reformatted with CAMLValueFormat as
                    // the other timestamps are.
                    _wqpModify = _wqpModify.Replace(Constants.metaSyncColumn, Constants.syncStart + lastSynced + Constants.CAMLValueEndTag);
                }

                if (_wqpModify.Contains(Constants.metaEndColumn))
                {
                    _readTimeStamp = true;
                    DateTime createdend = DateTime.MinValue;
                    // The end bound is one second after LastEnumeratedTimeStamp and is placed
                    // under syncEnd rather than syncStart.
                    if (migrationHistory.HasHistory)
                        createdend = migrationHistory.LastEnumeratedTimeStamp.AddSeconds(1);
                    else
                        createdend = DateTime.MinValue;
                    _wqpModify = _wqpModify.Replace(Constants.metaEndColumn,
                        Constants.syncEnd + createdend.ToString(Constants.CAMLValueFormat) + Constants.CAMLValueEndTag);
                }

                if (_wqpModify.Contains(Constants.metaIDColumn))
                {
                    _readTimeStamp = true;
                    DataRow[] foundRow;
                    string idToMigrate;
                    if (migrationHistory.HasHistory)
                    {
                        // Same single-row lookup as for metaSyncColumn. The second column becomes
                        // the ID text under ColumnBeginTag, and the fallback is again
                        // DateTime.MinValue as text.
                        foundRow = objMigrationStatusTable.Select(Constants.MigStatus + SPBase.Encode(migrationHistory.LibraryName));
                        if (foundRow != null && foundRow.Length == 1)
                        {
                            object[] items = foundRow[0].ItemArray;
                            idToMigrate = items[1].ToString();
                        }
                        else
                        {
                            idToMigrate = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        idToMigrate = DateTime.MinValue.ToString();
                    }
                    _wqpModify = _wqpModify.Replace(Constants.metaIDColumn, Constants.ColumnBeginTag + idToMigrate + Constants.CAMLValueEndTag);
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under the remigrate tags, and the placeholders not yet reached
                // remain in _wqpModify.
                _documentSetManager.Logger.WriteToLog(Constants.TaskRunnerRemigrate, Constants.RemigrateRule, ex.Message);
            }
        }

        #endregion
    }


}
