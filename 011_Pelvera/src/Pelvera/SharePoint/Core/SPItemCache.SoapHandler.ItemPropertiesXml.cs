/*
 * Fetches one list item's field values as XML through the SharePoint lists.asmx SOAP service.
 * GetItemPropertiesXmlAsync first asks GetPropertiesAsync for all requested fields in one query.
 * If that call meets one of two specific SOAP error codes, GetPropertiesAsync sets the list's
 * IsLookupThresholdCaused flag. The caller then queries the fields in batches that each hold at
 * most six lookup fields, and merges every batch into the first batch's document. The flag is kept
 * on the containing list, so later items in that list go straight to batching.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.SharePoint.Core.ListManagement;

namespace Pelvera.SharePoint.Core
{
    public partial class SPItemCache
    {
        private sealed partial class SoapHandler : HandlerBase, IPropertyLoader<XmlNode>
        {
            /// <summary>
            /// Returns the item's properties XML as a string, or an empty string when an exception
            /// is caught and logged.
            /// </summary>
            protected override async Task<string> GetItemPropertiesXmlAsync(IList<SPFieldCache> fields)
            {
                try
                {
                    // A null field list means every field of the containing list.
                    if (fields == null)
                    {
                        fields = await Item.ContainingList.Fields;
                    }
                    XmlDocument document;
                    // When an earlier item already set the flag, the one-shot query is skipped
                    // because it would fail the same way.
                    if (Item.ContainingList.IsLookupThresholdCaused)
                    {
                        document = null;
                    }
                    else
                    {
                        document = await GetPropertiesAsync(fields);
                    }
                    // The flag can also have been set during the GetPropertiesAsync call just
                    // above, which returned null.
                    if (document == null && Item.ContainingList.IsLookupThresholdCaused)
                    {
                        int num = fields.Count;
                        List<SPFieldCache> completedFields = new List<SPFieldCache>();
                        // Each call takes the not-yet-completed fields in order and stops right
                        // after adding the sixth lookup field. With 20 fields holding 8 lookups,
                        // the first batch runs to the 6th lookup and the second batch takes the
                        // rest. The batch's fields count as completed even when GetPropertiesAsync
                        // returns null.
                        Func<Task<XmlDocument>> loadNextFieldsAsync = async () =>
                        {
                            int lookupCount = 0;
                            List<SPFieldCache> readyToProcessFields = new List<SPFieldCache>();
                            foreach (SPFieldCache field in fields.Except(completedFields))
                            {
                                readyToProcessFields.Add(field);
                                if (IsLookupField(field))
                                {
                                    lookupCount++;
                                }
                                if (lookupCount > 5)
                                {
                                    break;
                                }
                            }
                            if (readyToProcessFields.Count > 0)
                            {
                                XmlDocument partialDocument = await GetPropertiesAsync(readyToProcessFields);
                                completedFields.AddRange(readyToProcessFields);
                                return partialDocument;
                            }
                            return null;
                        };
                        // The lambda captures the variable document rather than its current null
                        // value, so merges go into the first batch assigned on the next line.
                        Func<XmlDocument, int> mergeDocument = partialDocument => MergePropertiesDocument(document, partialDocument);
                        // The first batch becomes the base document, and every later batch is
                        // merged into it.
                        document = await loadNextFieldsAsync();
                        XmlDocument result = await loadNextFieldsAsync();
                        // The loop ends on a null batch, which means no fields are left or a query
                        // failed, or once every field has been completed.
                        while (result != null)
                        {
                            mergeDocument(result);
                            if (completedFields.Count >= num)
                            {
                                break;
                            }
                            result = await loadNextFieldsAsync();
                        }
                        return document.OuterXml;
                    }
                    return document.OuterXml;
                }
                catch (Exception ex)
                {
                    DebugHelper.GetInstance().WriteError(Item.ContainingList.ID, "SPItemCache.SoapHandler", "GetItemPropertiesXmlAsync", Item.ParentWeb.Url, Item.ID, Item.ItemUrl ?? string.Empty, ex.Message);
                }
                return string.Empty;
            }

            /// <summary>
            /// Builds a CAML query for the single item whose ID equals ItemId. It stores the raw
            /// response in PropertiesXml and returns it parsed as an XmlDocument, or null on any
            /// failure.
            /// </summary>
            private async Task<XmlDocument> GetPropertiesAsync(IList<SPFieldCache> fields)
            {
                // Used only as the location text in log entries.
                string itemUrlOrMessage = ItemUrl ?? "Item Url Not Set";
                // Stays 0 in the final debug line if the failure happens before the fields are
                // counted.
                int fieldCount = 0;
                try
                {
                    XmlDocument xmlDocument = new XmlDocument();
                    XmlElement element = xmlDocument.CreateElement("Query");
                    XmlElement element2 = xmlDocument.CreateElement("QueryOptions");
                    XmlElement element3 = xmlDocument.CreateElement("ViewFields");
                    if (fields == null)
                    {
                        fields = await Item.ContainingList.Fields;
                    }
                    fieldCount = fields.Count;
                    string fieldref = string.Empty;
                    StringBuilder stringBuilder = new StringBuilder();
                    foreach (SPFieldCache @field in fields)
                    {
                        fieldref = @field.InternalName;
                        // FileSizeDisplay is requested under the File_x0020_Size column name
                        // instead.
                        if (@field.InternalName == "FileSizeDisplay")
                        {
                            fieldref = "File_x0020_Size";
                        }
                        stringBuilder.Append($"{"<FieldRef Name='"}{fieldref}{"'/>"}");
                    }
                    element3.InnerXml = stringBuilder.ToString();
                    // The Where clause limits the query to the one item. Override='TRUE' makes the
                    // ordering replace the view's own order.
                    element.InnerXml = "<OrderBy Override='TRUE'><FieldRef Name='ID' Ascending='TRUE' /></OrderBy><Where><Eq><FieldRef Name ='ID'/><Value Type='Number'>" + ItemId + "</Value></Eq></Where>";
                    // Asks for UTC dates and only the listed columns. RecursiveAll lets the query
                    // find the item inside folders.
                    element2.InnerXml = "<DateInUtc>TRUE</DateInUtc><IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns><ViewAttributes Scope=\"RecursiveAll\" />";
                    using (Pelvera.SharePoint.Core.ListManagement.Lists listsService = new Pelvera.SharePoint.Core.ListManagement.Lists(RequestConfigurator))
                    {
                        // The service is addressed at the item's parent web, not at the site root.
                        listsService.Url = Item.ParentWeb.Url + "/_vti_bin/lists.asmx";
                        XmlNode listItems = await ListsHelper.GetListItemsAsync(listsService, Item.ContainingList.ID.ToString(), "", element, element3, element2);
                        PropertiesXml = listItems.OuterXml;
                        XmlDocument xmlDocument2 = new XmlDocument();
                        // The response node is reparsed with an XML declaration so callers get a
                        // standalone document.
                        xmlDocument2.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" + listItems.OuterXml);
                        return xmlDocument2;
                    }
                }
                catch (WebException ex)
                {
                    DebugHelper.GetInstance().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetPropertiesAsync", "Web Exception", itemUrlOrMessage, ex.Message);
                }
                catch (SoapException ex2)
                {
                    // Logs the SOAP detail text. The detail is then inspected to see whether the
                    // failure is a threshold error.
                    DebugHelper.GetInstance().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetPropertiesAsync", "Soap Exception", itemUrlOrMessage, ex2?.Detail?.InnerText ?? "No detailed information");
                    if (ex2.Detail != null)
                    {
                        XmlDocument xmlDocument3 = new XmlDocument();
                        xmlDocument3.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" + ex2.Detail.OuterXml);
                        // Reads the errorcode child of the detail root, which is null when the
                        // element is absent.
                        var code = (xmlDocument3.DocumentElement?["errorcode"]);
                        if (code == null)
                        {
                            DebugHelper.GetInstance().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetPropertiesAsync", itemUrlOrMessage, "It is no threshold exception");
                        }
                        else if (string.Equals(code.InnerText, "0x80070024", StringComparison.InvariantCultureIgnoreCase) 
                            || string.Equals(code.InnerText, "0x80070093", StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Marks the whole list so that GetItemPropertiesXmlAsync switches to
                            // batched field queries.
                            Item.ContainingList.IsLookupThresholdCaused = true;
                        }
                    }
                }
                catch (Exception ex3)
                {
                    DebugHelper.GetInstance().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetPropertiesAsync", itemUrlOrMessage, ex3.Message);
                }
                // Every failure path reaches here and returns null.
                DebugHelper.ShowMethodDebugInfo(delegate
                {
                    DebugHelper.GetInstance().WriteLine(Guid.Empty, "SPItemCache.SoapHandler", "GetPropertiesAsync", itemUrlOrMessage, $"The overall field count is {fieldCount}");
                });
                return null;
            }
        }
    }
}
