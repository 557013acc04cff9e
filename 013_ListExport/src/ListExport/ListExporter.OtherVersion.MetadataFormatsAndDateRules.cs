/*
 * Maps column type names to metadata formats, substitutes lookup tokens in field values, strips
 * angle-bracket markup, trims rule prefixes and builds the filter strings used when export
 * conditions apply. BuildExportTable drives the filter work: when the list, folder or item
 * settings enable a condition, it creates ResultTable and passes the list, folder, item and site
 * rule lists to their Expand methods in that order. Each Expand method rewrites relative date
 * rules in place into explicit date comparisons from ComputeDateRange, then joins every rule into
 * ListFilter, FolderFilter or ItemFilter. ResolveLookupTokens writes into the shared errorNotes
 * builder. Failures are logged through ExportLogger rather than thrown.
 */
using RemoteSiteModel;
using ExportContracts;
using Logging;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Pelvera.SPListX;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Model;
namespace ListExport
{
	public partial class ListExporter : ExporterBase, IExportTask, IExportContext
	{
		/// <summary>
		/// Picks a MetadataFormats entry by comparing e against ten groups of alternate type names
		/// and running Templates.MetadataTypeCustomization.Find with the matcher predicate for that
		/// group. Groups are tested top to bottom and the first match wins. Comparison uses ==,
		/// which is ordinal and case-sensitive, so a name that differs from every listed spelling
		/// only by case matches nothing.
		/// </summary>
		private MetadataFormats FindMetadataFormat(string e)
		{
			// Stays null when e matches no group or when the lookup throws, so callers must handle
			// a null format.
			MetadataFormats metadataFormats = null;
			try
			{
				// Most groups accept two spellings; the groups at the sixth and eighth branches
				// accept three.
				if (e == a.ExportStrings.acb() || e == a.ExportStrings.bts())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind1);
				}
				else if (e == a.ExportStrings.aca() || e == a.ExportStrings.ayk())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind2);
				}
				else if (e == a.ExportStrings.aic() || e == a.ExportStrings.µ())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind3);
				}
				else if (e == a.ExportStrings.abz() || e == a.ExportStrings.aym())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind4);
				}
				else if (e == a.ExportStrings.aby() || e == a.ExportStrings.aid())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind5);
				}
				else if (e == a.ExportStrings.aie() || e == a.ExportStrings.brr() || e == a.ExportStrings.abx())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind6);
				}
				else if (e == a.ExportStrings.abw() || e == a.ExportStrings.btt())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind7);
				}
				else if (e == a.ExportStrings.brs() || e == a.ExportStrings.btu() || e == a.ExportStrings.abv())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind8);
				}
				else if (e == a.ExportStrings.abu())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind9);
				}
				else if (e == a.ExportStrings.bgs())
				{
					metadataFormats = Templates.MetadataTypeCustomization.Find(ListExporter.ColumnTypeMatchers.Instance2.IsColumnKind10);
				}
			}
			catch (Exception ex)
			{
				// Exceptions from the matcher or the template list are logged and the method falls
				// through to return null.
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.btj(), a.ExportStrings.btv(), ex.Message);
			}
			return metadataFormats;
		}
		/// <summary>
		/// Swaps lookup tokens in e for values from the field mapping keyed by h. On any failure
		/// the raw key h is returned instead of a partial result. Each problem is noted in errorNotes at
		/// most once per ExportRootPath, since every note is guarded by a Contains check on the
		/// text already written.
		/// </summary>
		private string ResolveLookupTokens(string e, string h, FieldMapping s)
		{
			// Passed by ref into Po2RZZ. A non-empty value after that call is treated as an error
			// message, which aborts substitution in the check further down.
			string result = string.Empty;
			try
			{
				// Uses Equals rather than Contains, so this token is replaced only when e is
				// exactly the token. The two tokens checked later are replaced wherever they
				// appear.
				if (e.Equals(a.ExportStrings.btl()))
				{
					// Colons become pipes before the path lookup, so a key "A:B" is looked up as
					// "A|B". The changed h is also the value returned on every failure path.
					if (h.Contains(':'))
					{
						h = h.Replace(':', '|');
					}
					// A null term is handled as not found.
					var propertyMapping = s.GetTermAtPath(h);
					if (propertyMapping != null)
					{
						// The replacement text comes from Po2RZZ, given the term's RecordId and
						// the key. That call may also set result, which later overrides this
						// substitution.
						e = e.Replace(a.ExportStrings.btl(), s.Po2RZZ(propertyMapping.RecordId, h, ref result));
					}
					else
					{
						// The Contains test is made against the whole text already written, so a
						// path that occurs inside an earlier note also suppresses this one.
						if (!this.errorNotes.ToString().Contains(this.ExportRootPath))
						{
							this.errorNotes.AppendFormat(a.ExportStrings.btm(), new object[]
							{
								this.cl,
								this.ExportRootPath,
								this.cm,
								a.ExportStrings.btn(),
								Environment.NewLine
							});
						}
						// From here on the later token checks examine the key text instead of the
						// original template.
						e = h;
					}
				}
				// This is a separate if, not an else-if. A template holding both the id token and
				// the label token gets both replaced, and each does its own GetTermAtPath lookup
				// of the same h.
				if (e.Contains(a.ExportStrings.bto()))
				{
					var propertyMapping2 = s.GetTermAtPath(h);
					if (propertyMapping2 != null)
					{
						// The id token takes RecordId, while the third token further down takes
						// RecordLabel.
						e = e.Replace(a.ExportStrings.bto(), propertyMapping2.RecordId);
					}
					else
					{
						if (!this.errorNotes.ToString().Contains(this.ExportRootPath))
						{
							this.errorNotes.AppendFormat(a.ExportStrings.btm(), new object[]
							{
								this.cl,
								this.ExportRootPath,
								this.cm,
								a.ExportStrings.btp(),
								Environment.NewLine
							});
						}
						e = h;
					}
				}
				if (e.Contains(a.ExportStrings.btq()))
				{
					var propertyMapping3 = s.GetTermAtPath(h);
					if (propertyMapping3 != null)
					{
						e = e.Replace(a.ExportStrings.btq(), propertyMapping3.RecordLabel);
					}
					else
					{
						// This failure records the same message text as the id-token failure, so
						// the note alone does not show which token failed.
						if (!this.errorNotes.ToString().Contains(this.ExportRootPath))
						{
							this.errorNotes.AppendFormat(a.ExportStrings.btm(), new object[]
							{
								this.cl,
								this.ExportRootPath,
								this.cm,
								a.ExportStrings.btp(),
								Environment.NewLine
							});
						}
						e = h;
					}
				}
				// Even if the token substitutions succeeded, a message reported by Po2RZZ discards
				// them: the note is recorded and the raw key is returned.
				if (!string.IsNullOrEmpty(result))
				{
					if (!this.errorNotes.ToString().Contains(this.ExportRootPath))
					{
						this.errorNotes.AppendFormat(a.ExportStrings.btm(), new object[]
						{
							this.cl,
							this.ExportRootPath,
							this.cm,
							result,
							Environment.NewLine
						});
					}
					return h;
				}
			}
			catch (Exception ex)
			{
				// Any exception, including a null e or s, is noted with its message, logged, and
				// answered with the key.
				if (!this.errorNotes.ToString().Contains(this.ExportRootPath))
				{
					this.errorNotes.AppendFormat(a.ExportStrings.btm(), new object[]
					{
						this.cl,
						this.ExportRootPath,
						this.cm,
						ex.Message,
						Environment.NewLine
					});
				}
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.btj(), a.ExportStrings.btr(), ex.Message);
				return h;
			}
			// On success e has its tokens replaced. A template that contains none of the tokens is
			// returned unchanged.
			return e;
		}
		/// <summary>
		/// Removes each '&lt;' and '&gt;' and everything between them in one pass, using an
		/// inside-tag flag. For example, "a&lt;b&gt;c" gives "ac". An unmatched '&lt;' drops the
		/// rest of the string, so "a&lt;bc" gives "a". A stray '&gt;' is dropped and only clears
		/// the flag, so "a&gt;b" gives "ab". Brackets do not nest: "&lt;&lt;x&gt;y&gt;" gives "y",
		/// because the first '&gt;' ends the skipping. A null argument throws.
		/// </summary>
		public static string StripAngleBrackets(string e)
		{
			// The output can never be longer than the input, so a buffer of the input's length is
			// enough. num counts the characters kept, and only that prefix becomes the result.
			char[] array = new char[e.Length];
			int num = 0;
			bool flag = false;
			for (int i = 0; i < e.Length; i++)
			{
				char c = e[i];
				if (c == '<')
				{
					flag = true;
				}
				else if (c == '>')
				{
					flag = false;
				}
				else if (!flag)
				{
					array[num] = c;
					num++;
				}
			}
			return new string(array, 0, num);
		}
		/// <summary>
		/// Returns the text after a delimiter when e contains one of four marker strings. The first
		/// marker cuts at one delimiter and the other three at a second. If the delimiter is
		/// absent, IndexOf gives -1, so Substring(0) returns the whole of e.
		/// </summary>
		private string TrimRulePrefix(string e)
		{
			string result = e;
			try
			{
				// The first three checks are chained, so at most one of them applies.
				if (e.Contains(a.ExportStrings.bhk()))
				{
					result = e.Substring(e.IndexOf(a.ExportStrings.aoz()) + 1);
				}
				else if (e.Contains(a.ExportStrings.btg()))
				{
					result = e.Substring(e.IndexOf(a.ExportStrings.bau()) + 1);
				}
				else if (e.Contains(a.ExportStrings.bth()))
				{
					result = e.Substring(e.IndexOf(a.ExportStrings.bau()) + 1);
				}
				// An independent check on the original e. When it matches, it overwrites whatever
				// an earlier branch produced.
				if (e.Contains(a.ExportStrings.bti()))
				{
					result = e.Substring(e.IndexOf(a.ExportStrings.bau()) + 1);
				}
				return result;
			}
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.btj(), a.ExportStrings.btk(), ex.Message);
			}
			// Reached only after an exception has been logged, so the input is returned unchanged.
			return e;
		}
		private void BuildExportTable()
		{
			try
			{
				// Only the list, folder and item settings are tested. The site settings' condition
				// flag is not consulted, so site rules are expanded only when one of the other
				// three is enabled.
				this.db = (this.ExportSettings.ListRuleSettings.ApplyExportCondition || this.ExportSettings.FolderRuleSettings.ApplyExportCondition || this.ExportSettings.ItemRuleSettings.ApplyExportCondition);
				if (this.db)
				{
					// Each call replaces any earlier ResultTable with a fresh one of 23 columns:
					// four DateTime, three double and sixteen string.
					this.ResultTable = new DataTable();
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ajj(), typeof(DateTime)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.bqu(), typeof(DateTime)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ajk(), typeof(DateTime)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.bqv(), typeof(DateTime)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aif(), typeof(double)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aiy(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aiz(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aja(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ajb(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ajc(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ajd(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.agq(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.agp(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.agr(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aje(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.air(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ait(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.bqw(), typeof(double)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.bqx(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ais(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.ags(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.aof(), typeof(string)));
					this.ResultTable.Columns.Add(new DataColumn(a.ExportStrings.bqy(), typeof(double)));
					try
					{
						ListRuleSettings listRuleSettings = this.ExportSettings.ListRuleSettings;
						List<ExportRules> metadataRules = this.ExportSettings.MetadataRules;
						// The lists are expanded in the order list, folder, item, site. Each call
						// mutates the ExportRules objects held in ExportSettings, so the dates
						// baked into their InternalRule strings reflect the time of this call.
						this.ExpandMetadataDateRules(metadataRules);
						FolderRuleSettings folderRuleSettings = this.ExportSettings.FolderRuleSettings;
						List<ExportRules> folderMetadataRules = this.ExportSettings.FolderMetadataRules;
						this.ExpandFolderDateRules(folderMetadataRules);
						ItemRuleSettings itemRuleSettings = this.ExportSettings.ItemRuleSettings;
						List<ExportRules> itemMetadataRules = this.ExportSettings.ItemMetadataRules;
						this.ExpandItemDateRules(itemMetadataRules);
						SiteRuleSettings siteRuleSettings = this.ExportSettings.SiteRuleSettings;
						List<ExportRules> siteMetadataRules = this.ExportSettings.SiteMetadataRules;
						this.ExpandDateRules(siteMetadataRules);
					}
					catch (Exception ex)
					{
						// A separate catch, so an expansion failure is logged under its own
						// message while ResultTable stays created. Each Expand method catches its
						// own exceptions, so errors here mostly come from reading the settings.
						ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bte(), ex.Message);
					}
				}
			}
			catch (Exception ex2)
			{
				// A null ExportSettings or rule-settings object lands here, before ResultTable is
				// created.
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.btf(), ex2.Message);
			}
		}
		/// <summary>
		/// Rewrites relative date rules for the list. The field name sits between the first opening
		/// and closing delimiters of InternalRule, and any text before the opening delimiter is
		/// kept as a prefix. When InternalRule carries the date marker, a keyword is taken from
		/// DisplayRule and compared case-insensitively against eight keywords. Six of them become a
		/// start-and-end pair of comparisons, and the two day keywords become one comparison. An
		/// unrecognised keyword leaves the rule unchanged.
		/// </summary>
		private void ExpandMetadataDateRules(List<ExportRules> e)
		{
			try
			{
				StringBuilder stringBuilder = new StringBuilder();
				using (List<ExportRules>.Enumerator enumerator = e.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ExportRules current = enumerator.Current;
						if (!string.IsNullOrEmpty(current.InternalRule))
						{
							// If the closing delimiter is missing, num2 is -1 and the Substring
							// length goes negative. The throw ends the whole loop through the
							// outer catch.
							int num = current.InternalRule.IndexOf(a.ExportStrings.agn());
							int num2 = current.InternalRule.IndexOf(a.ExportStrings.ago());
							int length = current.InternalRule.Length;
							string text = current.InternalRule.Substring(num + 1, num2 - (num + 1)).Trim();
							// Unlike the folder and item versions, this guards against a missing
							// opening delimiter (num of -1). In that case the prefix is empty and
							// the field name is read from the start of the string.
							string prefix = num > 0 ? current.InternalRule.Substring(0, num) : string.Empty;
							if (current.InternalRule.Contains(a.ExportStrings.akm()))
							{
								// Takes DisplayRule from just after its last opening delimiter up
								// to, but not including, its final character. For example, with
								// length 20 and the last delimiter at index 10, the start is 11
								// and the length is 20-1-11=8, so characters 11 to 18 are taken.
								// With no delimiter, LastIndexOf is -1 and everything except the
								// last character is taken.
								string value = current.DisplayRule.Substring(current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1, current.DisplayRule.Length - 1 - (current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1));
								DateTime dateTime;
								DateTime dateTime2;
								if (string.Equals(value, a.ExportStrings.ajt(), StringComparison.InvariantCultureIgnoreCase))
								{
									// ComputeDateRange fills the start (dateTime) and end
									// (dateTime2) through out parameters. The new rule names the
									// field twice, once with each bound, and joins the two
									// comparisons with a connector.
									this.ComputeDateRange(DateRangeEnum.WithinThisWeek, out dateTime, out dateTime2);
									// ToShortDateString formats with the current thread culture,
									// so the filter text depends on the culture the export runs
									// under.
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									// Overwrites the keyword rule on the shared settings object,
									// so the relative keyword is no longer in InternalRule after
									// this.
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.aju(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinThisMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajv(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajw(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.akn(), StringComparison.InvariantCultureIgnoreCase))
								{
									// The single-day forms use only the end value dateTime2 with
									// one operator, and the start value is ignored.
									this.ComputeDateRange(DateRangeEnum.ChangedOnToday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ako(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.ChangedOnYesterday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajx(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastOneWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajy(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastTwoWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										prefix,
										a.ExportStrings.agn(),
										text,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
							}
						}
						// Every rule is appended followed by a separator, including rules that
						// were not rewritten and rules whose InternalRule is empty, which
						// contribute only the separator.
						stringBuilder.Append(current.InternalRule + a.ExportStrings.agf());
						// Reassigned on every pass. After an exception mid-list, ListFilter holds
						// the rules joined so far, and an empty list leaves ListFilter as it was.
						this.ListFilter = stringBuilder.ToString().Trim();
					}
				}
			}
			catch (Exception ex)
			{
				// All three Expand methods log under the same message key, so the log does not
				// show which list failed.
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.btd(), ex.Message);
			}
		}
		/// <summary>
		/// Performs the same date rewriting as the list version for folder rules. The prefix is
		/// taken without a guard, so a rule with no opening delimiter throws and the whole list is
		/// abandoned.
		/// </summary>
		private void ExpandFolderDateRules(List<ExportRules> e)
		{
			try
			{
				StringBuilder stringBuilder = new StringBuilder();
				using (List<ExportRules>.Enumerator enumerator = e.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ExportRules current = enumerator.Current;
						if (!string.IsNullOrEmpty(current.InternalRule))
						{
							int num = current.InternalRule.IndexOf(a.ExportStrings.agn());
							int num2 = current.InternalRule.IndexOf(a.ExportStrings.ago());
							int length = current.InternalRule.Length;
							// With num at -1 this Substring throws. The catch then leaves
							// FolderFilter unchanged, because it is assigned only after the loop.
							string text = current.InternalRule.Substring(0, num);
							string text2 = current.InternalRule.Substring(num + 1, num2 - (num + 1)).Trim();
							if (current.InternalRule.Contains(a.ExportStrings.akm()))
							{
								string value = current.DisplayRule.Substring(current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1, current.DisplayRule.Length - 1 - (current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1));
								DateTime dateTime;
								DateTime dateTime2;
								if (string.Equals(value, a.ExportStrings.ajt(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinThisWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.aju(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinThisMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajv(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajw(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.akn(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.ChangedOnToday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ako(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.ChangedOnYesterday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajx(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastOneWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajy(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastTwoWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
							}
						}
						stringBuilder.Append(current.InternalRule + a.ExportStrings.agf());
					}
				}
				// Assigned once after the loop, so an empty list sets FolderFilter to an empty
				// string.
				this.FolderFilter = stringBuilder.ToString().Trim();
			}
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.btd(), ex.Message);
			}
		}
		/// <summary>
		/// Performs the same date rewriting for item rules, plus two adjustments to SubRules. Rules
		/// that have an InternalRule may have their SubRules display name and value swapped for an
		/// alternate pair. Rules without an InternalRule may have a default value filled into their
		/// SubRules.
		/// </summary>
		private void ExpandItemDateRules(List<ExportRules> e)
		{
			try
			{
				StringBuilder stringBuilder = new StringBuilder();
				using (List<ExportRules>.Enumerator enumerator = e.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ExportRules current = enumerator.Current;
						if (!string.IsNullOrEmpty(current.InternalRule))
						{
							int num = current.InternalRule.IndexOf(a.ExportStrings.agn());
							int num2 = current.InternalRule.IndexOf(a.ExportStrings.ago());
							int length = current.InternalRule.Length;
							// As in the folder version, a missing opening delimiter makes num -1,
							// and this throws before anything is assigned to ItemFilter.
							string text = current.InternalRule.Substring(0, num);
							string text2 = current.InternalRule.Substring(num + 1, num2 - (num + 1)).Trim();
							if (current.InternalRule.Contains(a.ExportStrings.akm()))
							{
								string value = current.DisplayRule.Substring(current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1, current.DisplayRule.Length - 1 - (current.DisplayRule.LastIndexOf(a.ExportStrings.agn()) + 1));
								DateTime dateTime;
								DateTime dateTime2;
								if (string.Equals(value, a.ExportStrings.ajt(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinThisWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.aju(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinThisMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajv(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajw(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.WithinLastMonth, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.akn(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.ChangedOnToday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ako(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.ChangedOnYesterday, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.btc(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajx(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastOneWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
								else if (string.Equals(value, a.ExportStrings.ajy(), StringComparison.InvariantCultureIgnoreCase))
								{
									this.ComputeDateRange(DateRangeEnum.LastTwoWeek, out dateTime, out dateTime2);
									string internalRule = string.Concat(new string[]
									{
										text,
										a.ExportStrings.agn(),
										text2,
										a.ExportStrings.bsz(),
										dateTime.ToShortDateString(),
										a.ExportStrings.bta(),
										text2,
										a.ExportStrings.btb(),
										dateTime2.ToShortDateString(),
										a.ExportStrings.ahe()
									});
									current.InternalRule = internalRule;
								}
							}
							// A null DisplayName makes Contains throw, which abandons the list
							// through the catch.
							if (current.SubRules != null && current.SubRules.DisplayName.Contains(a.ExportStrings.ajh()))
							{
								// The equality checks ignore case, but Replace is ordinal and
								// case-sensitive. If the stored text differs from the constant
								// only by case, the test passes and Replace changes nothing.
								if (string.Equals(current.SubRules.DisplayName, a.ExportStrings.ajh(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(current.SubRules.Value, a.ExportStrings.aht(), StringComparison.InvariantCultureIgnoreCase))
								{
									// The display name and the value are rewritten together, so
									// the pair stays consistent.
									current.SubRules.DisplayName = current.SubRules.DisplayName.Replace(a.ExportStrings.ajh(), a.ExportStrings.ajq());
									current.SubRules.Value = current.SubRules.Value.Replace(a.ExportStrings.aht(), a.ExportStrings.ahy());
								}
								else if (string.Equals(current.SubRules.DisplayName, a.ExportStrings.ajh(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(current.SubRules.Value, a.ExportStrings.ahz(), StringComparison.InvariantCultureIgnoreCase))
								{
									current.SubRules.DisplayName = current.SubRules.DisplayName.Replace(a.ExportStrings.ajh(), a.ExportStrings.ajq());
									current.SubRules.Value = current.SubRules.Value.Replace(a.ExportStrings.ahz(), a.ExportStrings.ayy());
								}
							}
						}
						else if (current.SubRules != null)
						{
							// Applies only to rules with an empty InternalRule whose SubRules type
							// matches one of two names, compared ignoring case.
							if (string.Equals(current.SubRules.Type, a.ExportStrings.aig(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(current.SubRules.Type, a.ExportStrings.bgq(), StringComparison.InvariantCultureIgnoreCase))
							{
								// Only a null or empty value is filled in. An existing value is
								// left as it is.
								if (string.IsNullOrEmpty(current.SubRules.Value))
								{
									current.SubRules.Value = a.ExportStrings.Ь();
								}
							}
						}
						// Appended for every rule, so a rule with an empty InternalRule adds just
						// the separator.
						stringBuilder.Append(current.InternalRule + a.ExportStrings.agf());
					}
				}
				// Set once after the loop. After an exception, ItemFilter keeps its previous
				// value.
				this.ItemFilter = stringBuilder.ToString().Trim();
			}
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.btd(), ex.Message);
			}
		}
	}
}
