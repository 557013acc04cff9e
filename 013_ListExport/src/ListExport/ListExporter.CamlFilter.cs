/*
 * Turns export rules into filter text and a typed condition table for the current list.
 * AddExportColumns adds one RuleConditionTable column for each export field found among the list's
 * columns. BuildCamlFilter and BuildItemCamlFilter walk the expanded rules and match each rule to
 * a list column by display name. They check the types with IsTypeCompatible, append a condition to
 * the rule's InternalRule in place, and join all rules into camlFilterText or itemCamlFilter.
 * Because BuildCamlFilter also empties itemCamlFilter, BuildItemCamlFilter has to run after it for
 * its result to survive. ResolveDateTokens and ResolveDateTokensAlt then copy itemCamlFilter into
 * resolvedCamlFilter for one record or item and fill in its placeholders.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Diagnostics;
using RemoteSiteModel;

namespace ListExport
{
	public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
	{
		/// <summary>
		/// Adds one typed column to RuleConditionTable for each list column whose display name matches an export
		/// field. Date columns become DateTime, the two numeric kinds become double, and everything
		/// else becomes string. A column already present, or one with the excluded internal name,
		/// is skipped.
		/// </summary>
		private void AddExportColumns()
		{
			// Any exception is only logged, so columns added before the failure stay in the table.
			try
			{
				// With no table there is nothing to extend, and the method does nothing.
				if (RuleConditionTable != null)
				{
					foreach (FieldNameCollection field in this.taskSettings.FieldNameCollection)
					{
						// Export fields whose display name matches one of these five names
						// case-insensitively are renamed to the current display name of the list
						// column found by a fixed internal name or title. The rename writes into
						// taskSettings, so later callers see the new name.
						if (string.Equals(field.DisplayName, StringTable.И(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.DisplayName, StringTable.ReadStringAt34404Len46(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.DisplayName, StringTable.ReadText2082(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.DisplayName, StringTable.ReadText2092(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.DisplayName, StringTable.ReadText2102(), StringComparison.InvariantCultureIgnoreCase))
						{
							if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()) != null)
							{
								field.DisplayName = this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()).GetDisplayName();
							}
						}
						// Each list column is compared with the field, so one field adds at most
						// one column per matching list column that is not already present.
						foreach (object obj in ((System.Collections.CollectionBase)this.currentList.GetListFields()))
						{
							ColumnDefinition column = (ColumnDefinition)obj;
							// The match is case-insensitive on display name. The table column is
							// keyed by internal name, so a second field that resolves to the same
							// internal name is skipped by the Contains check.
							if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && column.GetInternalName() != StringTable.ReadStringAt5800Len22() && !this.RuleConditionTable.Columns.Contains(column.GetInternalName()))
							{
								// Date columns get DateTime and the two numeric kinds get double.
								// Every other field type falls through to string.
								if (column.GetFieldTypeName() == StringTable.Ү())
								{
									this.RuleConditionTable.Columns.Add(new DataColumn(column.GetInternalName(), typeof(DateTime)));
								}
								else if (column.GetFieldTypeName() == StringTable.ҳ())
								{
									this.RuleConditionTable.Columns.Add(new DataColumn(column.GetInternalName(), typeof(double)));
								}
								else if (column.GetFieldTypeName() == StringTable.ReadText0382())
								{
									this.RuleConditionTable.Columns.Add(new DataColumn(column.GetInternalName(), typeof(double)));
								}
								else
								{
									this.RuleConditionTable.Columns.Add(new DataColumn(column.GetInternalName(), typeof(string)));
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2112(), ex.Message);
			}
		}

		/// <summary>
		/// Builds the filter text in camlFilterText from the rules, appending each matched condition to its
		/// rule's text in place. Type mismatches and missing columns are recorded in ruleErrorMessage and eg, and
		/// rulesValid is cleared when either occurs.
		/// </summary>
		private void BuildCamlFilter(List<ExportRules> rules)
		{
			// Both filter fields are emptied here, so a prior itemCamlFilter is lost whenever this
			// method runs.
			this.itemCamlFilter = "";
			this.camlFilterText = "";
			int missingCount = 0;
			string condition = string.Empty;
			string missingFields = string.Empty;
			MetadataSubRules subRules = null;
			bool found = false;
			StringBuilder stringBuilder = new StringBuilder();
			// Only leading parentheses are stripped from InternalRule, before the condition is
			// appended.
			char[] trimChars = new char[]
			{
				'(',
				')'
			};
			// openingToken and closingToken are compared with the untrimmed InternalRule to decide
			// whether the condition is wrapped.
			string openingToken = StringTable.ReadText164();
			string closingToken = StringTable.ά();
			// titleName is declared outside the loop, so if the lookup below finds no column it
			// keeps the value set for an earlier rule, or the empty string.
			string titleName = string.Empty;
			try
			{
				// The default metadata rules are added at most once: clearing the setting stops
				// the next build, including BuildItemCamlFilter, from adding them again.
				if (this.taskSettings.appendCustomCamlQuery)
				{
					this.AddDefaultMetadataRules();
					this.taskSettings.appendCustomCamlQuery = false;
				}
				// The loop runs over the list ExpandMultiValueRules returns. The rule objects in
				// it are changed in place below.
				List<ExportRules> expandedRules = this.ExpandMultiValueRules(rules);
				// rulesValid starts true on every build and is cleared only by a type mismatch or
				// a missing column below.
				this.rulesValid = true;
				using (List<ExportRules>.Enumerator enumerator = expandedRules.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ExportRules rule = enumerator.Current;
						// A rule without SubRules adds no condition, but its InternalRule is still
						// appended to the filter text at the end of the loop.
						if (rule.SubRules != null)
						{
							// A rule that names one of these fixed columns, by display name or by
							// internal name, is pointed at the display name the list currently
							// uses for that column.
							if (string.Equals(rule.SubRules.DisplayName, StringTable.И(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, StringTable.ReadStringAt34404Len46(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, StringTable.И(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.InternalName, StringTable.ReadStringAt16732Len18(), StringComparison.InvariantCultureIgnoreCase))
							{
								if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()) != null)
								{
									titleName = this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()).GetDisplayName();
								}
								rule.SubRules.DisplayName = titleName;
							}
							// found records whether any list column matched this rule, and the
							// missing-column handling below relies on it.
							found = false;
							foreach (object obj in ((System.Collections.CollectionBase)this.currentList.GetListFields()))
							{
								ColumnDefinition column = (ColumnDefinition)obj;
								// Only the first column whose display name matches
								// case-insensitively is used. Every path inside this block ends
								// with break.
								if (string.Equals(column.GetDisplayName(), rule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
								{
									found = true;
									// The rule's declared type must fit the column's field type,
									// and a mismatch goes to the else branch below.
									if (this.IsTypeCompatible(column.GetFieldTypeName(), rule.SubRules.Type))
									{
										subRules = rule.SubRules;
										subRules.DisplayName = column.GetDisplayName();
										subRules.InternalName = column.GetInternalName();
										// The rule's display and internal names now come from the
										// matched column, so the condition uses the column's real
										// internal name.
										string relation = subRules.Relation;
										string originalRule = rule.InternalRule;
										// originalRule keeps the untrimmed text so the exact-token
										// checks below still see the parentheses.
										rule.InternalRule = rule.InternalRule.TrimStart(trimChars);
										// When the rule text was exactly the opening token, the
										// token moves into the condition right after the relation.
										if (string.Equals(originalRule, openingToken))
										{
											relation += openingToken;
										}
										// These two operators take no value, so the condition ends
										// at the operator.
										if (subRules.Operator == StringTable.а() || subRules.Operator == StringTable.б())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												rule.SubRules.InternalName,
												StringTable.ReadText1872(),
												rule.SubRules.Operator
											});
										}
										else if (subRules.Operator == StringTable.ReadText1882())
										{
											// For this operator ұ() is appended after the value
											// before quoting. The next operator puts it before the
											// value instead.
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value + StringTable.ұ())
											});
										}
										else if (subRules.Operator == StringTable.ReadText1902())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + subRules.Value)
											});
										}
										else if (subRules.Operator == StringTable.ё())
										{
											// For these field types a multi-value entry is split
											// on ';' and one condition is built per part. Any
											// other type gets a single condition with ұ() on both
											// sides of the value.
											if (subRules.Type == StringTable.ReadStringAt5960Len12() || subRules.Type == StringTable.ReadText128() || subRules.Type == StringTable.ReadStringAt5944Len12() || subRules.Type == StringTable.ReadText298() || subRules.Type == StringTable.ReadText129() || subRules.Type == StringTable.Ұ() || subRules.Type == StringTable.ReadText1912() || subRules.Type == StringTable.ReadText130())
											{
												condition = string.Empty;
												string[] array = subRules.Value.Split(new char[]
												{
													';'
												});
												if (array.Length > 0)
												{
													foreach (string part in array)
													{
														// Empty parts are skipped. For example, Value "a;;b"
														// yields two conditions, for "a" and "b", each
														// followed by г().
														if (!string.IsNullOrEmpty(part))
														{
															condition += string.Concat(new string[]
															{
																relation,
																StringTable.о(),
																subRules.InternalName,
																StringTable.ReadText1892(),
																CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + part + StringTable.ұ()),
																StringTable.г()
															});
														}
													}
												}
												// Strips any trailing run of the characters a, n, d
												// and space from the joined conditions. If every
												// part was empty, the condition stays empty.
												condition = condition.TrimEnd(new char[]
												{
													'a',
													'n',
													'd',
													' '
												});
											}
											else
											{
												condition = string.Concat(new string[]
												{
													relation,
													StringTable.о(),
													subRules.InternalName,
													StringTable.ReadText1892(),
													CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + subRules.Value + StringTable.ұ())
												});
											}
										}
										else if (subRules.Operator == StringTable.я())
										{
											// This operator uses ReadText1922 instead of о() and
											// wraps the value between ReadText1932 and
											// ReadText1942.
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.ReadText1922(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(StringTable.ReadText1932() + subRules.Value + StringTable.ReadText1942())
											});
										}
										else if (subRules.Type == StringTable.Ү())
										{
											DateTime parsedDate = DateTime.MinValue;
											// A failed parse leaves DateTime.MinValue. Only the
											// date part is used, formatted with the invariant
											// culture.
											DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate);
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ReadText1972(),
												parsedDate.Date.ToString(CultureInfo.InvariantCulture),
												StringTable.Ф()
											});
										}
										else if (subRules.Type == StringTable.ҳ() || subRules.Type == StringTable.ReadText0382())
										{
											// Numeric types insert the value without quoting.
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												subRules.Value
											});
										}
										else if (subRules.DisplayName.ToLower() == StringTable.ReadText0272() && subRules.Type == StringTable.ReadStringAt9142Len8())
										{
											// The value is extended when it has no '.', or only
											// one at the very start. For example, "report" gives
											// -1 and ".cfg" gives 0, so both get ReadText1982
											// appended, while "a.b" gives 1 and stays as is. The
											// change is written back to the rule.
											int dotIndex = subRules.Value.LastIndexOf('.');
											if (dotIndex <= 0)
											{
												// The change is written back into subRules.Value, so
												// it is kept on the rule object.
												subRules.Value += StringTable.ReadText1982();
											}
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value)
											});
										}
										else
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value)
											});
										}
										// Because rules are changed in place, this check stops a
										// repeated build over the same rule objects from appending
										// the same condition twice.
										if (rule.InternalRule.Contains(condition))
										{
											break;
										}
										// When the rule text was exactly the closing token, the
										// condition goes before that token.
										if (string.Equals(originalRule, closingToken))
										{
											rule.InternalRule = rule.InternalRule + condition + closingToken;
											break;
										}
										// In every other case the condition is simply appended to
										// the trimmed rule text.
										ExportRules exportRules = rule;
										exportRules.InternalRule += condition;
										break;
									}
									else
									{
										// Type-mismatch messages are added to whatever
										// ruleErrorMessage already holds, one per rule.
										this.rulesValid = false;
										this.ruleErrorMessage = this.ruleErrorMessage + StringTable.ReadText1992() + rule.SubRules.DisplayName + StringTable.ReadText2002();
										LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2052(), StringTable.ReadText1992() + rule.SubRules.DisplayName + StringTable.ReadText2002());
										break;
									}
								}
							}
							// On a SharePoint 2010 server, a rule whose column is not found is not
							// reported as missing. It adds no condition, and rulesValid stays
							// unchanged.
							if (!found && this.currentList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2010)
							{
								found = true;
							}
							// rulesValid ends false if any rule names a column that is missing or has
							// a mismatched type. ruleErrorMessage holds the message built so far: the first
							// missing field starts it, and later ones rebuild it with the growing
							// list joined by the separator.
							if (!found)
							{
								this.rulesValid = false;
								missingCount++;
								if (missingCount == 1)
								{
									missingFields = rule.SubRules.DisplayName;
									this.ruleErrorMessage = StringTable.ReadText2062() + missingFields + StringTable.ReadText2032();
									this.eg = StringTable.ReadText2042() + this.currentList.GetFullUrl() + StringTable.ю();
								}
								else
								{
									missingFields = missingFields + StringTable.Ч() + rule.SubRules.DisplayName;
									this.ruleErrorMessage = StringTable.ReadText2022() + missingFields + StringTable.ReadText2072();
									this.eg = StringTable.ReadText2042() + this.currentList.GetFullUrl() + StringTable.ю();
								}
								LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2052(), this.ruleErrorMessage);
							}
						}
						// Each rule's text, with or without a new condition, is joined with ж().
						// The trimmed result is stored after every rule, so a later exception
						// leaves the filter as built so far.
						stringBuilder.Append(rule.InternalRule + StringTable.ж());
						this.camlFilterText = stringBuilder.ToString().Trim();
					}
				}
			}
			catch (Exception ex)
			{
				// Errors are only logged. camlFilterText keeps whatever was joined before the
				// failure, and rulesValid keeps its current value.
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2052(), ex.Message);
			}
		}

		/// <summary>
		/// Builds the item rules' filter into itemCamlFilter. The flow is the same as BuildCamlFilter,
		/// with extra handling for some column types.
		/// </summary>
		private void BuildItemCamlFilter(List<ExportRules> rules)
		{
			// Only itemCamlFilter is reset here, so camlFilterText from BuildCamlFilter is kept.
			this.itemCamlFilter = "";
			int missingCount = 0;
			string missingFields = string.Empty;
			MetadataSubRules subRules = null;
			bool found = false;
			string condition = string.Empty;
			StringBuilder stringBuilder = new StringBuilder();
			char[] trimChars = new char[]
			{
				'(',
				')'
			};
			string openingToken = StringTable.ReadText164();
			string closingToken = StringTable.ά();
			string titleName = string.Empty;
			try
			{
				// If BuildCamlFilter already ran, this flag is false and the default rules are not
				// added a second time.
				if (this.taskSettings.appendCustomCamlQuery)
				{
					this.AddDefaultMetadataRules();
					this.taskSettings.appendCustomCamlQuery = false;
				}
				List<ExportRules> expandedRules = this.ExpandMultiValueRules(rules);
				this.rulesValid = true;
				using (List<ExportRules>.Enumerator enumerator = expandedRules.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ExportRules rule = enumerator.Current;
						if (rule.SubRules != null)
						{
							if (string.Equals(rule.SubRules.DisplayName, StringTable.И(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, StringTable.ReadStringAt34404Len46(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.DisplayName, StringTable.И(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(rule.SubRules.InternalName, StringTable.ReadStringAt16732Len18(), StringComparison.InvariantCultureIgnoreCase))
							{
								if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()) != null)
								{
									titleName = this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()).GetDisplayName();
								}
								rule.SubRules.DisplayName = titleName;
							}
							found = false;
							foreach (object obj in ((System.Collections.CollectionBase)this.currentList.GetListFields()))
							{
								ColumnDefinition column = (ColumnDefinition)obj;
								if (string.Equals(column.GetDisplayName(), rule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
								{
									found = true;
									if (this.IsTypeCompatible(column.GetFieldTypeName(), rule.SubRules.Type))
									{
										subRules = rule.SubRules;
										subRules.DisplayName = column.GetDisplayName();
										subRules.InternalName = column.GetInternalName();
										string relation = subRules.Relation;
										string originalRule = rule.InternalRule;
										rule.InternalRule = rule.InternalRule.TrimStart(trimChars);
										if (string.Equals(originalRule, openingToken))
										{
											relation += openingToken;
										}
										if (subRules.Operator == StringTable.а() || subRules.Operator == StringTable.б())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												rule.SubRules.InternalName,
												StringTable.ReadText1872(),
												rule.SubRules.Operator
											});
										}
										else if (subRules.Operator == StringTable.ReadText1882())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value + StringTable.ұ())
											});
										}
										else if (subRules.Operator == StringTable.ReadText1902())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + subRules.Value)
											});
										}
										else if (subRules.Operator == StringTable.ё())
										{
											// Unlike BuildCamlFilter, this type list leaves out
											// ReadText130, so that type gets the single wrapped
											// condition.
											if (subRules.Type == StringTable.ReadStringAt5960Len12() || subRules.Type == StringTable.ReadText128() || subRules.Type == StringTable.ReadStringAt5944Len12() || subRules.Type == StringTable.ReadText298() || subRules.Type == StringTable.ReadText129() || subRules.Type == StringTable.Ұ() || subRules.Type == StringTable.ReadText1912())
											{
												condition = string.Empty;
												string[] array = subRules.Value.Split(new char[]
												{
													';'
												});
												if (array.Length > 0)
												{
													foreach (string part in array)
													{
														if (!string.IsNullOrEmpty(part))
														{
															condition += string.Concat(new string[]
															{
																relation,
																StringTable.о(),
																subRules.InternalName,
																StringTable.ReadText1892(),
																CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + part + StringTable.ұ()),
																StringTable.г()
															});
														}
													}
												}
												condition = condition.TrimEnd(new char[]
												{
													'a',
													'n',
													'd',
													' '
												});
											}
											else
											{
												condition = string.Concat(new string[]
												{
													relation,
													StringTable.о(),
													subRules.InternalName,
													StringTable.ReadText1892(),
													CryptoHelper.FilterFormatter.Quotes(StringTable.ұ() + subRules.Value + StringTable.ұ())
												});
											}
										}
										else if (subRules.Operator == StringTable.я())
										{
											// This operator adds a second clause on the same
											// internal name with the plain quoted value, then
											// closes with ά(), the same string as closingToken.
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.ReadText1922(),
												subRules.InternalName,
												StringTable.ReadText1892(),
												CryptoHelper.FilterFormatter.Quotes(StringTable.ReadText1932() + subRules.Value + StringTable.ReadText1942()),
												StringTable.ReadText1952(),
												subRules.InternalName,
												StringTable.ReadText1962(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value),
												StringTable.ά()
											});
										}
										else if (subRules.Type == StringTable.Ү())
										{
											DateTime parsedDate = DateTime.MinValue;
											DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate);
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ReadText1972(),
												parsedDate.Date.ToString(CultureInfo.InvariantCulture),
												StringTable.Ф()
											});
										}
										else if (subRules.Type == StringTable.ҳ() || subRules.Type == StringTable.ReadText0382())
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												subRules.Value
											});
										}
										else if (subRules.Type == StringTable.Ұ())
										{
											// The value is cut so that it keeps only the text
											// starting one character after the first occurrence of
											// π(). The shortened value is written back to the
											// rule.
											if (subRules.Value.Contains(StringTable.π()))
											{
												subRules.Value = subRules.Value.Substring(subRules.Value.IndexOf(StringTable.π()) + 1);
											}
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value)
											});
										}
										else if (subRules.Type == StringTable.ү())
										{
											// A value that NormalizeFlag does not recognise
											// becomes an empty quoted string.
											string flagValue = this.NormalizeFlag(subRules.Value);
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(flagValue)
											});
										}
										else if (subRules.DisplayName.ToLower() == StringTable.ReadText0272() && subRules.Type == StringTable.ReadStringAt9142Len8())
										{
											int dotIndex = subRules.Value.LastIndexOf('.');
											if (dotIndex <= 0)
											{
												subRules.Value += StringTable.ReadText1982();
											}
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value)
											});
										}
										else
										{
											condition = string.Concat(new string[]
											{
												relation,
												StringTable.о(),
												subRules.InternalName,
												StringTable.ReadText1872(),
												subRules.Operator,
												StringTable.ж(),
												CryptoHelper.FilterFormatter.Quotes(subRules.Value)
											});
										}
										if (rule.InternalRule.Contains(condition))
										{
											break;
										}
										if (string.Equals(originalRule, closingToken))
										{
											rule.InternalRule = rule.InternalRule + condition + closingToken;
											break;
										}
										ExportRules exportRules = rule;
										exportRules.InternalRule += condition;
										break;
									}
									else
									{
										this.rulesValid = false;
										this.ruleErrorMessage = this.ruleErrorMessage + StringTable.ReadText1992() + rule.SubRules.DisplayName + StringTable.ReadText2002();
										LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2012(), StringTable.ReadText1992() + rule.SubRules.DisplayName + StringTable.ReadText2002());
										break;
									}
								}
							}
							if (!found && this.currentList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2010)
							{
								found = true;
							}
							if (!found)
							{
								this.rulesValid = false;
								missingCount++;
								if (missingCount == 1)
								{
									missingFields = rule.SubRules.DisplayName;
									this.ruleErrorMessage = StringTable.ReadText2022() + missingFields + StringTable.ReadText2032();
									this.eg = StringTable.ReadText2042() + this.currentList.GetFullUrl() + StringTable.ю();
								}
								else
								{
									missingFields = missingFields + StringTable.Ч() + rule.SubRules.DisplayName;
									// Unlike BuildCamlFilter, both the first and later missing
									// fields use the same message prefix and suffix.
									this.ruleErrorMessage = StringTable.ReadText2022() + missingFields + StringTable.ReadText2032();
									this.eg = StringTable.ReadText2042() + this.currentList.GetFullUrl() + StringTable.ю();
								}
								LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2012(), this.ruleErrorMessage);
							}
						}
						stringBuilder.Append(rule.InternalRule + StringTable.ж());
						this.itemCamlFilter = stringBuilder.ToString().Trim();
					}
				}
			}
			catch (Exception ex)
			{
				// Only logged, so itemCamlFilter keeps the rules joined before the failure.
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText2012(), ex.Message);
			}
		}

		private string NormalizeFlag(string flagText)
		{
			// Input outside the six recognised lower-case spellings returns the empty string.
			string result = string.Empty;
			string lower = flagText.ToLower();
			// Three accepted spellings map to ReadStringAt20358Len6, and the next three map to
			// ReadStringAt194Len4.
			if (lower == StringTable.ReadText1852() || lower == StringTable.ReadStringAt20358Len6() || lower == StringTable.Қ())
			{
				result = StringTable.ReadStringAt20358Len6();
			}
			else if (lower == StringTable.ReadText1862() || lower == StringTable.ReadStringAt194Len4() || lower == StringTable.ң())
			{
				result = StringTable.ReadStringAt194Len4();
			}
			return result;
		}

		private bool IsTypeCompatible(string columnType, string ruleType)
		{
			// flag stays false unless a case below sets it, and any exception forces it to false.
			bool flag = false;
			try
			{
				string text;
				if ((text = ruleType) != null)
				{
					// The shared map is built lazily the first time it is needed, then reused by
					// later calls.
					if (LookupTables.PrimaryIndexMap == null)
					{
						LookupTables.PrimaryIndexMap = new Dictionary<string, int>(15)
						{
							{
								StringTable.ReadStringAt5944Len12(),
								0
							},
							{
								StringTable.ReadText129(),
								1
							},
							{
								StringTable.ReadStringAt5960Len12(),
								2
							},
							{
								StringTable.ReadText128(),
								3
							},
							{
								StringTable.Ү(),
								4
							},
							{
								StringTable.ҳ(),
								5
							},
							{
								StringTable.ReadText0382(),
								6
							},
							{
								StringTable.Ұ(),
								7
							},
							{
								StringTable.ReadText130(),
								8
							},
							{
								StringTable.ReadStringAt9142Len8(),
								9
							},
							{
								StringTable.ү(),
								10
							},
							{
								StringTable.ReadText132(),
								11
							},
							{
								StringTable.ReadText1822(),
								12
							},
							{
								StringTable.ReadText307(),
								13
							},
							{
								StringTable.ReadText169(),
								14
							}
						};
					}
					int num;
					// Rule types that are not in the map are treated as compatible, as is a null
					// rule type.
					if (LookupTables.PrimaryIndexMap.TryGetValue(text, out num))
					{
						switch (num)
						{
						// Each pair of keys shares one case, so both rule types accept the same
						// two column types.
						case 0:
						case 1:
							flag = (columnType == StringTable.ReadStringAt5944Len12() || columnType == StringTable.ReadText129());
							break;
						case 2:
						case 3:
							flag = (columnType == StringTable.ReadStringAt5960Len12() || columnType == StringTable.ReadText128());
							break;
						case 4:
							flag = (columnType == StringTable.Ү());
							break;
						case 5:
						case 6:
							// Both numeric rule types also accept a third column type,
							// ReadText1832. For example, rule type ҳ() is compatible with columns
							// of type ҳ(), ReadText0382 or ReadText1832.
							flag = (columnType == StringTable.ҳ() || columnType == StringTable.ReadText0382() || columnType == StringTable.ReadText1832());
							break;
						case 7:
						case 8:
							flag = (columnType == StringTable.Ұ() || columnType == StringTable.ReadText130());
							break;
						case 9:
							flag = (columnType == StringTable.ReadStringAt9142Len8() || columnType == StringTable.ReadStringAt43936Len8());
							break;
						case 10:
							flag = (columnType == StringTable.ү());
							break;
						case 11:
						case 12:
							// These rule types match any column type.
							flag = true;
							break;
						case 13:
						case 14:
							flag = true;
							break;
						}
					}
					else
					{
						flag = true;
					}
				}
				else
				{
					flag = true;
				}
			}
			catch (Exception ex)
			{
				flag = false;
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText1842(), ex.Message);
			}
			return flag;
		}

		private void ClearResults()
		{
			// qFzLeZ has Delete called on it and the reference is dropped. Only the rows of
			// RuleConditionTable are cleared, so the columns from AddExportColumns stay.
			if (this.qFzLeZ != null)
			{
				this.qFzLeZ.Delete();
				this.qFzLeZ = null;
			}
			if (this.RuleConditionTable != null)
			{
				this.RuleConditionTable.Rows.Clear();
			}
		}

		/// <summary>
		/// Copies itemCamlFilter into resolvedCamlFilter and replaces each date placeholder with a bound taken from the record.
		/// hasDatePlaceholders is set if any placeholder was found.
		/// </summary>
		private void ResolveDateTokens(DocumentRecord record)
		{
			// LEjUr is cleared first, so it stays empty unless the lookup below fills it.
			this.LEjUr = string.Empty;
			try
			{
				// hasDatePlaceholders starts false and is set by each placeholder that is found.
				this.hasDatePlaceholders = false;
				if (this.qFzLeZ != null)
				{
					this.qFzLeZ.Delete();
					this.qFzLeZ = null;
				}
				if (this.RuleConditionTable != null)
				{
					this.RuleConditionTable.Rows.Clear();
				}
				// The placeholders are filled in a copy, so itemCamlFilter stays reusable for the
				// next record.
				this.resolvedCamlFilter = this.itemCamlFilter.ToString();
				// Each placeholder is checked and replaced in turn, and every occurrence of it is
				// replaced.
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1742()))
				{
					this.hasDatePlaceholders = true;
					DateTime value;
					if (record.ObjectExists())
					{
						// One second is added to the modified time. For example, 10:00:00 becomes
						// 10:00:01, formatted with Җ(). A record that does not exist uses
						// DateTime.MinValue.
						value = record.GetTimeModified().AddSeconds(1.0);
					}
					else
					{
						value = DateTime.MinValue;
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1742(), StringTable.ReadText1752() + value.ToString(StringTable.Җ()) + StringTable.Ф());
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1662()))
				{
					this.hasDatePlaceholders = true;
					DataRow[] array = null;
					// The record's status is reset before ObjectExists is checked.
					record.ResetStatus();
					string value;
					if (record.ObjectExists())
					{
						// Exactly one row must come back from gw.Select, using a filter built from
						// the quoted full URL. Its item-array entries 1 and 3 supply the value and
						// LEjUr.
						array = this.gw.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Quotes(record.GetFullUrl()));
						if (array != null && array.Length == 1)
						{
							object[] itemArray = array[0].ItemArray;
							value = itemArray[1].ToString();
							this.LEjUr = itemArray[3].ToString();
						}
						else
						{
							// With no single match, the value is DateTime.MinValue as text and
							// LEjUr takes a fixed fallback string.
							DateTime minValue = DateTime.MinValue;
							value = minValue.ToString();
							this.LEjUr = StringTable.ReadText293();
						}
					}
					else
					{
						DateTime minValue2 = DateTime.MinValue;
						value = minValue2.ToString();
					}
					// The replacement text depends on LEjUr. A record that does not exist leaves
					// it empty, so the shorter form is used.
					if (!string.IsNullOrEmpty(this.LEjUr))
					{
						this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1662(), StringTable.ReadText1762() + value + StringTable.ReadText1722() + this.LEjUr + StringTable.ά());
					}
					else
					{
						this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1662(), StringTable.ReadText1762() + value + StringTable.ReadText1772());
					}
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1682()))
				{
					this.hasDatePlaceholders = true;
					DateTime value;
					if (record.ObjectExists())
					{
						// The created time gets the same one-second step and the same format as
						// the modified time above.
						value = record.GetTimeCreated().AddSeconds(1.0);
					}
					else
					{
						value = DateTime.MinValue;
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1682(), StringTable.ReadText1782() + value.ToString(StringTable.Җ()) + StringTable.Ф());
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1792()))
				{
					this.hasDatePlaceholders = true;
					string value;
					if (record.ObjectExists())
					{
						// Same single-row lookup as above, but only item-array entry 1 is used,
						// and LEjUr is left unchanged.
						DataRow[] array2 = this.gw.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Quotes(record.GetFullUrl()));
						if (array2 != null && array2.Length == 1)
						{
							object[] itemArray2 = array2[0].ItemArray;
							value = itemArray2[1].ToString();
						}
						else
						{
							DateTime minValue3 = DateTime.MinValue;
							value = minValue3.ToString();
						}
					}
					else
					{
						DateTime minValue4 = DateTime.MinValue;
						value = minValue4.ToString();
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1792(), StringTable.ReadText1802() + value + StringTable.Ф());
				}
			}
			catch (Exception ex)
			{
				// Errors are only logged, so resolvedCamlFilter may hold partly replaced placeholders.
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1812(), ex.Message);
			}
		}

		private void ResolveDateTokensAlt(ExportItem item)
		{
			// Works like ResolveDateTokens but for an ExportItem, with a different first
			// placeholder and different replacement prefixes.
			this.LEjUr = string.Empty;
			try
			{
				this.hasDatePlaceholders = false;
				if (this.qFzLeZ != null)
				{
					this.qFzLeZ.Delete();
					this.qFzLeZ = null;
				}
				if (this.RuleConditionTable != null)
				{
					this.RuleConditionTable.Rows.Clear();
				}
				this.resolvedCamlFilter = this.itemCamlFilter.ToString();
				// The first placeholder here is ReadText1642, not the ReadText1742 used by
				// ResolveDateTokens.
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1642()))
				{
					this.hasDatePlaceholders = true;
					DateTime value;
					if (item.ObjectExists())
					{
						value = item.GetTimeModified().AddSeconds(1.0);
					}
					else
					{
						value = DateTime.MinValue;
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1642(), StringTable.ReadText1652() + value.ToString(StringTable.Җ()) + StringTable.Ф());
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1662()))
				{
					DataRow[] array = null;
					this.hasDatePlaceholders = true;
					item.ResetStatus();
					string value;
					if (item.ObjectExists())
					{
						array = this.gw.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Quotes(item.GetFullUrl()));
						if (array != null && array.Length == 1)
						{
							object[] itemArray = array[0].ItemArray;
							value = itemArray[1].ToString();
							this.LEjUr = itemArray[3].ToString();
						}
						else
						{
							// Unlike ResolveDateTokens, a lookup miss here leaves LEjUr empty, so
							// the replacement below takes the branch without it.
							DateTime minValue = DateTime.MinValue;
							value = minValue.ToString();
						}
					}
					else
					{
						DateTime minValue2 = DateTime.MinValue;
						value = minValue2.ToString();
					}
					// When LEjUr is set, it is appended after ReadText1722 in place of the closing
					// Ф().
					if (!string.IsNullOrEmpty(this.LEjUr))
					{
						this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1662(), StringTable.ReadText1652() + value + StringTable.ReadText1722() + this.LEjUr);
					}
					else
					{
						this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1662(), StringTable.ReadText1652() + value + StringTable.Ф());
					}
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1682()))
				{
					this.hasDatePlaceholders = true;
					DateTime value;
					if (item.ObjectExists())
					{
						value = item.GetTimeCreated().AddSeconds(1.0);
					}
					else
					{
						value = DateTime.MinValue;
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1682(), StringTable.ReadText1692() + value.ToString(StringTable.Җ()) + StringTable.Ф());
				}
				if (this.resolvedCamlFilter.Contains(StringTable.ReadText1702()))
				{
					this.hasDatePlaceholders = true;
					string value;
					if (item.ObjectExists())
					{
						DataRow[] array2 = this.gw.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Quotes(item.GetFullUrl()));
						if (array2 != null && array2.Length == 1)
						{
							object[] itemArray2 = array2[0].ItemArray;
							value = itemArray2[1].ToString();
						}
						else
						{
							DateTime minValue3 = DateTime.MinValue;
							value = minValue3.ToString();
						}
					}
					else
					{
						DateTime minValue4 = DateTime.MinValue;
						value = minValue4.ToString();
					}
					this.resolvedCamlFilter = this.resolvedCamlFilter.Replace(StringTable.ReadText1702(), StringTable.ReadText1692() + value + StringTable.Ф());
				}
			}
			catch (Exception ex)
			{
				// Errors are only logged, so resolvedCamlFilter may still hold placeholders that
				// were not replaced.
				LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1732(), ex.Message);
			}
		}
	}
}
