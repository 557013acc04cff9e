/*
 * Builds filter query text from export rules and then fills date placeholders in that text for one
 * source object. BuildCamlFilter and BuildItemCamlFilter each take the list from NIB2R and match
 * each rule's field by display name against currentList. They check type compatibility through nq
 * and append the finished condition to the rule's InternalRule. They record missing or mismatched
 * fields in hl, lj and rulesValid. BuildCamlFilter leaves the joined text in hf and
 * BuildItemCamlFilter leaves it in hg. The pXiaR overloads then copy hg (documents and items) or
 * hf (folders) into hj or hk, so the matching builder must run first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {        
        /// <summary>
        /// Resolves each rule against the current list's fields, turns its sub-rule into condition
        /// text, and joins every rule's InternalRule with bg.Ұ() into hf. It also sets rulesValid,
        /// hl and lj for fields that are missing or whose type does not fit. Because InternalRule
        /// is changed in place on the rule objects, building twice from the same rules relies on
        /// the Contains check further down to avoid appending a condition twice.
        /// </summary>
        private void BuildCamlFilter(List<ExportRules> rules)
        {
            // Both hg and hf are emptied here, so running this after BuildItemCamlFilter discards
            // the item filter text held in hg.
            hg = "";
            hf = "";
            int missingCount = 0;
            string condition = string.Empty;
            string missingFields = string.Empty;
            MetadataSubRules subRule;
            bool fieldFound = false;
            StringBuilder builder = new StringBuilder();
            char[] trimChars = new char[] { '(', ')' };
            string openBracket = bg.adl();
            string closeBracket = bg.Ќ();
            string modifiedByName = string.Empty;
            try
            {
                // The flag is cleared right after oe() runs, so oe() runs at most once until
                // something sets hw.appendCustomCamlQuery again.
                if (hw.appendCustomCamlQuery)
                {
                    oe();
                    hw.appendCustomCamlQuery = false;
                }
                // The loop walks the list NIB2R returns, not the rules argument directly.
                List<ExportRules> whereRules = NIB2R(rules);
                // rulesValid starts true and is cleared whenever a rule's field is missing or its type
                // is incompatible.
                rulesValid = true;
                foreach (ExportRules rule in whereRules)
                {
                    // A rule without SubRules skips all field matching, but its InternalRule is
                    // still appended to the output below.
                    if (rule.SubRules != null)
                    {

                        // For these names the rule is pointed at the list field found under
                        // bg.abi(). If the list has no such field, modifiedByName keeps its
                        // previous value: empty for the first such rule, or the name found for an
                        // earlier rule. With an empty name the field loop below finds no match.
                        if (string.Equals(rule.SubRules.DisplayName, bg.bcg(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, bg.bgn(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, bg.bcg(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.InternalName, bg.abi(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()) != null)
                            {
                                modifiedByName = currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()).GetDisplayName();
                            }
                            rule.SubRules.DisplayName = modifiedByName;
                        }

                        fieldFound = false;
                        // Fields are matched by display name, ignoring case. Every path inside the
                        // matching branch ends in break, so only the first field with that name is
                        // ever used.
                        foreach (RemoteSiteModel.RemoteListField field in currentList.GetListFields())
                        {

                            if (string.Equals(field.GetDisplayName(), rule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = true;

                                // When nq rejects the pairing, control skips the condition
                                // building and reaches the type-mismatch handling below.
                                // fieldFound stays true there, so the field is not also reported
                                // as missing.
                                if (nq(field.GetFieldTypeName(), rule.SubRules.Type))
                                {
                                    subRule = rule.SubRules;
                                    // The sub-rule takes the field's own display and internal
                                    // names, so later comparisons use the list's casing and the
                                    // condition refers to the internal name.
                                    subRule.DisplayName = field.GetDisplayName();
                                    subRule.InternalName = field.GetInternalName();

                                    // ruleOperator keeps the untrimmed InternalRule so the bracket
                                    // tests below still see it. The stored InternalRule loses any
                                    // leading '(' and ')' characters before the condition is
                                    // appended.
                                    string relation = subRule.Relation;
                                    string ruleOperator = rule.InternalRule;
                                    rule.InternalRule = rule.InternalRule.TrimStart(trimChars);
                                    // Only an InternalRule that equals openBracket exactly carries
                                    // the bracket onto relation. Because every condition starts
                                    // with relation, the bracket then sits in front of the new
                                    // condition.
                                    if (string.Equals(ruleOperator, openBracket))
                                    {
                                        relation += openBracket;
                                    }
                                    // These two operators take no value: the condition is just the
                                    // internal name and the operator.
                                    if (subRule.Operator == bg.bgo() || subRule.Operator == bg.bgp())
                                    {
                                        condition = relation + bg.aog() + rule.SubRules.InternalName + bg.bgq() + rule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == bg.bgr())
                                    {
                                        // bgr puts bg.adj() after the value and bgt puts it
                                        // before. The bgu single-value form wraps the value on
                                        // both sides. The whole value is then quoted by
                                        // FilterQuoter.
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(subRule.Value + bg.adj());
                                    }
                                    else if (subRule.Operator == bg.bgt())
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + subRule.Value);
                                    }
                                    else if (subRule.Operator == bg.bgu())
                                    {
                                        // For the listed types a bgu value may hold several
                                        // entries separated by ';'. Each non-empty entry becomes
                                        // its own clause, and the clauses are followed by
                                        // bg.bgw(). Other types build one clause from the whole
                                        // value.
                                        if (subRule.Type == bg.ª() || subRule.Type == bg.aob() || subRule.Type == bg.aaj() || subRule.Type == bg.aoc() || subRule.Type == bg.aod() || subRule.Type == bg.aoe() || subRule.Type == bg.bgv() || subRule.Type == bg.bgd())
                                        {
                                            condition = string.Empty;
                                            // Example: Value "x;;y;" splits into four parts, "x",
                                            // "", "y" and "". The two empty parts are skipped, so
                                            // two clauses are built. An empty Value gives one
                                            // empty part, and the condition stays empty.
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition += relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + value + bg.adj()) + bg.bgw();
                                                    }
                                                }
                                            }
                                            // TrimEnd removes any trailing run made of the
                                            // characters 'a', 'n', 'd' and space from the joined
                                            // clauses.
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + subRule.Value + bg.adj());
                                        }
                                    }
                                    else if (subRule.Operator == bg.bgx())
                                    {
                                        // The bgx operator produces a compound condition on the
                                        // same field. The first clause quotes the value wrapped in
                                        // bg.bgz() and bg.bha(), and the second quotes the raw
                                        // value. The result closes with bg.Ќ(), the same text held
                                        // in closeBracket.
                                        condition = relation + bg.bgy() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.bgz() + subRule.Value + bg.bha()) + bg.bhb() + subRule.InternalName + bg.bhc() + TextUtilities.FilterQuoter.Quotes(subRule.Value) + bg.Ќ();
                                    }
                                    else if (subRule.Type == bg.alj())
                                    {
                                        DateTime date = DateTime.MinValue;
                                        // If TryParse fails, date becomes DateTime.MinValue and
                                        // the condition is still built with that date. Only the
                                        // date part is used, formatted with the invariant culture.
                                        DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out date);
                                        // date.Date drops the time of day. The invariant culture's
                                        // default format writes it as month/day/year with a
                                        // 00:00:00 time, between bg.bhd() and bg.ъ().
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.bhd() + date.Date.ToString(CultureInfo.InvariantCulture) + bg.ъ();
                                    }
                                    else if (subRule.Type == bg.alk() || subRule.Type == bg.avn())
                                    {
                                        // Values of these two types are appended without
                                        // FilterQuoter quoting, exactly as stored on the sub-rule.
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + subRule.Value;
                                    }
                                    else if (subRule.DisplayName.ToLower() == bg.ava() && subRule.Type == bg.з())
                                    {
                                        // For this field name and type, a value with no extension
                                        // gets bg.bhe() appended. Example: "report" gives -1 and
                                        // ".cfg" gives 0, so both are extended. "a.txt" gives 1
                                        // and is left as it is. The change is written back to
                                        // subRule.Value, so the rule object keeps it.
                                        int extensionIndex = subRule.Value.LastIndexOf('.');
                                        if (extensionIndex <= 0)
                                        {
                                            subRule.Value = subRule.Value + bg.bhe();
                                        }

                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                                    }
                                    else
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                                    }
                                    // If InternalRule already holds this exact condition, for
                                    // example from an earlier build over the same rule objects,
                                    // nothing is appended.
                                    if (rule.InternalRule.Contains(condition))
                                    {
                                        break;
                                    }
                                    else
                                    {
                                        // An InternalRule that originally equalled closeBracket
                                        // gets the bracket after the condition instead of before
                                        // it.
                                        if (string.Equals(ruleOperator, closeBracket))
                                        {
                                            rule.InternalRule += condition + closeBracket;
                                            break;
                                        }
                                        rule.InternalRule += condition;
                                        break;
                                    }
                                }
                                // This is reached only when nq rejected the field type. rulesValid
                                // is cleared and a message is added to hl and logged. hl is
                                // appended to here, but the missing-field branch below assigns hl
                                // outright and so replaces this text.
                                rulesValid = false;
                                hl += bg.bhf() + rule.SubRules.DisplayName + bg.bhg();
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhl(), bg.bhf() + rule.SubRules.DisplayName + bg.bhg());

                                break;
                            }

                        }
                        // On a SharePoint 2010 site a rule whose field cannot be found is treated
                        // as found. No missing-field message is logged and rulesValid is not cleared
                        // for it.
                        if (!fieldFound && currentList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2010)
                        {
                            fieldFound = true;
                        }
                        // Missing fields are counted across the whole call. The first one sets
                        // missingFields to its name, and later ones are joined on with bg.ы().
                        // Each time, hl is rebuilt from the full list, using bg.bhm() for one
                        // field and bg.bhi()/bg.bhn() for several. lj is also reset to the list
                        // URL, and the current hl is logged.
                        if (!fieldFound)
                        {
                            rulesValid = false;
                            missingCount++;
                            if (missingCount == 1)
                            {
                                missingFields = rule.SubRules.DisplayName;
                                hl = bg.bhm() + missingFields + bg.bhj();
                                lj = bg.bhk() + currentList.GetFullUrl() + bg.ο();
                            }
                            else
                            {
                                missingFields += bg.ы() + rule.SubRules.DisplayName;
                                hl = bg.bhi() + missingFields + bg.bhn();
                                lj = bg.bhk() + currentList.GetFullUrl() + bg.ο();
                            }
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhl(), hl);
                        }


                    }
                    // hf is reassigned after every rule, so if an exception ends the loop early,
                    // hf keeps the text joined so far.
                    builder.Append(rule.InternalRule + bg.Ұ());
                    hf = builder.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Any exception stops processing the remaining rules, clears rulesValid and logs
                // only the message text.
                rulesValid = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhl(), ex.Message);
            }
        }
        /// <summary>
        /// Does the same work as BuildCamlFilter but writes to hg and logs under bg.bhh(). It also has extra
        /// branches for the types bg.aoe() and bg.ali(). Like BuildCamlFilter, it starts each condition with
        /// relation, which carries the open bracket.
        /// </summary>
        private void BuildItemCamlFilter(List<ExportRules> rules)
        {
            // Only hg is reset here. hf from an earlier BuildCamlFilter run is left untouched.
            hg = "";
            int missingCount = 0;
            string missingFields = string.Empty;
            MetadataSubRules subRule;
            bool fieldFound = false;
            string condition = string.Empty;
            StringBuilder builder = new StringBuilder();
            char[] trimChars = new char[] { '(', ')' };
            string openBracket = bg.adl();
            string closeBracket = bg.Ќ();
            string modifiedByName = string.Empty;
            try
            {
                if (hw.appendCustomCamlQuery)
                {
                    oe();
                    hw.appendCustomCamlQuery = false;
                }
                List<ExportRules> whereRules = NIB2R(rules);
                rulesValid = true;
                foreach (ExportRules rule in whereRules)
                {
                    if (rule.SubRules != null)
                    {
                        // As in BuildCamlFilter, these names are redirected to the field found
                        // under bg.abi(). If that field is absent, the empty or earlier
                        // modifiedByName is used.
                        if (string.Equals(rule.SubRules.DisplayName, bg.bcg(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, bg.bgn(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, bg.bcg(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.InternalName, bg.abi(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()) != null)
                            {
                                modifiedByName = currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()).GetDisplayName();
                            }
                            rule.SubRules.DisplayName = modifiedByName;
                        }

                        fieldFound = false;
                        // The first field whose display name matches, ignoring case, decides the
                        // outcome. Every path through the match ends the scan with break.
                        foreach (RemoteSiteModel.RemoteListField field in currentList.GetListFields())
                        {

                            if (string.Equals(field.GetDisplayName(), rule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = true;

                                if (nq(field.GetFieldTypeName(), rule.SubRules.Type))
                                {
                                    subRule = rule.SubRules;
                                    subRule.DisplayName = field.GetDisplayName();
                                    subRule.InternalName = field.GetInternalName();

                                    string relation = subRule.Relation;
                                    // The untrimmed InternalRule is kept for the openBracket and
                                    // closeBracket tests, while the stored one loses leading '('
                                    // and ')' characters.
                                    string ruleOperator = rule.InternalRule;
                                    rule.InternalRule = rule.InternalRule.TrimStart(trimChars);
                                    if (string.Equals(ruleOperator, openBracket))
                                    {
                                        relation += openBracket;
                                    }
                                    if (subRule.Operator == bg.bgo() || subRule.Operator == bg.bgp())
                                    {
                                        condition = relation + bg.aog() + rule.SubRules.InternalName + bg.bgq() + rule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == bg.bgr())
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(subRule.Value + bg.adj());
                                    }
                                    else if (subRule.Operator == bg.bgt())
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + subRule.Value);
                                    }
                                    else if (subRule.Operator == bg.bgu())
                                    {
                                        // Unlike BuildCamlFilter, bg.bgd() is not in this list, so
                                        // a bgu rule of that type builds one clause from the whole
                                        // value.
                                        if (subRule.Type == bg.ª() || subRule.Type == bg.aob() || subRule.Type == bg.aaj() || subRule.Type == bg.aoc() || subRule.Type == bg.aod() || subRule.Type == bg.aoe() || subRule.Type == bg.bgv())
                                        {
                                            condition = string.Empty;
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition += relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + value + bg.adj()) + bg.bgw();
                                                    }
                                                }
                                            }
                                            // Removes any trailing run of 'a', 'n', 'd' and space
                                            // characters left after the last joined clause.
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            condition = relation + bg.aog() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.adj() + subRule.Value + bg.adj());
                                        }
                                    }
                                    else if (subRule.Operator == bg.bgx())
                                    {
                                        condition = relation + bg.bgy() + subRule.InternalName + bg.bgs() + TextUtilities.FilterQuoter.Quotes(bg.bgz() + subRule.Value + bg.bha()) + bg.bhb() + subRule.InternalName + bg.bhc() + TextUtilities.FilterQuoter.Quotes(subRule.Value) + bg.Ќ();
                                    }
                                    else if (subRule.Type == bg.alj())
                                    {
                                        DateTime date = DateTime.MinValue;
                                        // If parsing fails, date stays DateTime.MinValue and the
                                        // condition is still built from its date part.
                                        DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out date);
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.bhd() + date.Date.ToString(CultureInfo.InvariantCulture) + bg.ъ();
                                    }
                                    else if (subRule.Type == bg.alk() || subRule.Type == bg.avn())
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + subRule.Value;
                                    }
                                    else if (subRule.Type == bg.aoe())
                                    {
                                        // For bg.aoe() values containing bg.acq(), only the text
                                        // after the first occurrence's first character is kept.
                                        // The shortened value is written back onto the sub-rule.
                                        if (subRule.Value.Contains(bg.acq()))
                                        {
                                            subRule.Value = subRule.Value.Substring(subRule.Value.IndexOf(bg.acq()) + 1);

                                        }
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                                    }
                                    else if (subRule.Type == bg.ali())
                                    {
                                        // np reduces the value to one of two canonical forms. Any
                                        // unrecognised value becomes an empty string, and that is
                                        // what gets quoted into the condition.
                                        string mappedValue = np(subRule.Value);
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(mappedValue);
                                    }
                                    else if (subRule.DisplayName.ToLower() == bg.ava() && subRule.Type == bg.з())
                                    {
                                        // A value whose last '.' is missing or is its first
                                        // character gets bg.bhe() appended before quoting. For
                                        // example, "notes" is extended but "a.b" is not.
                                        int extensionIndex = subRule.Value.LastIndexOf('.');
                                        if (extensionIndex <= 0)
                                        {
                                            subRule.Value = subRule.Value + bg.bhe();
                                        }

                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                                    }
                                    else
                                    {
                                        condition = relation + bg.aog() + subRule.InternalName + bg.bgq() + subRule.Operator + bg.Ұ() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                                    }
                                    // Prevents the same condition from being appended twice when
                                    // the rule objects are built again.
                                    if (rule.InternalRule.Contains(condition))
                                    {
                                        break;
                                    }
                                    else
                                    {
                                        if (string.Equals(ruleOperator, closeBracket))
                                        {
                                            rule.InternalRule += condition + closeBracket;
                                            break;
                                        }
                                        rule.InternalRule += condition;
                                        break;
                                    }
                                }
                                // Reached only when nq rejected the field type. fieldFound stays
                                // true, so this field is not counted as missing as well.
                                rulesValid = false;
                                hl += bg.bhf() + rule.SubRules.DisplayName + bg.bhg();
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhh(), bg.bhf() + rule.SubRules.DisplayName + bg.bhg());
                                break;
                            }
                        }
                        // On a SharePoint 2010 site an unmatched field is treated as found, so it
                        // adds no missing-field message and does not clear rulesValid.
                        if (!fieldFound && currentList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2010)
                        {
                            fieldFound = true;
                        }
                        // hl is rebuilt from every missing name so far, joined with bg.ы(). It
                        // uses the same bg.bhi()/bg.bhj() wrapping for one field or many, and
                        // replaces any type-mismatch text added to hl earlier.
                        if (!fieldFound)
                        {
                            rulesValid = false;
                            missingCount++;
                            if (missingCount == 1)
                            {
                                missingFields = rule.SubRules.DisplayName;
                                
                                hl = bg.bhi()  + missingFields + bg.bhj();
                                lj = bg.bhk() + currentList.GetFullUrl() + bg.ο();
                            }
                            else
                            {
                                missingFields += bg.ы() + rule.SubRules.DisplayName; 
                                hl = bg.bhi() +  missingFields + bg.bhj();
                                lj = bg.bhk() + currentList.GetFullUrl() + bg.ο();
                            }
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhh(), hl);
                        }
                    }
                    // hg is reassigned after each rule, so text built before an exception survives
                    // in hg.
                    builder.Append(rule.InternalRule + bg.Ұ());
                    hg = builder.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // An exception ends the loop, clears rulesValid and logs the message under
                // bg.bhh().
                rulesValid = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bhh(), ex.Message);
            }
        }

        /// <summary>
        /// Maps a rule value to a canonical form. Three lowercase spellings give bg.bgk() and three
        /// others give bg.bgm(). Anything else gives an empty string. The input is lowered first,
        /// so the comparison ignores case.
        /// </summary>
        string np(string value)
        {
            string result = string.Empty;
            string lowerValue = value.ToLower();
            if (lowerValue == bg.bgj() || lowerValue == bg.bgk() || lowerValue == bg.aps())
            {
                result = bg.bgk();
            }
            else if (lowerValue == bg.bgl() || lowerValue == bg.bgm() || lowerValue == bg.aek())
            {
                result = bg.bgm();
            }
            return result;
        }
        /// <summary>
        /// Decides whether a list field of type fieldType can take a rule of type ruleType. Known
        /// rule types accept only their own type group: for example, a bg.alk() rule also accepts
        /// bg.avn() and bg.bgh() fields, and a bg.з() rule accepts bg.aal() fields. The bge/bgf and
        /// aos/bgg types, and any rule type not listed, match every field type.
        /// </summary>
        bool nq(string fieldType, string ruleType)
        {
            bool isMatch = false;
            try
            {
                if (ruleType == bg.aaj() || ruleType == bg.aod())
                {
                    if (fieldType == bg.aaj() || fieldType == bg.aod())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.ª() || ruleType == bg.aob())
                {
                    if (fieldType == bg.ª() || fieldType == bg.aob())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.alj())
                {
                    if (fieldType == bg.alj())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.alk() || ruleType == bg.avn())
                {
                    if (fieldType == bg.alk() || fieldType == bg.avn() || fieldType == bg.bgh())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.aoe() || ruleType == bg.bgd())
                {
                    if (fieldType == bg.aoe() || fieldType == bg.bgd())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.з())
                {
                    if (fieldType == bg.з() || fieldType == bg.aal())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.ali())
                {
                    if (fieldType == bg.ali())
                    {
                        isMatch = true;
                    }
                }
                else if (ruleType == bg.bge() || ruleType == bg.bgf())
                {
                    isMatch = true;
                }
                else if (ruleType == bg.aos() || ruleType == bg.bgg())
                {
                    isMatch = true;
                }
                else
                {
                    isMatch = true;
                }
            }
            catch (Exception ex)
            {
                // The only way to get false from an unlisted rule type is an exception, which is
                // logged under bg.bgi().
                isMatch = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bgi(), ex.Message);
            }
            return isMatch;
        }
        
        /// <summary>
        /// Deletes the previous qFzLeZ and empties RuleConditionTable without rebuilding the query text.
        /// </summary>
        void pXiaR()
        {
            // Setting qFzLeZ to null after Delete keeps a later call from deleting the same object
            // again.
            if (qFzLeZ != null)
            {
                qFzLeZ.Delete();
                qFzLeZ = null;
            }
            if (RuleConditionTable != null)
            {
                RuleConditionTable.Rows.Clear();
            }
        }

        /// <summary>
        /// Copies hg into hj and replaces each date placeholder with a condition based on source's
        /// previous export. qFzLeZ and RuleConditionTable are cleared first so no earlier result is mixed with
        /// the new one. hasDatePlaceholders is set when any placeholder was present.
        /// </summary>
        private void pXiaR(RemoteSiteModel.DocumentRecord source)
        {            
            // LEjUr is cleared first so a value found for an earlier source cannot end up in this
            // source's replacement.
            LEjUr = string.Empty;
            
            try
            {                
                hasDatePlaceholders = false;
                if (qFzLeZ != null)
                {
                    qFzLeZ.Delete();
                    qFzLeZ = null;
                }
                if (RuleConditionTable != null)
                {
                    RuleConditionTable.Rows.Clear();
                }               
                // The text comes from hg, so BuildItemCamlFilter must have run for this overload
                // to have anything to fill.
                hj = hg.ToString();
                if (hj.Contains(bg.bfv()))
                {
                    hasDatePlaceholders = true;
                    DateTime firstCutoff;
                    if (source.ObjectExists())
                    {
                        // The cutoff is one second after the source's modification time. A source
                        // that does not exist gives DateTime.MinValue instead. Either way the
                        // value is formatted with bg.auq(), and Replace changes every occurrence
                        // of the placeholder.
                        firstCutoff = source.GetTimeModified().AddSeconds(1);
                    }
                    else
                    {
                        firstCutoff = DateTime.MinValue;
                    }
                    hj = hj.Replace(bg.bfv(), bg.bfw() + firstCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hj.Contains(bg.bfo()))
                {
                    hasDatePlaceholders = true;
                    DataRow[] matchingRows = null;
                    string lastValue;

                    // ResetStatus is called on the source before ObjectExists is checked in this
                    // branch.
                    source.ResetStatus();
                    if (source.ObjectExists())
                    {
                        // The lookup in ho uses the source's quoted full URL. Only exactly one
                        // matching row is used: column 1 gives the value and column 3 goes to
                        // LEjUr. Zero or several rows fall back to DateTime.MinValue.
                        matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;

                            lastValue = rowValues[1].ToString();
                            LEjUr = rowValues[3].ToString();
                        }
                        else
                        {
                            // When the source exists but has no single matching row, LEjUr is set
                            // to bg.bct(), so the longer replacement form below is used.
                            // DateTime.MinValue.ToString() uses the current culture, not bg.auq().
                            lastValue = DateTime.MinValue.ToString();
                            LEjUr = bg.bct();
                        }
                    }
                    else
                    {
                        // For a source that does not exist, LEjUr stays empty, so the shorter form
                        // ending in bg.bfy() is used.
                        lastValue = DateTime.MinValue.ToString();
                    }
                    if (!string.IsNullOrEmpty(LEjUr))
                    {
                        hj = hj.Replace(bg.bfo(), bg.bfx() + lastValue + bg.bft() + LEjUr + bg.Ќ());
                    }
                    else
                    {
                        hj = hj.Replace(bg.bfo(), bg.bfx() + lastValue + bg.bfy());
                    }
                }
                if (hj.Contains(bg.bfq()))
                {
                    hasDatePlaceholders = true;
                    DateTime secondCutoff;
                    if (source.ObjectExists())
                    {
                        // Same scheme as the first placeholder, but based on the creation time:
                        // one second after it, or DateTime.MinValue when the source does not
                        // exist.
                        secondCutoff = source.GetTimeCreated().AddSeconds(1);
                    }
                    else
                    {
                        secondCutoff = DateTime.MinValue;
                    }
                    hj = hj.Replace(bg.bfq(), bg.bfz() + secondCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hj.Contains(bg.bga()))
                {
                    hasDatePlaceholders = true;
                    string lastValue;
                    if (source.ObjectExists())
                    {
                        // Only column 1 of the single matching row is used here. LEjUr is not read
                        // or changed by this placeholder.
                        DataRow[] matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;
                            lastValue = rowValues[1].ToString();
                        }
                        else
                        {
                            lastValue = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        lastValue = DateTime.MinValue.ToString();
                    }
                    hj = hj.Replace(bg.bga(), bg.bgb() + lastValue + bg.ъ());
                }

            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bgc(), ex.Message);
            }
        }

        /// <summary>
        /// Fills hg's placeholders into hj for an item source. It follows the document overload,
        /// but uses the bg.bfm() and bg.bfs() placeholders and the bg.bfn()/bg.bfr() prefixes. When
        /// no single row matches, there is no fallback value for LEjUr.
        /// </summary>
        private void pXiaR(RemoteSiteModel.ExportItem source)
        {
            LEjUr = string.Empty;
            try
            {
                hasDatePlaceholders = false;
                if (qFzLeZ != null)
                {
                    qFzLeZ.Delete();
                    qFzLeZ = null;
                }
                if (RuleConditionTable != null)
                {
                    RuleConditionTable.Rows.Clear();
                }
                hj = hg.ToString();
                if (hj.Contains(bg.bfm()))
                {
                    hasDatePlaceholders = true;
                    DateTime firstCutoff;
                    if (source.ObjectExists())
                    {
                        firstCutoff = source.GetTimeModified().AddSeconds(1);
                    }
                    else
                    {
                        firstCutoff = DateTime.MinValue;
                    }
                    hj = hj.Replace(bg.bfm(), bg.bfn() + firstCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hj.Contains(bg.bfo()))
                {
                    DataRow[] matchingRows = null;
                    hasDatePlaceholders = true;
                    string lastValue;

                    // ResetStatus runs before the existence check, as in the document overload.
                    source.ResetStatus();
                    if (source.ObjectExists())
                    {
                        matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;

                            lastValue = rowValues[1].ToString();
                            // LEjUr is filled only from column 3 of a single matching row. It
                            // stays empty otherwise, since this overload has no fallback for it.
                            LEjUr = rowValues[3].ToString();
                        }
                        else
                        {
                            lastValue = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        lastValue = DateTime.MinValue.ToString();
                    }
                    if (!string.IsNullOrEmpty(LEjUr))
                    {
                        // With LEjUr set, the replacement ends with LEjUr itself. Without it, the
                        // replacement ends with bg.ъ().
                        hj = hj.Replace(bg.bfo(), bg.bfn() + lastValue + bg.bft() + LEjUr);
                    }
                    else
                    {
                        hj = hj.Replace(bg.bfo(), bg.bfn() + lastValue + bg.ъ());
                    }
                }
                if (hj.Contains(bg.bfq()))
                {
                    hasDatePlaceholders = true;
                    DateTime secondCutoff;
                    if (source.ObjectExists())
                    {
                        // The creation-time cutoff is one second after the source was created, or
                        // DateTime.MinValue when it does not exist.
                        secondCutoff = source.GetTimeCreated().AddSeconds(1);
                    }
                    else
                    {
                        secondCutoff = DateTime.MinValue;
                    }
                    hj = hj.Replace(bg.bfq(), bg.bfr() + secondCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hj.Contains(bg.bfs()))
                {
                    hasDatePlaceholders = true;

                    if (source.ObjectExists())
                    {
                        // Each path writes its own replacement. Only the single-row case uses a
                        // stored value, and the others use DateTime.MinValue in current-culture
                        // format.
                        DataRow[] matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;
                            string lastValue = rowValues[1].ToString();
                            hj = hj.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                        }
                        else
                        {
                            string lastValue = DateTime.MinValue.ToString();
                            hj = hj.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                        }
                    }
                    else
                    {
                        string lastValue = DateTime.MinValue.ToString();
                        hj = hj.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                    }
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bfu(), ex.Message);
            }
        }

        /// <summary>
        /// Fills the placeholders in hf, which BuildCamlFilter builds, and writes the result into hk. It does
        /// not touch LEjUr and adds no extra column-3 value.
        /// </summary>
        private void pXiaR(RemoteSiteModel.LibraryFolder source)
        {
            
            // Exceptions are logged under bg.brj(), and hk keeps whatever replacements were made
            // before the failure.
            try
            {
                hasDatePlaceholders = false;
                if (qFzLeZ != null)
                {
                    qFzLeZ.Delete();
                    qFzLeZ = null;
                }
                if (RuleConditionTable != null)
                {
                    RuleConditionTable.Rows.Clear();
                }
                // hk starts from hf, so BuildCamlFilter must have run before this overload.
                hk = hf.ToString();
                if (hk.Contains(bg.bfm()))
                {
                    hasDatePlaceholders = true;
                    DateTime firstCutoff;
                    if (source.ObjectExists())
                    {
                        // The cutoff is one second after the folder's modification time, formatted
                        // with bg.auq(). A folder that does not exist gives DateTime.MinValue.
                        firstCutoff = source.GetTimeModified().AddSeconds(1);
                    }
                    else
                    {
                        firstCutoff = DateTime.MinValue;
                    }
                    hk = hk.Replace(bg.bfm(), bg.bfn() + firstCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hk.Contains(bg.bfo()))
                {
                    hasDatePlaceholders = true;
                    DataRow[] matchingRows = null;
                    string lastValue;

                    // Only column 1 of a single matching row in ho is used. Zero or several rows,
                    // or a folder that does not exist, give DateTime.MinValue.
                    source.ResetStatus();
                    if (source.ObjectExists())
                    {
                        matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;

                            lastValue = rowValues[1].ToString();
                        }
                        else
                        {
                            lastValue = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        lastValue = DateTime.MinValue.ToString();
                    }
                    hk = hk.Replace(bg.bfo(), bg.bfn() + lastValue + bg.ъ());
                }
                if (hk.Contains(bg.bfq()))
                {
                    hasDatePlaceholders = true;
                    DateTime secondCutoff;
                    if (source.ObjectExists())
                    {
                        // The cutoff is one second after the folder's creation time, or
                        // DateTime.MinValue when it does not exist.
                        secondCutoff = source.GetTimeCreated().AddSeconds(1);
                    }
                    else
                    {
                        secondCutoff = DateTime.MinValue;
                    }
                    hk = hk.Replace(bg.bfq(), bg.bfr() + secondCutoff.ToString(bg.auq()) + bg.ъ());
                }
                if (hk.Contains(bg.bfs()))
                {
                    hasDatePlaceholders = true;
                    if (source.ObjectExists())
                    {
                        // The same single-row lookup as above. Every path replaces the bg.bfs()
                        // placeholder with bg.bfr(), the value and bg.ъ().
                        DataRow[] matchingRows = ho.Select(bg.bfp() + TextUtilities.FilterQuoter.Quotes(source.GetFullUrl()));
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            object[] rowValues = matchingRows[0].ItemArray;
                            string lastValue = rowValues[1].ToString();
                            hk = hk.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                        }
                        else
                        {
                            string lastValue = DateTime.MinValue.ToString();
                            hk = hk.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                        }
                    }
                    else
                    {
                        string lastValue = DateTime.MinValue.ToString();
                        hk = hk.Replace(bg.bfs(), bg.bfr() + lastValue + bg.ъ());
                    }
                }
                
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.brj(), ex.Message);
            }
        }

        
    }
}
