/*
 * Turns the task's saved item and folder metadata filter rules into single rule strings that
 * callers read from ItemRules and FolderRules. ExportAsync first runs both Prepare methods, which
 * rewrite relative date-range rules into explicit start and end dates. When the task has field
 * names, it then runs one Build method: item rules when there are any, otherwise folder rules. The
 * Build method splits multi-value rules, matches each rule's field by display name against the
 * list's fields, checks type compatibility and appends one condition per rule. Every stage catches
 * its own exceptions and logs them through the diagnostic logger with the task name, so failures
 * leave partial or empty results rather than throwing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Threading.Tasks;
using App.Resources;
using Pelvera.SharePoint.Core;
using Pelvera.SPListX.Exporting.Model;

namespace ExportTasks
{
	internal partial class MetadataRuleExporter2
	{
		/// <summary>
		/// Joined item rule text; set by PrepareItemRules and rebuilt from scratch by
		/// BuildItemRulesAsync or BuildFolderRulesAsync.
		/// </summary>
		private string itemRules;

		/// <summary>
		/// Joined folder rule text; set by PrepareFolderRules and rebuilt by BuildFolderRulesAsync,
		/// which runs only when there are no item rules.
		/// </summary>
		private string folderRules;

		/// <summary>
		/// Read-only view of itemRules; holds its final value only after ExportAsync has completed.
		/// </summary>
		internal string ItemRules
		{
			get { return itemRules; }
		}

		internal string FolderRules
		{
			get { return folderRules; }
		}

		/// <summary>
		/// Both results start as empty strings, so a caller reading them after a failed export gets
		/// empty text rather than null; the stored options supply the task name for logging and the
		/// list's fields and template type.
		/// </summary>
		internal MetadataRuleExporter2(ExportApi.ExportOptions options)
		{
			itemRules = string.Empty;
			folderRules = string.Empty;
			exportOptions = options;
		}

		/// <summary>
		/// Order matters: the Prepare methods rewrite InternalRule on the same ExportRules objects
		/// later handed to the Build methods, so date-range rewrites carry into the built
		/// conditions. Exceptions are logged and not rethrown.
		/// </summary>
		internal async Task ExportAsync()
		{
			try
			{
				// The same list instances are passed to Prepare and then to Build, so the Build
				// step sees the InternalRule values Prepare already rewrote.
				List<ExportRules> list = SharePointListExporter.TaskSettings.FolderMetadataRules;
				PrepareFolderRules(list);
				List<ExportRules> list2 = SharePointListExporter.TaskSettings.ItemMetadataRules;
				PrepareItemRules(list2);
				// With no field names, the method stops here and both results keep their prepared
				// form without any field matching.
				if (SharePointListExporter.TaskSettings.FieldNameCollection.Count <= 0)
				{
					return;
				}
				// Item rules win: folder rules are built only when there are no item rules, and in
				// that case BuildFolderRulesAsync also clears itemRules.
				if (SharePointListExporter.TaskSettings.ItemMetadataRules.Count > 0)
				{
					await BuildItemRulesAsync(list2);
				}
				else if (SharePointListExporter.TaskSettings.FolderMetadataRules.Count > 0)
				{
					await BuildFolderRulesAsync(list);
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt15426Len74(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Rewrites each relative date-range item rule into explicit dates, fills empty values for
		/// two rule types, and joins every rule's InternalRule into itemRules. Any exception aborts
		/// the whole loop, so itemRules is not assigned and keeps its earlier value.
		/// </summary>
		private void PrepareItemRules(List<ExportRules> rules)
		{
			try
			{
				StringBuilder stringBuilder = new StringBuilder();
				foreach (ExportRules item in rules)
				{
					if (!string.IsNullOrEmpty(item.InternalRule))
					{
						// num marks the end of the leading part and num2 the end of the field
						// part; if either token is missing, IndexOf gives -1 and the Substring
						// calls below throw, which the catch logs.
						int num = item.InternalRule.IndexOf(StringTable.DecodeAt1440Len2());
						int num2 = item.InternalRule.IndexOf(StringTable.ReadTextAt1462Length2());
						string text = item.InternalRule.Substring(0, num);
						// The field part is the text after the first token up to the second one,
						// trimmed; for num 4 and num2 12 it takes the seven characters at indexes
						// 5 through 11.
						string text2 = item.InternalRule.Substring(num + 1, num2 - (num + 1)).Trim();
						// Only rules whose InternalRule contains this marker are treated as
						// relative date ranges; all other rules pass through unchanged.
						if (item.InternalRule.Contains(StringTable.ReadTextAt5380Length14()))
						{
							// Takes the DisplayRule text after its last separator token, minus the
							// final character. For a DisplayRule of length 25 whose last token is
							// at index 10, start is 11 and length is 25 - 1 - 11 = 13, so
							// characters 11 through 23 are kept.
							string text3 = item.DisplayRule.Substring(item.DisplayRule.LastIndexOf(StringTable.DecodeAt1440Len2()) + 1, item.DisplayRule.Length - 1 - (item.DisplayRule.LastIndexOf(StringTable.DecodeAt1440Len2()) + 1));
							DateTime dateTime;
							// Each recognised range name, compared case-insensitively, maps to one
							// DateRangeEnum value; an unrecognised name leaves the rule as it was.
							if (string.Equals(text3, StringTable.ReadTextAt10386Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinThisWeek, out dateTime, out var dateTime2);
								// The rebuilt rule keeps the leading part and field, then states
								// the field twice with the start and end dates between fixed table
								// texts. ToShortDateString formats with the current culture, so
								// the output depends on the machine's date settings.
								string text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt5516Length20(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinThisMonth, out dateTime, out var dateTime3);
								string text5 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime3.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text5;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt9866Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinLastWeek, out dateTime, out var dateTime4);
								string text6 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime4.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text6;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt10366Length20(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinLastMonth, out dateTime, out var dateTime5);
								string text7 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime5.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text7;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7242Length10(), StringComparison.InvariantCultureIgnoreCase))
							{
								// Single-day ranges use only the end date, because GetDateRange
								// leaves the start at DateTime.MinValue for Today and Yesterday.
								GetDateRange(SharePointListExporter.DateRangeEnum.ChangedOnToday, out dateTime, out var dateTime6);
								string text8 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt9884Length8() + dateTime6.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text8;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt5846Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.ChangedOnYesterday, out dateTime, out var dateTime7);
								string text9 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt9884Length8() + dateTime7.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text9;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7430Length22(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.LastOneWeek, out dateTime, out var dateTime8);
								string text10 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime8.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text10;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7754Length24(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.LastTwoWeek, out dateTime, out var dateTime9);
								string text11 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime9.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text11;
							}
						}
						if (item.SubRules != null && item.SubRules.DisplayName.Contains(StringTable.ReadTextEr()))
						{
							if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextEr(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(item.SubRules.Value, StringTable.DecodeAt1734Len6(), StringComparison.InvariantCultureIgnoreCase))
							{
								item.SubRules.DisplayName.Replace(StringTable.ReadTextEr(), StringTable.DecodeAt2494Len10());
								item.SubRules.Value.Replace(StringTable.DecodeAt1734Len6(), StringTable.ReadTextEpsilon());
							}
							else if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextEr(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(item.SubRules.Value, StringTable.DecodeAt132Len4(), StringComparison.InvariantCultureIgnoreCase))
							{
								item.SubRules.DisplayName.Replace(StringTable.ReadTextEr(), StringTable.DecodeAt2494Len10());
								item.SubRules.Value.Replace(StringTable.DecodeAt132Len4(), StringTable.DecodeAt7606Len6());
							}
						}
					}
					else if (string.Equals(item.SubRules.Type, StringTable.ReadText419(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.Type, StringTable.ReadText420(), StringComparison.InvariantCultureIgnoreCase))
					{
						if (string.IsNullOrEmpty(item.SubRules.Value))
						{
							item.SubRules.Value = StringTable.ReadText365();
						}
					}
					// Every rule is appended followed by the table separator, rewritten or not, so
					// the count and order of entries match the input list.
					stringBuilder.Append(item.InternalRule + StringTable.ReadTextYa());
				}
				// Trim drops the leading and trailing white space around the joined text.
				itemRules = stringBuilder.ToString().Trim();
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt6298Length44(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Same date-range rewrite as PrepareItemRules for folder rules, producing folderRules; it
		/// has no sub-rule handling and does not fill default values for rules with an empty
		/// InternalRule.
		/// </summary>
		private void PrepareFolderRules(List<ExportRules> rules)
		{
			try
			{
				StringBuilder stringBuilder = new StringBuilder();
				foreach (ExportRules item in rules)
				{
					if (!string.IsNullOrEmpty(item.InternalRule))
					{
						int num = item.InternalRule.IndexOf(StringTable.DecodeAt1440Len2());
						int num2 = item.InternalRule.IndexOf(StringTable.ReadTextAt1462Length2());
						string text = item.InternalRule.Substring(0, num);
						string text2 = item.InternalRule.Substring(num + 1, num2 - (num + 1)).Trim();
						if (item.InternalRule.Contains(StringTable.ReadTextAt5380Length14()))
						{
							string text3 = item.DisplayRule.Substring(item.DisplayRule.LastIndexOf(StringTable.DecodeAt1440Len2()) + 1, item.DisplayRule.Length - 1 - (item.DisplayRule.LastIndexOf(StringTable.DecodeAt1440Len2()) + 1));
							string text4;
							// Both dates start at default and are overwritten by GetDateRange in
							// each matched branch, so they can be shared across every branch.
							DateTime dateTime = default(DateTime);
							DateTime dateTime2 = default(DateTime);
							if (string.Equals(text3, StringTable.ReadTextAt10386Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinThisWeek, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt5516Length20(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinThisMonth, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt9866Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinLastWeek, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt10366Length20(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.WithinLastMonth, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7242Length10(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.ChangedOnToday, out dateTime, out dateTime2);
								// As for items, single-day ranges read only the end date returned
								// by GetDateRange.
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt9884Length8() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt5846Length18(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.ChangedOnYesterday, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt9884Length8() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7430Length22(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.LastOneWeek, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
							else if (string.Equals(text3, StringTable.ReadTextAt7754Length24(), StringComparison.InvariantCultureIgnoreCase))
							{
								GetDateRange(SharePointListExporter.DateRangeEnum.LastTwoWeek, out dateTime, out dateTime2);
								text4 = text + StringTable.DecodeAt1440Len2() + text2 + StringTable.ReadTextAt12100Length10() + dateTime.ToShortDateString() + StringTable.ReadTextAt10562Length14() + text2 + StringTable.ReadTextAt11274Length12() + dateTime2.ToShortDateString() + StringTable.ReadText248();
								item.InternalRule = text4;
							}
						}
					}
					// Each rule is appended with the separator whether or not it was rewritten.
					stringBuilder.Append(item.InternalRule + StringTable.ReadTextYa());
				}
				folderRules = stringBuilder.ToString().Trim();
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt5252Length48(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Rebuilds itemRules from the item rules by matching each sub-rule to a list field and
		/// appending one condition to its InternalRule. Rules without SubRules, and rules whose
		/// display name matches no field, are appended unchanged.
		/// </summary>
		private async Task BuildItemRulesAsync(List<ExportRules> rules)
		{
			// Clears any prepared text first; itemRules is then reassigned after every rule, so
			// after an exception it holds the rules built so far.
			itemRules = "";
			StringBuilder stringBuilder = new StringBuilder();
			// Leading parentheses are stripped from the rule before a condition is added, and
			// group markers are put back through the relation or closing text.
			char[] trimChars = new char[] { '(', ')' };
			string openGroup = StringTable.DecodeAt1810Len2();
			string closeGroup = StringTable.DecodeAt1822Len2();
			try
			{
				// Rules with several semicolon-separated values are split first, so each value
				// gets its own rule and condition.
				List<ExportRules> list = ExpandMultiValueRules(rules);
				foreach (ExportRules item in list)
				{
					if (item.SubRules != null)
					{
						// These display names are blanked, so the field loop below matches them
						// only against a field whose display name is also empty.
						if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextDze(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.DisplayName, StringTable.DecodeAt12962Len46(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.DisplayName, StringTable.ReadTextDze(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.InternalName, StringTable.DecodeAt10708Len18(), StringComparison.InvariantCultureIgnoreCase))
						{
							item.SubRules.DisplayName = string.Empty;
						}
						// For survey lists, two specific display-name and value pairs are replaced
						// with another display name and value before field matching.
						if ((await exportOptions.GetListTemplateTypeAsync()) == SPListTemplateType.Survey)
						{
							if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextEr()) && string.Equals(item.SubRules.Value, StringTable.DecodeAt1734Len6(), StringComparison.InvariantCultureIgnoreCase))
							{
								item.SubRules.DisplayName = StringTable.DecodeAt2494Len10();
								item.SubRules.Value = StringTable.ReadTextEpsilon();
							}
							else if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextEr()) && string.Equals(item.SubRules.Value, StringTable.DecodeAt132Len4(), StringComparison.InvariantCultureIgnoreCase))
							{
								item.SubRules.DisplayName = StringTable.DecodeAt2494Len10();
								item.SubRules.Value = StringTable.DecodeAt7606Len6();
							}
						}
						// Only the first field whose display name matches case-insensitively is
						// used; every path out of a match ends with break.
						foreach (ExportApi.ExportContext2 item2 in await exportOptions.GetFieldsAsync())
						{
							if (!string.Equals(item2.GetDisplayName(), item.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
							{
								continue;
							}
							// When the first matching field's type is incompatible, no condition
							// is added and a warning is logged; later fields with the same name
							// are not tried.
							if (IsTypeCompatible(item2.GetFieldType(), item.SubRules.Type))
							{
								MetadataSubRules subRules = item.SubRules;
								subRules.DisplayName = item2.GetDisplayName();
								subRules.InternalName = item2.GetInternalName();
								// The condition starts with the sub-rule's relation text; if the
								// whole original rule equalled the open-group marker, that marker
								// is appended to the relation so the group opens at this
								// condition.
								string text = subRules.Relation;
								string internalRule = item.InternalRule;
								item.InternalRule = item.InternalRule.TrimStart(trimChars);
								if (string.Equals(internalRule, openGroup))
								{
									text += openGroup;
								}
								string condition = string.Empty;
								// These two operators produce a condition of field and operator
								// only, with no value.
								if (subRules.Operator == StringTable.DecodeAt12118Len14() || subRules.Operator == StringTable.DecodeAt11904Len22())
								{
									condition = text + StringTable.DecodeAt1440Len2() + item.SubRules.InternalName + StringTable.DecodeAt5376Len4() + item.SubRules.Operator;
								}
								else if (subRules.Operator == StringTable.DecodeAt11046Len22())
								{
									// The escaped value is followed by the table text, whereas the
									// next branch places that text before the value.
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(subRules.Value + StringTable.ReadTextGheStroke());
								}
								else if (subRules.Operator == StringTable.DecodeAt10404Len18())
								{
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + subRules.Value);
								}
								else if (subRules.Operator == StringTable.DecodeAt10140Len8())
								{
									// For these types the value can hold several
									// semicolon-separated parts. Each non-empty part gets its own
									// relation, field and escaped value followed by a joiner; for
									// "x;;y" the empty middle part is skipped and two conditions
									// result.
									if (subRules.Type == StringTable.ReadTextVe() || subRules.Type == StringTable.DecodeAt3074Len22() || subRules.Type == StringTable.ReadTextCyrillicA() || subRules.Type == StringTable.DecodeAt25212Len22() || subRules.Type == StringTable.DecodeAt4136Len22() || subRules.Type == StringTable.ReadTextAlpha() || subRules.Type == StringTable.DecodeAt9974Len18() || subRules.Type == StringTable.DecodeAt2406Len16())
									{
										string[] array = subRules.Value.Split(';');
										if (array.Length != 0)
										{
											string[] array2 = array;
											foreach (string text2 in array2)
											{
												if (!string.IsNullOrEmpty(text2))
												{
													condition = condition + text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + text2 + StringTable.ReadTextGheStroke()) + StringTable.DecodeAt3482Len8();
												}
											}
										}
										// TrimEnd removes any trailing run of the characters 'a',
										// 'n', 'd' and space in any order, not just the joiner
										// word, so it also strips such characters when they are
										// the last ones before the joiner.
										condition = condition.TrimEnd(new char[4]
										{
											'a',
											'n',
											'd',
											' '
										});
									}
									else
									{
										// Other types under this operator take the whole value,
										// with the table text on both sides, as a single
										// condition.
										condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + subRules.Value + StringTable.ReadTextGheStroke());
									}
								}
								else if (subRules.Operator == StringTable.DecodeAt9230Len16())
								{
									// This operator builds a two-part condition that checks the
									// field against two patterns around the value and ends with
									// the close-group text.
									condition = text + StringTable.DecodeAt8902Len4() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.DecodeAt8858Len6() + subRules.Value + StringTable.DecodeAt8702Len6()) + StringTable.DecodeAt8614Len8() + subRules.InternalName + StringTable.DecodeAt8538Len6() + FormatHelper.StringMatcher.Escape(subRules.Value) + StringTable.DecodeAt1822Len2();
								}
								else if (subRules.Type == StringTable.ReadText416())
								{
									// Dates are tried first in invariant culture as UTC, then with
									// the current culture; only the date part is written, in a
									// fixed format from the table.
									if (DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out var result))
									{
										string text3 = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.DecodeAt8368Len4() + result.Date.ToString(StringTable.DecodeAt7452Len20()) + StringTable.DecodeAt8222Len2();
										condition = text3;
									}
									else if (DateTime.TryParse(subRules.Value, out result))
									{
										string text3 = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.DecodeAt8368Len4() + result.Date.ToString(StringTable.DecodeAt7452Len20()) + StringTable.DecodeAt8222Len2();
										condition = text3;
									}
									else
									{
										// When neither parse succeeds, condition stays empty; the
										// Contains check below is then true for an empty string,
										// so nothing is appended to the rule.
										Diagnostics2.DiagnosticLogger.GetInstance().WriteLine(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt7890Len96(), new string[] { subRules.Value });
									}
								}
								else if (subRules.Type == StringTable.ReadText419() || subRules.Type == StringTable.ReadText420() || subRules.Type == StringTable.DecodeAt2406Len16())
								{
									// Values of these types are appended as they are, without
									// escaping.
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + subRules.Value;
								}
								else if (subRules.Type == StringTable.ReadTextAlpha())
								{
									// For this type, everything up to and including the first
									// occurrence of the table token is dropped from the value
									// before escaping.
									if (subRules.Value.Contains(StringTable.ReadTextDe()))
									{
										subRules.Value = subRules.Value.Substring(subRules.Value.IndexOf(StringTable.ReadTextDe()) + 1);
									}
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(subRules.Value);
								}
								else if (subRules.Type == StringTable.ReadText421())
								{
									// The value is mapped to one of two canonical status texts; an
									// unknown value maps to an empty string, which is still
									// escaped and used.
									string status = MapStatusValue(subRules.Value);
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(status);
								}
								else if (subRules.DisplayName.ToLower() == StringTable.DecodeAt2452Len14() && subRules.Type == StringTable.DecodeAt1368Len8())
								{
									// LastIndexOf('.') <= 0 is true when there is no dot or the
									// only dot is first: "report" and ".cfg" get the table suffix,
									// "a.b" (index 1) does not.
									if (subRules.Value.LastIndexOf('.') <= 0)
									{
										subRules.Value += StringTable.DecodeAt6248Len4();
									}
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(subRules.Value);
								}
								else
								{
									// All remaining operator and type combinations use field,
									// operator and escaped value.
									condition = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(subRules.Value);
								}
								// When the rule already contains the condition, or the condition
								// is empty, nothing is appended, which keeps a repeated run from
								// doubling it.
								if (item.InternalRule.Contains(condition))
								{
									break;
								}
								// A rule that was exactly the close-group marker gets the
								// condition and then the marker, so the group closes after this
								// condition.
								if (string.Equals(internalRule, closeGroup))
								{
									ExportRules exportRules = item;
									exportRules.InternalRule += condition + closeGroup;
									break;
								}
								item.InternalRule += condition;
								break;
							}
							// Reached only when the first name match fails the type check; the
							// field's display name is wrapped in two table texts for the message.
							Diagnostics2.DiagnosticLogger.GetInstance().WriteWarning(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt7890Len96(), new string[] { StringTable.DecodeAt5978Len90() + item.SubRules.DisplayName + StringTable.DecodeAt4306Len46() });
							break;
						}
					}
					// The rule is appended whether a condition was added or not, and the trimmed
					// text is stored on every pass.
					stringBuilder.Append(item.InternalRule + StringTable.ReadTextYa());
					itemRules = stringBuilder.ToString().Trim();
				}
			}
			catch (Exception ex)
			{
				// Exceptions end the loop; itemRules keeps the text from the rules already
				// processed.
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt7890Len96(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Folder counterpart of BuildItemRulesAsync that writes folderRules. It has no survey
		/// remapping, no value stripping for the alpha type and no status mapping, and it logs
		/// errors where the item build logs warnings.
		/// </summary>
		private async Task BuildFolderRulesAsync(List<ExportRules> rules)
		{
			// Both results are cleared, so when folder rules are built the item rules end up
			// empty.
			itemRules = "";
			folderRules = "";
			StringBuilder stringBuilder = new StringBuilder();
			char[] trimChars = new char[] { '(', ')' };
			string openGroup = StringTable.DecodeAt1810Len2();
			string closeGroup = StringTable.DecodeAt1822Len2();
			try
			{
				List<ExportRules> list = ExpandMultiValueRules(rules);
				foreach (ExportRules item in list)
				{
					if (item.SubRules != null)
					{
						if (string.Equals(item.SubRules.DisplayName, StringTable.ReadTextDze(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.DisplayName, StringTable.DecodeAt12962Len46(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.DisplayName, StringTable.ReadTextDze(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.SubRules.InternalName, StringTable.DecodeAt10708Len18(), StringComparison.InvariantCultureIgnoreCase))
						{
							item.SubRules.DisplayName = string.Empty;
						}
						foreach (ExportApi.ExportContext2 item2 in await exportOptions.GetFieldsAsync())
						{
							if (!string.Equals(item2.GetDisplayName(), item.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
							{
								continue;
							}
							if (IsTypeCompatible(item2.GetFieldType(), item.SubRules.Type))
							{
								MetadataSubRules subRules = item.SubRules;
								subRules.DisplayName = item2.GetDisplayName();
								subRules.InternalName = item2.GetInternalName();
								string text = subRules.Relation;
								string internalRule = item.InternalRule;
								item.InternalRule = item.InternalRule.TrimStart(trimChars);
								if (string.Equals(internalRule, openGroup))
								{
									text += openGroup;
								}
								string conditionText = string.Empty;
								if (subRules.Operator == StringTable.DecodeAt12118Len14() || subRules.Operator == StringTable.DecodeAt11904Len22())
								{
									// Folder conditions start from text, so a group marker taken
									// from the rule is carried into them.
									conditionText = text + StringTable.DecodeAt1440Len2() + item.SubRules.InternalName + StringTable.DecodeAt5376Len4() + item.SubRules.Operator;
								}
								else if (subRules.Operator == StringTable.DecodeAt11046Len22())
								{
									conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(subRules.Value + StringTable.ReadTextGheStroke());
								}
								else if (subRules.Operator == StringTable.DecodeAt10404Len18())
								{
									conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + subRules.Value);
								}
								else if (subRules.Operator == StringTable.DecodeAt10140Len8())
								{
									// The multi-value type list matches the item build except for
									// its last type, which is the one IsTypeCompatible pairs with
									// the alpha type.
									if (subRules.Type == StringTable.ReadTextVe() || subRules.Type == StringTable.DecodeAt3074Len22() || subRules.Type == StringTable.ReadTextCyrillicA() || subRules.Type == StringTable.DecodeAt25212Len22() || subRules.Type == StringTable.DecodeAt4136Len22() || subRules.Type == StringTable.ReadTextAlpha() || subRules.Type == StringTable.DecodeAt9974Len18() || subRules.Type == StringTable.DecodeAt88Len18())
									{
										string[] array = subRules.Value.Split(';');
										if (array.Length != 0)
										{
											string[] array2 = array;
											foreach (string text2 in array2)
											{
												if (!string.IsNullOrEmpty(text2))
												{
													conditionText = conditionText + text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + text2 + StringTable.ReadTextGheStroke()) + StringTable.DecodeAt3482Len8();
												}
											}
										}
										conditionText = conditionText.TrimEnd(new char[4]
										{
											'a',
											'n',
											'd',
											' '
										});
									}
									else
									{
										conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.ReadTextGheStroke() + subRules.Value + StringTable.ReadTextGheStroke());
									}
								}
								else if (subRules.Operator == StringTable.DecodeAt9230Len16())
								{
									// Unlike the item build, only the first pattern is written
									// here, with no second check and no close-group text.
									conditionText = text + StringTable.DecodeAt8902Len4() + subRules.InternalName + StringTable.DecodeAt10548Len14() + FormatHelper.StringMatcher.Escape(StringTable.DecodeAt8858Len6() + subRules.Value + StringTable.DecodeAt8702Len6());
								}
								else if (subRules.Type == StringTable.ReadText416())
								{
									if (DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out var result))
									{
										// Here the date part is written in the same fixed
										// format as in the item build.
										string text3 = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.DecodeAt8368Len4() + result.Date.ToString(StringTable.DecodeAt7452Len20()) + StringTable.DecodeAt8222Len2();
										conditionText = text3;
									}
									else if (DateTime.TryParse(subRules.Value, out result))
									{
										string text3 = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.DecodeAt8368Len4() + result.Date.ToString(StringTable.DecodeAt7452Len20()) + StringTable.DecodeAt8222Len2();
										conditionText = text3;
									}
									else
									{
										// An unparseable date leaves conditionText empty, so the
										// Contains check below skips appending and the rule stays
										// as trimmed.
										Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt574Len100(), new string[] { subRules.Value });
									}
								}
								else if (subRules.Type == StringTable.ReadText419() || subRules.Type == StringTable.ReadText420())
								{
									// Only these two types append their value unescaped; the third
									// type covered in the item build falls to the default branch
									// here.
									conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + subRules.Value;
								}
								else if (subRules.DisplayName.ToLower() == StringTable.DecodeAt2452Len14() && subRules.Type == StringTable.DecodeAt1368Len8())
								{
									if (subRules.Value.LastIndexOf('.') <= 0)
									{
										subRules.Value += StringTable.DecodeAt6248Len4();
									}
									conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(subRules.Value);
								}
								else
								{
									conditionText = text + StringTable.DecodeAt1440Len2() + subRules.InternalName + StringTable.DecodeAt5376Len4() + subRules.Operator + StringTable.ReadTextYa() + FormatHelper.StringMatcher.Escape(subRules.Value);
								}
								if (item.InternalRule.Contains(conditionText))
								{
									break;
								}
								if (string.Equals(internalRule, closeGroup))
								{
									ExportRules exportRules = item;
									exportRules.InternalRule += conditionText + closeGroup;
									break;
								}
								item.InternalRule += conditionText;
								break;
							}
							// Logged when the first field with a matching name has an incompatible
							// type; the rule is still appended without a condition.
							Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt574Len100(), new string[] { StringTable.DecodeAt5978Len90() + item.SubRules.DisplayName + StringTable.DecodeAt4306Len46() });
							break;
						}
					}
					stringBuilder.Append(item.InternalRule + StringTable.ReadTextYa());
					// folderRules is reassigned after each rule, so an exception leaves the rules
					// processed so far.
					folderRules = stringBuilder.ToString().Trim();
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.DecodeAt574Len100(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Decides whether a field of fieldType can carry a rule of ruleType. Known rule types
		/// accept only their listed field types, any rule type not listed returns true, and an
		/// exception returns false after logging.
		/// </summary>
		private bool IsTypeCompatible(string fieldType, string ruleType)
		{
			bool result = false;
			try
			{
				// Rule types are grouped into pairs that accept each other, so either member of a
				// pair matches a field of either type.
				if (ruleType == StringTable.ReadTextCyrillicA() || ruleType == StringTable.DecodeAt4136Len22())
				{
					result = fieldType == StringTable.ReadTextCyrillicA() || fieldType == StringTable.DecodeAt4136Len22();
				}
				else if (ruleType == StringTable.ReadTextVe() || ruleType == StringTable.DecodeAt3074Len22())
				{
					result = fieldType == StringTable.ReadTextVe() || fieldType == StringTable.DecodeAt3074Len22();
				}
				else if (ruleType == StringTable.DecodeAt2406Len16())
				{
					// This rule type accepts a different field type text, not its own.
					result = fieldType == StringTable.DecodeAt34522Len14();
				}
				else if (ruleType == StringTable.ReadText416())
				{
					result = fieldType == StringTable.ReadText416();
				}
				else if (ruleType == StringTable.ReadText419() || ruleType == StringTable.ReadText420())
				{
					// Both of these rule types accept either type, plus one further field type.
					result = fieldType == StringTable.ReadText419() || fieldType == StringTable.ReadText420() || fieldType == StringTable.ReadTextAt30920Length14();
				}
				else if (ruleType == StringTable.ReadTextAlpha() || ruleType == StringTable.DecodeAt88Len18())
				{
					result = fieldType == StringTable.ReadTextAlpha() || fieldType == StringTable.DecodeAt88Len18();
				}
				else if (ruleType == StringTable.DecodeAt1368Len8())
				{
					result = fieldType == StringTable.DecodeAt1368Len8() || fieldType == StringTable.ReadTextGhe();
				}
				else if (ruleType == StringTable.ReadText421())
				{
					result = fieldType == StringTable.ReadText421();
				}
				else if (ruleType == StringTable.DecodeAt718Len34() || ruleType == StringTable.ReadTextAt34688Length44())
				{
					result = true;
				}
				else if (ruleType == StringTable.ReadTextAt33652Length6() || ruleType == StringTable.ReadTextAt34880Length24())
				{
					result = true;
				}
				else
				{
					result = true;
				}
			}
			catch (Exception ex)
			{
				result = false;
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt28934Length32(), new string[] { ex.Message });
			}
			return result;
		}

		/// <summary>
		/// Computes the start and end dates for a relative range from DateTime.Today. Both outputs
		/// default to DateTime.MinValue, and cases that set only the end leave the start at
		/// MinValue.
		/// </summary>
		private void GetDateRange(SharePointListExporter.DateRangeEnum rangeType, out DateTime start, out DateTime end)
		{
			// out parameters must be assigned before the try, so an exception still returns
			// default dates.
			start = default(DateTime);
			end = default(DateTime);
			try
			{
				// minValue becomes the start and minValue2 the end; both are copied out only after
				// the switch.
				DateTime minValue = DateTime.MinValue;
				DateTime minValue2 = DateTime.MinValue;
				switch (rangeType)
				{
				// Week starts on Sunday: on a Wednesday the start is three days back, the Sunday,
				// and the end is today.
				case SharePointListExporter.DateRangeEnum.WithinThisWeek:
				{
					DateTime today = DateTime.Today;
					minValue2 = today.Date;
					switch (minValue2.DayOfWeek)
					{
					case DayOfWeek.Sunday:
						minValue = minValue2;
						break;
					case DayOfWeek.Monday:
						minValue = minValue2.AddDays(-1.0);
						break;
					case DayOfWeek.Tuesday:
						minValue = minValue2.AddDays(-2.0);
						break;
					case DayOfWeek.Wednesday:
						minValue = minValue2.AddDays(-3.0);
						break;
					case DayOfWeek.Thursday:
						minValue = minValue2.AddDays(-4.0);
						break;
					case DayOfWeek.Friday:
						minValue = minValue2.AddDays(-5.0);
						break;
					case DayOfWeek.Saturday:
						minValue = minValue2.AddDays(-6.0);
						break;
					default:
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt32936Length28(), new string[] { StringTable.ReadTextAt29016Length54() });
						break;
					}
					break;
				}
				case SharePointListExporter.DateRangeEnum.WithinThisMonth:
					try
					{
						DateTime today = DateTime.Today;
						minValue2 = today.Date;
						// Subtracting Day - 1 reaches the first of the month; on day 17 that is 16
						// days back, with the end today.
						minValue = minValue2.AddDays(-(minValue2.Day - 1));
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt28044Length30(), new string[] { ex.Message });
					}
					break;
				case SharePointListExporter.DateRangeEnum.WithinLastWeek:
				{
					DateTime today = DateTime.Today;
					DateTime date = today.Date;
					DayOfWeek dayOfWeek = date.DayOfWeek;
					try
					{
						// The end is the Saturday before the current week: on a Wednesday it is
						// four days back, on a Sunday one day back, on a Saturday seven days back.
						switch (dayOfWeek)
						{
						case DayOfWeek.Sunday:
							minValue2 = date.AddDays(-1.0);
							break;
						case DayOfWeek.Monday:
							minValue2 = date.AddDays(-2.0);
							break;
						case DayOfWeek.Tuesday:
							minValue2 = date.AddDays(-3.0);
							break;
						case DayOfWeek.Wednesday:
							minValue2 = date.AddDays(-4.0);
							break;
						case DayOfWeek.Thursday:
							minValue2 = date.AddDays(-5.0);
							break;
						case DayOfWeek.Friday:
							minValue2 = date.AddDays(-6.0);
							break;
						case DayOfWeek.Saturday:
							minValue2 = date.AddDays(-7.0);
							break;
						}
						// The start is six days before that Saturday, the Sunday, giving a
						// seven-day range.
						minValue = minValue2.AddDays(-6.0);
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt30436Length28(), new string[] { ex.Message });
					}
					break;
				}
				case SharePointListExporter.DateRangeEnum.WithinLastMonth:
					try
					{
						DateTime today = DateTime.Today;
						DateTime date = today.Date;
						// Going back Day days lands on the last day of the previous month; on day
						// 17 that is 17 days back. The next line then moves back to that month's
						// first day.
						minValue2 = date.AddDays(-date.Day);
						minValue = minValue2.AddDays(-(minValue2.Day - 1));
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt29844Length30(), new string[] { ex.Message });
					}
					break;
				case SharePointListExporter.DateRangeEnum.ChangedOnToday:
					try
					{
						DateTime today = DateTime.Today;
						// Today sets only the end; the start keeps MinValue.
						minValue2 = today.Date;
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt29156Length18(), new string[] { ex.Message });
					}
					break;
				case SharePointListExporter.DateRangeEnum.ChangedOnYesterday:
					try
					{
						DateTime today = DateTime.Today;
						today = today.Date;
						// Yesterday is the end alone, one day before today; the start keeps
						// MinValue.
						minValue2 = today.AddDays(-1.0);
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt24304Length26(), new string[] { ex.Message });
					}
					break;
				case SharePointListExporter.DateRangeEnum.LastOneWeek:
					try
					{
						DateTime today = DateTime.Today;
						minValue2 = today.Date;
						// Today plus the six days before it make a seven-day range ending today.
						minValue = minValue2.AddDays(-6.0);
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt28324Length22(), new string[] { ex.Message });
					}
					break;
				case SharePointListExporter.DateRangeEnum.LastTwoWeek:
					try
					{
						DateTime today = DateTime.Today;
						minValue2 = today.Date;
						// Going back 13 days gives a fourteen-day range including today.
						minValue = minValue2.AddDays(-13.0);
					}
					catch (Exception ex)
					{
						Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt24846Length22(), new string[] { ex.Message });
					}
					break;
				}
				// An unknown rangeType skips every case and returns MinValue for both dates.
				start = minValue;
				end = minValue2;
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt27578Length32(), new string[] { ex.Message });
			}
		}

		/// <summary>
		/// Returns a new list in which rules of certain types with several values are replaced by
		/// one rule per value; all other rules are kept as the same objects. On exception it
		/// returns the rules added so far.
		/// </summary>
		private List<ExportRules> ExpandMultiValueRules(List<ExportRules> rules)
		{
			List<ExportRules> list = new List<ExportRules>();
			try
			{
				foreach (ExportRules item in rules)
				{
					if (item.SubRules != null)
					{
						string type = item.SubRules.Type;
						if (type == StringTable.DecodeAt25212Len22() || type == StringTable.DecodeAt4136Len22() || type == StringTable.ReadTextCyrillicA() || type == StringTable.ReadTextAlpha() || type == StringTable.DecodeAt2406Len16())
						{
							// Only values containing this table token are split; a single value
							// keeps the original rule object.
							if (item.SubRules.Value.Contains(StringTable.DecodeAt8610Len2()))
							{
								string[] array = item.SubRules.Value.Split(';');
								int num = 0;
								// text is the DisplayRule before its first separator, used to
								// decide whether later pieces need a relation prefix; a missing
								// separator makes Substring throw.
								int num2 = item.DisplayRule.IndexOf(StringTable.DecodeAt1440Len2());
								string text = item.DisplayRule.Substring(0, num2);
								// text2 is the DisplayRule up to and including the closing token
								// found by IndexOf; when the token is missing, IndexOf gives -1
								// and text2 is empty.
								string text2 = item.DisplayRule.Substring(0, item.DisplayRule.IndexOf(StringTable.ReadTextAt1462Length2()) + 1);
								string[] array2 = array;
								foreach (string text3 in array2)
								{
									if (!string.IsNullOrEmpty(text3))
									{
										num++;
										// Each piece's DisplayRule is the original field prefix
										// followed by the operator and that single value.
										string displayRule = text2 + StringTable.ReadTextYa() + item.SubRules.Operator + StringTable.ReadTextAt2026Length4() + text3 + StringTable.ReadText248();
										// When the original had nothing before its separator, the
										// second and later pieces get a relation prefix, so for
										// "a;b" only "b" is prefixed.
										if (num > 1 && string.IsNullOrEmpty(text))
										{
											displayRule = StringTable.ReadTextAt2616Length8() + displayRule;
										}
										// New rules have an empty InternalRule and copy the field,
										// operator and type with the single value and a fixed
										// relation; the original rule is dropped, and a value
										// whose parts are all empty yields no rules.
										ExportRules item2 = new ExportRules(displayRule, "")
										{
											SubRules = new MetadataSubRules(item.SubRules.DisplayName, item.SubRules.InternalName, item.SubRules.Operator, text3, item.SubRules.Type, StringTable.ReadTextAt16344Length6())
										};
										list.Add(item2);
									}
								}
							}
							else
							{
								list.Add(item);
							}
						}
						else
						{
							list.Add(item);
						}
					}
					else
					{
						list.Add(item);
					}
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(exportOptions.GetTaskName(), StringTable.DecodeAt6920Len38(), StringTable.ReadTextAt24330Length36(), new string[] { ex.Message });
			}
			return list;
		}

		/// <summary>
		/// Lowercases the value and maps it into one of two canonical texts; any other value yields
		/// an empty string, and a null value throws NullReferenceException into the caller's catch.
		/// </summary>
		private string MapStatusValue(string value)
		{
			string result = string.Empty;
			// ToLower uses the current culture, so the comparisons below depend on it.
			string text = value.ToLower();
			if (text == StringTable.ReadTextAt25204Length8() || text == StringTable.DecodeAt20102Len6() || text == StringTable.ReadTextEpsilon())
			{
				result = StringTable.DecodeAt20102Len6();
			}
			else if (text == StringTable.ReadTextAt19926Length10() || text == StringTable.ReadTextAt726Length4() || text == StringTable.ReadText365())
			{
				result = StringTable.ReadTextAt726Length4();
			}
			return result;
		}
	}
}
