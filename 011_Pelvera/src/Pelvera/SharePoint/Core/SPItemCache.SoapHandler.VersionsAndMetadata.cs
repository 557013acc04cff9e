#region

using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters;
using System.Threading.Tasks;
using Pelvera.SharePoint.Core.GraphService;

#endregion

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Encapsulates all mechanism to access SharePoint properties.
    /// Though the SharePoint client object model was implemented, it is still not flexible enough when compared to the Microsoft SharePoint Service library.
    /// The highlighted drawbacks of the client side object model are as follows.
    /// 1. You cannot access different versions of a page using the client side object model.
    /// 2. Graceful handling of updation of Metadata based on Content type.
    /// 3. File metadata lookup threshold violation.
    ///
    /// Also, there is one drawback that Microsoft itself had acknowledged.
    /// 4. There are multiple web calls when you try to update metadata using the client side object model.
    /// </summary>
    public partial class SPItemCache
    {
        /// <summary>
        /// Uses the SharePoint Soap services to access information
        /// </summary>
        private sealed partial class SoapHandler : HandlerBase, IPropertyLoader<System.Xml.XmlNode>
        {
            /// <summary>
            /// Retrieves all the version information for the VisibleItem
            /// </summary>
            /// <param name="action"></param>
            /// <returns></returns>
            protected internal override async Task GetVersionsAsync(Func<SPItemVersionCache, Task<bool>> action)
            {
                try
                {
                    if (soapItem.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                    {
                        // Document library versions are looked up by item URL. Without a URL no
                        // request is made and the action is never called.
                        if (string.IsNullOrEmpty(url))
                        {
                            Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetVersionsAsync", new string[] { "Item URL was not set. Hence, version stack is ignored" });
                        }
                        else
                        {
                            using (Pelvera.SharePoint.Core.VersionManagement.Versions versions = new Pelvera.SharePoint.Core.VersionManagement.Versions(soapConfigurator))
                            {
                                // Each web service call targets the item's own web, not a
                                // site-wide endpoint.
                                versions.Url = soapItem.ParentWeb.Url + "/_vti_bin/versions.asmx";
                                System.Xml.XmlNode root = await Pelvera.SharePoint.Core.VersionManagement.VersionsHelper.GetVersionInformationAsync(versions, url);
                                foreach (System.Xml.XmlElement version in root.ChildNodes)
                                {
                                    // A version that fails to parse is logged and skipped, so one
                                    // bad entry does not end the enumeration.
                                    try
                                    {
                                        // Only "result" elements describe versions, and other
                                        // child nodes of the response are ignored.
                                        if (version.Name.Equals("result"))
                                        {
                                            // The latest version is already represented by the
                                            // item itself, so it is left out. Returning false from
                                            // the action stops the enumeration.
                                            if (new SPItemVersionCache(soapItem, soapItem.ContainingList, version).IsLatestVersion)
                                            {
                                                continue;
                                            }

                                            if (!await action(new SPItemVersionCache(soapItem, soapItem.ContainingList, version)))
                                            {
                                                break;
                                            }
                                        }
                                    }
                                    catch(Exception e)
                                    {
                                        Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetVersionsAsync", new string[] { "Innerloop", e.Message });
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        using (Pelvera.SharePoint.Core.ListManagement.Lists lists = new Pelvera.SharePoint.Core.ListManagement.Lists(soapConfigurator))
                        {
                            lists.Url = soapItem.ParentWeb.Url + "/_vti_bin/lists.asmx";
                            // The list web service returns one field per call, so three calls are
                            // made: version label, current flag and file reference. A missing
                            // _IsCurrentVersion attribute converts to false, which treats that row
                            // as an earlier version.
                            System.Xml.XmlNode versionsNode = lists.GetVersionCollection(soapItem.ContainingList.ID.ToString(), soapItem.ID, "_UIVersionString");
                            System.Xml.XmlNode isCurrentVersionNode = lists.GetVersionCollection(soapItem.ContainingList.ID.ToString(), soapItem.ID, "_IsCurrentVersion");
                            System.Xml.XmlNode fileRefNode = lists.GetVersionCollection(soapItem.ContainingList.ID.ToString(), soapItem.ID, "FileRef");

                            int rowCount = 0;
                            foreach (System.Xml.XmlElement versionElement in versionsNode.ChildNodes)
                            {
                                rowCount++;

                                int columnCount = 0;
                                foreach (System.Xml.XmlElement currentVersionElement in isCurrentVersionNode.ChildNodes)
                                {
                                    columnCount++;

                                    // Rows of the two version collections are matched by position.
                                    // The Nth version string pairs only with the Nth
                                    // current-version flag, so both responses must list versions
                                    // in the same order. The current version is skipped, so only
                                    // earlier versions reach the action.
                                    if (Convert.ToBoolean(currentVersionElement.Attributes["_IsCurrentVersion"]?.Value) || rowCount != columnCount)
                                    {
                                        continue;
                                    }

                                    // Returning false from the action leaves both loops, so no
                                    // later row reaches the action.
                                    if (!await action(new SPItemVersionCache(soapItem, soapItem.ContainingList, versionElement, fileRefNode.ChildNodes)))
                                    {
                                        return;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (System.Web.Services.Protocols.SoapException sE)
                {
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetVersionsAsync", new string[] { url ?? "Item URL not set", (sE?.Detail?.InnerText ?? "No detailed information") });
                }
                catch (Exception e)
                {
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetVersionsAsync", new string[] { url ?? "Item URL not set", e.Message });
                }
            }

            /// <summary>
            /// Reads the SPFieldValue collection through the SPFieldCache collection. The purpose of this wrapper is to ensure that file metadata lookup threshold
            /// was not violated.
            /// </summary>
            /// <param name="fields"></param>
            /// <returns></returns>
            protected override async Task<System.Collections.Generic.Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync(System.Collections.Generic.IList<SPFieldCache> fields)
            {
                // On any failure the dictionary comes back holding whatever was loaded before the
                // exception, possibly nothing. The method never throws.
                System.Collections.Generic.Dictionary<SPFieldCache, SPFieldValue> values = new System.Collections.Generic.Dictionary<SPFieldCache, SPFieldValue>();
                try
                {
                    // A null argument means all fields of the containing list.
                    if (fields == null)
                        fields = await soapItem.ContainingList.Fields;

                    /// Retrieve all metadata directly for libraries where we have not hit the threshold.
                    System.Xml.XmlDocument document = !soapItem.ContainingList.IsLookupThresholdCaused ? await RetrieveFileMetadataAsync(fields) : null;
                    if (document == null)
                    {
                        Logger.RunVerbose(() => Logger.Current().WriteLine(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[] { url ?? "Item URL Not Set", "Document is null", soapItem.ContainingList.IsLookupThresholdCaused ? "Lookup Threshold Caused" : "" }));

                        /// Configuring threshold violation prevention technique
                        System.Collections.Generic.List<string> builtinFieldInternalNames = new System.Collections.Generic.List<string>() { "ID", "LinkFilename", "FileRef", "Title", "ContentTypeId", "ContentType", "Created", "Modified", "Author", "Editor", "_ModerationStatus", "_UIVersionString", "UniqueId", "_UIVersion", "FSObjType" };
                        // Document libraries expose a file size column, and other lists expose an
                        // attachments flag instead, so only one of the two is requested.
                        builtinFieldInternalNames.Add(soapItem.ContainingList.BaseType == SPBaseType.DocumentLibrary ? "File_x0020_Size" : "Attachments");

                        /// Retrieve internal builtin fields first to start off right
                        System.Collections.Generic.List<SPFieldCache> builtinFields = fields.Where(e => builtinFieldInternalNames.Exists(f => f.Equals(e.InternalName, StringComparison.InvariantCultureIgnoreCase))).ToList();
                        // The builtin fields go first, and as a separate request, so that
                        // ValidateDocument can check the item before any lookup-heavy batch is
                        // sent. If this returns null, nothing is loaded and values stays empty.
                        document = await RetrieveFileMetadataAsync(builtinFields);
                        if (document != null)
                        {
                            ValidateDocument(document);
                            List<SPFieldCache> lookupableFields = new List<SPFieldCache>();
                            int attemptCount = 0;
                            // This counts every field, builtin ones included, because the builtin
                            // fields are fetched again in the batches. The builtin-only document
                            // is used only for validation.
                            int remainingFieldsCount = fields.Count;

                            do
                            {
                                try
                                {
                                    try
                                    {
                                        int currentUnprocessedLookupableFieldCount = 0;
                                        List<SPFieldCache> currentUnprocessedFields = new List<SPFieldCache>();

                                        foreach (SPFieldCache field in fields.Except(lookupableFields))
                                        {
                                            currentUnprocessedFields.Add(field);
                                            // A field is marked as taken before its batch is
                                            // requested, so a batch that throws is not retried.
                                            // Its fields stay missing from the result, and the
                                            // loop still ends.
                                            lookupableFields.Add(field);

                                            /// Build the list of controlled lookup fields to at most six columns as we had run into a lookup threshold violation
                                            /// even when we were within the threshold limit otherwise.
                                            if (IsControlledLookup(field))
                                            {
                                                // The batch stops after the sixth controlled lookup,
                                                // so a batch holds at most six of them plus any
                                                // ordinary fields that came before them. For
                                                // example, with fields A, L1..L7 (all Ls controlled
                                                // lookups), the first batch is A and L1..L6, and the
                                                // next is L7 alone.
                                                if (++currentUnprocessedLookupableFieldCount > 5)
                                                    break;
                                            }
                                        }

                                        if (currentUnprocessedFields.Count > 0)
                                        {
                                            document = await RetrieveFileMetadataAsync(currentUnprocessedFields);
                                            if (document != null)
                                                await Innervalues(document, values);
                                            remainingFieldsCount = remainingFieldsCount - currentUnprocessedFields.Count;
                                        }
                                        currentUnprocessedFields = null;
                                    }
                                    catch (Exception e)
                                    {
                                        Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[] { (url ?? "Item URL Not Set"), e.Message });
                                    }
                                }
                                finally
                                {
                                    // Each pass through the loop increments the attempt count, so
                                    // it is logged whether or not the batch succeeded.
                                    Logger.RunVerbose(() => Logger.Current().WriteLine(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[] { string.Format("The partial metadata load count: {0} and remaining fields count: {1}", (++attemptCount), remainingFieldsCount) }));
                                }
                            } while (remainingFieldsCount > 0 && lookupableFields.Count < fields.Count);

                            lookupableFields = null;
                        }
                    }
                    else
                    {
                        ValidateDocument(document);
                        await Innervalues(document, values);
                    }
                }
                catch (System.Web.Services.Protocols.SoapException sE)
                {
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[] { url ?? "Item URL not set", (sE?.Detail?.InnerText ?? "No detailed information") });
                }
                catch (Exception e)
                {
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[] { e.Message });
                }
                return values;
            }

            /// <summary>
            /// Performance issues like getting the entire attribute collection for a folder as though it is a list item. The response time was approximately 100 ms
            ///  whereas the response time using the lists.asmx web service was 23 ms in an unnoticeably poor network.
            /// Also, for item expansion, we will need to switch onto lookup to convert the id into url to
            ///  1. get the attachments for list items.
            ///  2. get folder object.
            /// </summary>
            /// <returns></returns>
            protected internal override async Task<SPFolderCache> AsFolder()
            {
                try
                {
                    // If mounting fails, the error is logged and null is returned instead of a
                    // partly mounted folder.
                    SPFolderCache folder = new SPFolderCache(soapItem);
                    await folder.MountAsync();
                    return folder;
                }
                catch (Exception e)
                {
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "AsFolder", new string[] { e.Message });
                }
                return null;
            }

            /// <summary>
            /// Asynchronously retrieve the attachment collection of the containing list
            /// </summary>
            /// <returns></returns>
            protected override async Task<System.Collections.Generic.IList<SPAttachmentCache>> GetAttachmentsAsync()
            {
                System.Collections.Generic.List<SPAttachmentCache> attachmentCaches = new System.Collections.Generic.List<SPAttachmentCache>();
                try
                {
                    // Survey lists are never queried, so they always yield an empty collection.
                    if (soapItem.ContainingList.BaseType != SPBaseType.Survey)
                    {
                        using (Pelvera.SharePoint.Core.ListManagement.Lists lists = new Pelvera.SharePoint.Core.ListManagement.Lists(soapConfigurator))
                        {
                            lists.Url = soapItem.ParentWeb.Url + "/_vti_bin/lists.asmx";
                            System.Xml.XmlNode attachments = await Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetAttachmentCollectionAsync(lists, soapItem.ContainingList.ID, soapItem.ID);
                            // A null response means no attachments and is not an error, so the
                            // empty list is returned.
                            if (attachments != null)
                            {
                                foreach (System.Xml.XmlElement currentAttachment in attachments)
                                {
                                    attachmentCaches.Add(new SPAttachmentCache(soapItem, currentAttachment));
                                }
                            }
                        }
                    }
                    // On a SOAP or other failure the exception is logged and the list is still
                    // returned, holding whatever attachments were added before the failure.
                    // Callers never receive null.
                    return attachmentCaches;
                }
                catch (System.Web.Services.Protocols.SoapException sE)
                {
                    Logger.Current().WriteError(soapItem.ContainingList.ID, "SPItemCache.SoapHandler", "GetAttachmentsAsync", new string[] { soapItem.ParentWeb.Url, soapItem.ID, soapItem.ItemUrl ?? string.Empty, (sE.Detail?.InnerText ?? string.Empty), sE.Message });
                }
                catch (Exception e)
                {
                    Logger.Current().WriteError(soapItem.ContainingList.ID, "SPItemCache.SoapHandler", "GetAttachmentsAsync", new string[] { soapItem.ParentWeb.Url, soapItem.ID, soapItem.ItemUrl ?? string.Empty, e.Message });
                }
                return attachmentCaches;
            }
        }
    }
}
