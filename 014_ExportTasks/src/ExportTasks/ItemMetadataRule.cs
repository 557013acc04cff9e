/*
 * Fills a metadata rule table with per-item values for one exported item. EvaluateRuleAsync adds
 * the item columns only when ApplyExportCondition is set. CopyDefaultValueIntoMetadataRuleRowAsync
 * then writes into those columns by name, so it relies on that earlier call: DataRow throws
 * ArgumentException for an unknown column name, and the catch logs it. PrepareMetadataRule clears
 * the previous row and table, then rewrites the query text. It puts the last export date, and
 * sometimes a version, in place of fixed marker texts. It stores the result in both
 * resultInfo.LastItemQuery and RuleFilter. All three methods share RuleTable, RuleRow, RuleFilter,
 * resultInfo and item with the base class.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using App.Sharepoint.Export;
using ExportApi;
using static App.Resources.StringTable;
using static Diagnostics2.DiagnosticLogger;

namespace ExportTasks
{
    internal class ItemMetadataRule : MetadataRuleActionWithStoreAdoption
    {
        internal ItemMetadataRule(ExportFile exportItem, ExportResultInfo exportResult, SharePointListExporter exporter, string ruleText) : base(exportItem, exportResult, exporter, ruleText)
        {
        }

        /// <summary>
        /// Returns true in every case, including when the settings skip the columns and when an
        /// exception has been logged.
        /// </summary>
        internal override async Task<bool> EvaluateRuleAsync()
        {
            bool result;
            try
            {
                if (SharePointListExporter.TaskSettings.ItemRuleSettings.ApplyExportCondition)
                {
                    // The base evaluation is awaited first, and the five item columns are then
                    // appended to RuleTable; ReadText217 is the only double column, matching the
                    // size value written later.
                    await base.EvaluateRuleAsync();
                    RuleTable.Columns.Add(new DataColumn(ReadText304(), typeof(string)));
                    RuleTable.Columns.Add(new DataColumn(ReadText305(), typeof(string)));
                    RuleTable.Columns.Add(new DataColumn(ReadText217(), typeof(double)));
                    RuleTable.Columns.Add(new DataColumn(ReadText306(), typeof(string)));
                    RuleTable.Columns.Add(new DataColumn(ReadText307(), typeof(string)));
                    // Extra field columns are added only when the settings list at least one field
                    // name.
                    if (SharePointListExporter.TaskSettings.FieldNameCollection.Count > 0)
                    {
                        await AddFieldColumnsAsync();
                    }
                }
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(taskId, ReadText310(), ReadText311(), new string[] { exception.Message });
            }
            result = true;
            return result;
        }

        protected override async Task CopyDefaultValueIntoMetadataRuleRowAsync()
        {
            try
            {
                // All item values are fetched before the RuleTable check, so the remote calls run
                // even when RuleTable is null and nothing is written; a failure here leaves every
                // cell unchanged.
                string itemName = item.GetName();
                IList<ContentItem> entries = await item.GetSite().GetMembersAsync();
                // The owner is the first site member whose id matches the item's owner id ignoring
                // case; with no match FirstOrDefault yields null.
                string ownerName = entries.Where(IsOwnerEntry).Select(entry => entry.GetDisplayName()).FirstOrDefault();
                ItemDetails author = await item.GetAuthorAsync();
                ItemDetails editor = await item.GetEditorAsync();
                DateTime creationDateTime = Convert.ToDateTime(item.GetCreated());
                DateTime modifiedDateTime = Convert.ToDateTime(item.GetModified());
                if (RuleTable != null)
                {
                    // An existing RuleRow is reused and overwritten; a new one from NewRow is not
                    // added to RuleTable.Rows here.
                    if (RuleRow == null)
                    {
                        RuleRow = RuleTable.NewRow();
                    }
                    RuleRow[ReadText300()] = item.GetIdentifier();
                    RuleRow[ReadText301()] = ownerName;
                    // Each timestamp is stored twice, as its date part and as local time converted
                    // to UTC; for example 14:30 local at UTC+2 gives 12:30 UTC, while the date
                    // cell holds midnight of that day.
                    RuleRow[ReadText293()] = creationDateTime.Date;
                    RuleRow[ReadText302()] = TimeZoneInfo.ConvertTimeToUtc(creationDateTime, TimeZoneInfo.Local);
                    // A null author or editor gives an empty string rather than null.
                    RuleRow[ReadText303()] = author?.Title ?? string.Empty;
                    // The two string columns added before the size column are always written empty
                    // here.
                    RuleRow[ReadText304()] = string.Empty;
                    RuleRow[ReadText305()] = string.Empty;
                    RuleRow[ReadText217()] = await item.GetSizeAsync();
                    RuleRow[ReadText306()] = itemName;
                    RuleRow[ReadText307()] = await item.GetDescriptionAsync();
                    RuleRow[ReadText003()] = modifiedDateTime.Date;
                    RuleRow[ReadText308()] = TimeZoneInfo.ConvertTimeToUtc(modifiedDateTime, TimeZoneInfo.Local);
                    RuleRow[ReadText309()] = editor?.Title ?? string.Empty;
                    // The item type goes through ExportItem.ResolveItemType and is stored in its
                    // string form.
                    RuleRow[ReadText006()] = ExportItem.ResolveItemType(item.GetItemType()).ToString();
                }
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(taskId, ReadText310(), ReadText281(), new string[] { exception.Message });
            }
        }

        protected override void PrepareMetadataRule()
        {
            try
            {
                if (RuleRow != null)
                {
                    // The previous row is deleted and forgotten, so the next fill starts from a
                    // new NewRow.
                    RuleRow.Delete();
                    RuleRow = null;
                }
                if (RuleTable != null)
                {
                    RuleTable.Rows.Clear();
                }
                string text = string.Empty;
                // A non-empty RuleFilter replaces the stored LastItemQuery; otherwise the stored
                // query is reused, or an empty string when none exists.
                if (!string.IsNullOrEmpty(RuleFilter))
                {
                    resultInfo.LastItemQuery = RuleFilter;
                }
                text = resultInfo.LastItemQuery ?? string.Empty;
                // This check looks at text, which holds the filter or the last stored query.
                if (text.Contains(ReadTextAt18902Length90()))
                {
                    filterApplied = true;
                    DateTime d;
                    string tempVersion;
                    // The first stored item's export date and version are used only when at least
                    // one item exists and RecordCount is exactly 1; otherwise DateTime.MinValue
                    // and an empty version are used.
                    if (resultInfo.Items.Count > 0 && resultInfo.RecordCount == 1)
                    {
                        d = resultInfo.Items[0].ExportDate;
                        tempVersion = resultInfo.Items[0].Version;
                    }
                    else
                    {
                        d = DateTime.MinValue;
                        tempVersion = "";
                    }
                    // With a version, the marker becomes a prefix, the formatted date, a middle
                    // text, the version and a closing text; without one, it becomes the prefix,
                    // the date and a different closing text.
                    if (!string.IsNullOrEmpty(tempVersion))
                    {
                        text = text.Replace(ReadTextAt18902Length90(), ReadTextAt17488Length88()
                                                 + d.ToString(ReadTextAt44Length2()) + ReadTextAt12438Length50() + tempVersion + DecodeAt1822Len2());
                    }
                    else
                    {
                        text = text.Replace(ReadTextAt18902Length90(), ReadTextAt17488Length88()
                           + d.ToString(ReadTextAt44Length2()) + ReadTextAt11270Length4());
                    }
                }
                // This check also searches text, which may already have been changed by the first
                // replacement.
                if (text.Contains(ReadTextAt11112Length88()))
                {
                    filterApplied = true;
                    DateTime d;
                    // Both branches build the same shape and differ only in the date: the stored
                    // export date or DateTime.MinValue.
                    if (resultInfo.Items.Count > 0 && resultInfo.RecordCount == 1)
                    {
                        d = resultInfo.Items[0].ExportDate;
                        text = text.Replace(ReadTextAt11112Length88(),
                           ReadTextAt9590Length84() + d.ToString(ReadTextAt44Length2()) + DecodeAt8222Len2());
                    }
                    else
                    {
                        d = DateTime.MinValue;
                        text = text.Replace(ReadTextAt11112Length88(),
                            ReadTextAt9590Length84() + d.ToString(ReadTextAt44Length2()) + DecodeAt8222Len2());
                    }
                }
                // Storing the rewritten text in both places means the next call starts from it,
                // unless RuleFilter is changed in between.
                resultInfo.LastItemQuery = text;
                RuleFilter = text;
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(taskId, ReadText310(), ReadTextAt2788Length38(), new string[] { exception.Message });
            }
            return;
        }

        private bool IsOwnerEntry(ContentItem entry)
        {
            return entry.GetId().Equals(item.GetOwnerId(), StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
