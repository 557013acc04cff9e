/*
 * Rewrites copied workflow artifacts so they refer to lists in the destination web, and picks free
 * file names when files are dropped into the destination list. ChangeWorkflowWebPartFile opens the
 * template's Asp-suffixed file through OpenWorkflowFile, passes the stream to
 * ReplaceListIdsInWebPartForWorkflows, and saves whatever stream comes back. ChangeWorkflowXoml
 * and ChangeWorkflowRules edit an XmlDocument passed by ref. Each list-ID rewrite resolves the old
 * ID in the _sourceWeb field, takes that list's title, and looks up the same title in
 * _destinationWeb. The file-name helpers probe _destinationList with GetFile, driven by
 * _taskSettings, and failures throughout are logged through ErrorLog and mostly swallowed so the
 * caller keeps going.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Xml;
using System.Linq;
using Microsoft.SharePoint.Client;
using SP = Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.DataManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Net;
using Pelvera.Xplica.Core;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.SharePoint.Workflows;
using Pelvera.SharePoint.Permissions;
using Pelvera.SharePoint.Audiences;
using Pelvera.Xplica.SharePoint.Audiences;
using Pelvera.Xplica.SharePoint.WorkflowManagement;
using Pelvera.DMS;
using Pelvera.DMS.SharePointObjectModel;
using Pelvera.XPlica.Exporting.Model.SubSite;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Rewrites list IDs inside the web-part file of one workflow template in targetList.
        /// Returns false only when the file exists but cannot be opened; a missing file, a
        /// successful save, or an exception caught and logged below all return true. sourceWeb is
        /// not read here; lookups go through the _sourceWeb and _destinationWeb fields.
        /// </summary>
        private bool ChangeWorkflowWebPartFile(IXPlicaList targetList, SPWeb sourceWeb, WorkflowDetails detail, string workflowTemplateName)
        {
            try
            {
                // The file name is the template name followed by the Asp constant, and it sits in
                // a folder named after the template under the list's root folder, e.g. template T
                // gives root/T/T plus the Asp constant.
                var contentType = workflowTemplateName + XPlicaConstants.Asp;
                var contentFilePath = targetList.RootFolder.Url + XPlicaConstants.Slash + workflowTemplateName;
                var destinationFile = targetList.GetFile(contentType, contentFilePath + XPlicaConstants.Slash + contentType, true);

                // When the file is absent nothing is written and the method still reports success.
                if (destinationFile.Exists)
                {
                    // Null comes back either from a caught exception or because the pre-2010 size
                    // and buffering check refuses the file.
                    var fileContent = OpenWorkflowFile(destinationFile, targetList);

                    if (fileContent == null)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Label, String.Format(CultureInfo.CurrentCulture, "Failed to get or create Workflow.asp file ({0}_{1}).", detail.Name, workflowTemplateName));
                        return false;
                    }

                    // Update the list IDs in the Workflow templates webpart
                    using (var newContent = ReplaceListIdsInWebPartForWorkflows(detail, workflowTemplateName, fileContent))
                    {

                        // Two SaveBinary overloads: the SPO call passes no publish flag, while
                        // other versions pass _isFilePublishNeeded; the last boolean argument also
                        // differs between them.
                        if (targetList.ParentWeb.Context.Credentials.SpVersion() == SPVersionFamily.SPO)
                        {
                            destinationFile.SaveBinary(newContent, string.Empty, false, true);
                        }
                        else
                        {
                            destinationFile.SaveBinary(newContent, this._isFilePublishNeeded, string.Empty, false, false);
                        }
                    }
                    // ResetStatus runs after the using block, so the stream returned by
                    // ReplaceListIdsInWebPartForWorkflows has already been disposed.
                    destinationFile.ResetStatus();
                }
            }
            catch (Exception ex)
            {
                // Any exception from opening, rewriting or saving lands here, is logged with the
                // workflow and template names, and execution falls through to return true.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Label, String.Format(CultureInfo.CurrentCulture, "Failed to Change the Workflow.asp content ({0}_{1}) - {2}.", detail.Name, workflowTemplateName, ex.Message));
            }
            return true;
        }

        /// <summary>
        /// Builds a readable MemoryStream holding s, encoded with StreamWriter's default UTF-8.
        /// </summary>
        private static Stream GenerateStreamFromString(string s)
        {
            var stream = new MemoryStream();

            // The writer is flushed but not disposed, since disposing a StreamWriter closes the
            // stream it wraps.
            var writer = new StreamWriter(stream);
            writer.Write(s);
            writer.Flush();
            // Rewind after writing so a reader starts at the first byte instead of at the end.
            stream.Position = 0;
            return stream;
        }

        /// <summary>
        /// Opens the existing workflow file, choosing the call by server version. Returns null when
        /// neither branch applies or when opening throws, and the caller treats null as failure.
        /// </summary>
        private Stream OpenWorkflowFile(SPFile destinationFile, IXPlicaList targetList)
        {
            Stream destinationFileStream = null;
            try
            {
                // From SharePoint 2010 upward the binary stream is always used; older versions go
                // to the buffered write-stream path.
                if (targetList.ParentWeb.Context.Credentials.SpVersion() >= SPVersionFamily.Sps2010)
                {
                    destinationFileStream = destinationFile.OpenBinaryStream();
                }
                else if (GetSizeFromBytesToKB(destinationFile.Length()) <= EffectiveBufferingMaxSizeKB || this.EffectiveAllowWriteStreamBuffering)
                {
                    // Reached only below 2010: the file size, converted from bytes to KB, must be
                    // within EffectiveBufferingMaxSizeKB unless EffectiveAllowWriteStreamBuffering
                    // is set; otherwise no stream is opened and null is returned.
                    destinationFileStream = destinationFile.OpenWriteStream(true, ApplicationProtocolLayerType.Http11);
                }
            }
            catch (Exception ex)
            {
                // The exception is logged and swallowed, so destinationFileStream stays null.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Label, String.Format(CultureInfo.CurrentCulture, "Cannot open the file - {0}.", ex.Message));
            }

            return destinationFileStream;
        }

        /// <summary>
        /// Rewrites list-ID attributes in a workflow XOML document in place; doc is edited directly
        /// and, on the SPO-to-newer path, its InnerXml is replaced. Lookups use the _sourceWeb and
        /// _destinationWeb fields, while missing lists are created in targetWeb. The sourceWeb
        /// parameter is not read.
        /// </summary>
        private void ChangeWorkflowXoml(WorkflowDetails wfDetail, SPWeb sourceWeb, SPWeb targetWeb, IXPlicaList targetList, string workflowTemplateName, ref XmlDocument doc)
        {
            try
            {
                var sourceList = this._sourceWeb.GetListByName(wfDetail.TaskListTitle);

                // Prefixes Wf, Ns0 and Ns1 are bound to different URIs depending on whether the
                // source web is SPO, so the same XPath filter constants resolve against whichever
                // schema applies; Ns2 is bound the same way in both cases.
                var nsmgr = new XmlNamespaceManager(doc.NameTable);
                if (_sourceWeb.Context.Credentials.SpVersion() == SPVersionFamily.SPO)
                {
                    nsmgr.AddNamespace(XPlicaConstants.Wf, XPlicaConstants.OfficeWFX2006);
                    nsmgr.AddNamespace(XPlicaConstants.Ns0, XPlicaConstants.OfficeClsID4);
                    nsmgr.AddNamespace(XPlicaConstants.Ns1, XPlicaConstants.TaskProcessXML);
                }
                else
                {
                    nsmgr.AddNamespace(XPlicaConstants.Wf, XPlicaConstants.OfficeWfx2005);
                    nsmgr.AddNamespace(XPlicaConstants.Ns0, XPlicaConstants.OfficeClsID3);
                    nsmgr.AddNamespace(XPlicaConstants.Ns1, XPlicaConstants.SupportListXML);
                }
                nsmgr.AddNamespace(XPlicaConstants.Ns2, XPlicaConstants.ActivityModelXML);
                XmlNodeList listNodes = doc.SelectNodes(XPlicaConstants.SelectNodesFilter1, nsmgr);//selecting all "Workflow" nodes in xoml     
                XmlNodeList listActivity = doc.SelectNodes(XPlicaConstants.SelectNodesFilter2, nsmgr); //to change the list id
                XmlNodeList policyNodes = doc.SelectNodes(XPlicaConstants.PolicyFilter1, nsmgr); //to change the policy id
                // The three node sets go through the same rewrite, in the order activities, policy
                // nodes, then Workflow nodes. For each attribute whose name ends with the ListId
                // constant and whose value is non-empty and lacks the More constant, the old ID is
                // resolved in the source web, the same-titled list is found in the destination,
                // and the attribute becomes that list's ID, upper-cased and braced.
                foreach (XmlNode activity in listActivity)
                {
                    // Only attribute values are changed, never added or removed, so the Attributes
                    // collection can be walked while editing.
                    foreach (XmlAttribute item in activity.Attributes)
                    {
                        // Each attribute has its own try, so a failed lookup or creation is logged
                        // and the loop moves on to the next attribute.
                        try
                        {
                            if (item.Name.EndsWith(XPlicaConstants.ListId))
                            {
                                if  (!string.IsNullOrEmpty(item.Value) && !item.Value.Contains(XPlicaConstants.More))
                                {
                                    string listGuid = item.Value.Replace(XPlicaConstants.OpenBraces, "");
                                    IXPlicaList oListOrigInOriginalWeb = _sourceWeb.GetListById(listGuid);
                                    // Matching is by title: a destination list counts as the same
                                    // list when its title equals the source list's title.
                                    IXPlicaList oListOrigInNewWeb = _destinationWeb.GetListByName(oListOrigInOriginalWeb.GetTitle());
                                    if (oListOrigInNewWeb != null)
                                    {
                                        // The Guid is upper-cased, so a destination Id 1a2b... is
                                        // written as 1A2B..., wrapped in the OpenBraces and
                                        // CloseBraces constants.
                                        item.Value = XPlicaConstants.OpenBraces + oListOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                    }
                                    else
                                    {
                                        // No list with that title exists in the destination yet,
                                        // so one is created from the source list in targetWeb; if
                                        // CreateList returns null the attribute keeps its old
                                        // value and the failure is logged.
                                        oListOrigInNewWeb = CreateList(targetWeb, oListOrigInOriginalWeb);
                                        if (oListOrigInNewWeb != null)
                                        {
                                            item.Value = XPlicaConstants.OpenBraces + oListOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, string.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.WIKIPAGE_LIST_EXPORT_ERROR, ListConstants.OriginalListTitle, oListOrigInOriginalWeb.GetTitle()));
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "ChangeWorkflowXoml failed - {0} ({1}).", item.Value, ex.Message));
                        }
                    }
                }



                // Policy nodes get the same per-attribute rewrite as the activity nodes above.
                foreach (XmlNode node in policyNodes)
                {
                    foreach (XmlAttribute attribute in node.Attributes)
                    {
                        try
                        {
                            if (attribute.Name.EndsWith(XPlicaConstants.ListId))
                            {
                                if (!string.IsNullOrEmpty(attribute.Value) && !attribute.Value.Contains(XPlicaConstants.More))
                                {
                                    string listGuid = attribute.Value.Replace(XPlicaConstants.OpenBraces, "");
                                    IXPlicaList listOrigInOriginalWeb = _sourceWeb.GetListById(listGuid);
                                    IXPlicaList listOrigInNewWeb = _destinationWeb.GetListByName(listOrigInOriginalWeb.GetTitle());
                                    if (listOrigInNewWeb != null)
                                    {
                                        attribute.Value = XPlicaConstants.OpenBraces + listOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                    }
                                    else
                                    {
                                        listOrigInNewWeb = CreateList(targetWeb, listOrigInOriginalWeb);
                                        if (listOrigInNewWeb != null)
                                        {
                                            attribute.Value = XPlicaConstants.OpenBraces + listOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, string.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.WIKIPAGE_LIST_EXPORT_ERROR, ListConstants.OriginalListTitle, listOrigInOriginalWeb.GetTitle()));
                                        }

                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "ChangeWorkflowXoml failed - {0} ({1}).", attribute.Value, ex.Message));
                        }
                    }
                }
                // Workflow nodes get the same per-attribute rewrite.
                foreach (XmlNode node in listNodes)
                {
                    foreach (XmlAttribute attribute in node.Attributes)
                    {
                        try
                        {
                            if (attribute.Name.EndsWith(XPlicaConstants.ListId))
                            {
                                if (!string.IsNullOrEmpty(attribute.Value) && !attribute.Value.Contains(XPlicaConstants.More))
                                {
                                    string listGuid = attribute.Value.Replace(XPlicaConstants.OpenBraces, "");
                                    IXPlicaList listOrigInOriginalWeb = _sourceWeb.GetListById(listGuid);
                                    IXPlicaList listOrigInNewWeb = _destinationWeb.GetListByName(listOrigInOriginalWeb.GetTitle());
                                    if (listOrigInNewWeb != null)
                                    {
                                        attribute.Value = XPlicaConstants.OpenBraces + listOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                    }
                                    else
                                    {
                                        listOrigInNewWeb = CreateList(targetWeb, listOrigInOriginalWeb);
                                        if (listOrigInNewWeb != null)
                                        {
                                            attribute.Value = XPlicaConstants.OpenBraces + listOrigInNewWeb.Id.ToString().ToUpper() + XPlicaConstants.CloseBraces;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, string.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.WIKIPAGE_LIST_EXPORT_ERROR, ListConstants.OriginalListTitle, listOrigInOriginalWeb.GetTitle()));
                                        }

                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "ChangeWorkflowXoml failed - {0} ({1}).", attribute.Value, ex.Message));
                        }
                    }
                }

                //Office 365 incompatible xml properties
                if (_sourceWeb.Context.Credentials.SpVersion() == SPVersionFamily.SPO && targetWeb.Context.Credentials.SpVersion() > SPVersionFamily.SPO)
                {
                    // Applies only when the source is SPO and the target's version family ranks
                    // above SPO: each occurrence of the Http24 constant in the serialized document
                    // is replaced with the SourceWebUrl constant. Assigning InnerXml reparses the
                    // document, and because it runs after the attribute edits, those edits are
                    // part of the text it reads.
                    doc.InnerXml = doc.InnerXml.Replace(XPlicaConstants.Http24, XPlicaConstants.SourceWebUrl);
                }
            }
            catch (Exception ex)
            {
                // Failures outside a single attribute, such as namespace setup or the InnerXml
                // reparse, are logged here, and the document keeps whatever edits were already
                // made.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "Error in the ChangeWorkFlowXoml- {0} ({1}).", wfDetail.Name, workflowTemplateName, ex.Message));
            }
        }

        /// <summary>
        /// Edits a workflow rules document in place: each attribute named Value, compared
        /// case-insensitively, on the nodes selected by PolicyFilter1 has the Http24 constant
        /// replaced with the SourceWebUrl constant. Unlike ChangeWorkflowXoml, this runs regardless
        /// of server version.
        /// </summary>
        private void ChangeWorkflowRules(WorkflowDetails wfDetail, string workflowTemplateName, ref XmlDocument doc)
        {
            try
            {
                // Here Wf and Ns0 are bound to rule namespaces and Ns1 to the 2006 workflow
                // namespace, so PolicyFilter1 resolves against different URIs than in
                // ChangeWorkflowXoml.
                var nsmgr = new XmlNamespaceManager(doc.NameTable);

                nsmgr.AddNamespace(XPlicaConstants.Wf, XPlicaConstants.RulesWorkflowNamespace);
                nsmgr.AddNamespace(XPlicaConstants.Ns0, XPlicaConstants.RulesClrNamespace);
                nsmgr.AddNamespace(XPlicaConstants.Ns1, XPlicaConstants.OfficeWFX2006);

                XmlNodeList ruleNodes = doc.SelectNodes(XPlicaConstants.PolicyFilter1, nsmgr);

                foreach (XmlNode node in ruleNodes)
                {
                    foreach (XmlAttribute attribute in node.Attributes)
                    {
                        try
                        {
                            // Empty values are skipped; a Value attribute without the Http24 text
                            // is written back as the same string.
                            if (string.Equals(attribute.Name, XPlicaConstants.Value, StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(attribute.Value))
                            {
                                attribute.Value = attribute.Value.Replace(XPlicaConstants.Http24, XPlicaConstants.SourceWebUrl);
                            }
                        }

                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "ChangeWorkflowRules failed - {0} ({1}).", attribute.Value, ex.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, "Error in the ChangeWorkflowRules- {0} ({1}).", wfDetail.Name, workflowTemplateName, ex.Message));
            }
        }

        /// <summary>
        /// Rewrites each ListId attribute in the web-part text to the ID of the same-titled
        /// destination list. Returns a new MemoryStream holding the UTF-8 text when at least one ID
        /// changed; otherwise it returns conten itself, rewound to position 0, which needs a
        /// seekable stream. An unresolved ID keeps its original text.
        /// </summary>
        private Stream ReplaceListIdsInWebPartForWorkflows(WorkflowDetails wfDetail, string workflowTemplateName, Stream conten)
        {
            try
            {
                string str = string.Empty;
                bool bFileChanged = false;

                // Read the file into a string; the reader leaves the stream open, as it may be returned
                using (var reader = new StreamReader(conten, Encoding.UTF8, true, 1024, true))
                {
                    str = reader.ReadToEnd();

                    // IgnoreCase lets lower-case hex digits and any casing of ListId match; the
                    // pattern contains no dot, so Singleline does not change what it matches.
                    const RegexOptions options = RegexOptions.IgnoreCase | RegexOptions.Compiled | RegexOptions.Singleline | RegexOptions.CultureInvariant;
                    var r1 = new Regex(@"ListId=""\{[0-9A-F]{8}-([0-9A-F]{4}-){3}[0-9A-F]{12}\}""", options);//matching Listid="guid"

                    MatchCollection mCol1;
                    Match m1;
                    mCol1 = r1.Matches(str);

                    string replaceString = string.Empty;

                    if (mCol1.Count > 0)
                    {
                        // Matches are handled from last to first, so removing and reinserting text
                        // at one match never shifts the Index of earlier matches, even when the
                        // replacement has a different length.
                        for (int mColCount = mCol1.Count - 1; mColCount >= 0; mColCount--)
                        {
                            m1 = mCol1[mColCount];
                            // The matched text is cut first, and something is always put back at
                            // the same index: the replacement, the original value on a miss, or
                            // the original value after an exception.
                            str = str.Remove(m1.Index, m1.Length);
                            try
                            {
                                // Strips the prefix constant, then trims trailing brace and quote
                                // characters, leaving the bare GUID text for the lookup.
                                string listGuid = m1.Value.Replace(XPlicaConstants.ListIdOpenBraces, "").TrimEnd(new[] { '}', '"' });
                                if (!string.IsNullOrEmpty(listGuid))
                                {
                                    IXPlicaList sourceList1 = this._sourceWeb.GetListById(listGuid);
                                    IXPlicaList destinationList1 = this._destinationWeb.GetListByName(sourceList1.GetTitle());

                                    if (destinationList1 != null)
                                    {
                                        // Rebuilt with the ListId brace constants around the
                                        // upper-cased destination Guid; bFileChanged records that
                                        // the text now differs.
                                        replaceString = XPlicaConstants.ListIdOpenBraces + destinationList1.Id.ToString().ToUpper() + XPlicaConstants.ListIdCloseBraces;
                                        str = str.Insert(m1.Index, replaceString);
                                        bFileChanged = true;
                                    }
                                    else
                                    {
                                        // No same-titled list exists in the destination, so the
                                        // original attribute text goes back unchanged.
                                        str = str.Insert(m1.Index, m1.Value);
                                    }

                                }
                                else
                                {
                                    str = str.Insert(m1.Index, m1.Value);
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failed lookup is logged and the original text restored, so one
                                // bad ID does not stop the remaining matches from being processed.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.ERROR_IN_REPLACE_LIST_IDS_WEB_PART_FOR_WORKFLOWS, wfDetail.Name, workflowTemplateName, ex.Message));
                                str = str.Insert(m1.Index, m1.Value);
                            }
                        }
                    }
                }

                // Rewinds the input even when it is replaced below; this must come after the
                // reader has finished.
                conten.Position = 0;
                // File has been updated, so need to replace a FileStream with a MemoryStream to trigger the file save
                if (bFileChanged)
                {
                    // A new stream is built only when at least one ID was replaced. Otherwise the
                    // stream passed in is returned unchanged, rewound to its first byte.
                    conten = new MemoryStream(Encoding.UTF8.GetBytes(str));
                }
            }
            catch (Exception ex)
            {
                // If anything throws outside the per-match handler, conten is returned as is, with
                // its position wherever reading stopped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.Label, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.ERROR_IN_REPLACE_LIST_IDS_WEB_PART_FOR_WORKFLOWS, wfDetail.Name, workflowTemplateName, ex.Message));
            }
            return conten;
        }
        #region Drop off
        /// <summary>
        /// Finds a free name in _destinationList for a dropped file by wrapping its base name in
        /// the task's prepend and append text. When either text contains the DateTimeVariable
        /// token, the token is replaced by the loop counter i, so each attempt yields a different
        /// name. Returns the last probed file, or destinationFile unchanged when the row count is
        /// zero or below.
        /// </summary>
        private SPFile GetDestinationFileWithPrependText(SPFile destinationFile, SPFolder destinationFolder)
        {
            string destiFileName = destinationFile.Name;
            SPFile file = destinationFile;
            string extension = null;

            try
            {
                if (this._taskSettings.FileOptions.PrependText.Contains(XPlicaConstants.DateTimeVariable) || this._taskSettings.FileOptions.AppendText.Contains(XPlicaConstants.DateTimeVariable))
                {
                    // The starting bound is the total row count of the export items; it only grows
                    // inside the loop.
                    long rowCount = this._taskSettings.ExportItems.GetTotalRowCount();
                    for (int i = 1; i <= rowCount; i++)
                    {
                        // The extension, dot included, is split off only when the name has a dot;
                        // otherwise extension stays null and appending it adds nothing.
                        if (destiFileName.IndexOf('.') >= 0)
                        {
                            extension = destiFileName.Substring(destiFileName.LastIndexOf('.'));
                            destiFileName = destiFileName.Substring(0, destiFileName.LastIndexOf('.'));
                        }

                        // Example: with prepend text P_ followed by the token and an empty append
                        // text, report.docx on pass i = 1 becomes P_1report.docx.
                        destiFileName = string.Format(CultureInfo.CurrentCulture, "{0}{1}{2}", this._taskSettings.FileOptions.PrependText.Replace(XPlicaConstants.DateTimeVariable, i.ToString()), destiFileName, this._taskSettings.FileOptions.AppendText.Replace(XPlicaConstants.DateTimeVariable, i.ToString()));

                        // Whitespace at either end is trimmed before the extension is reattached.
                        destiFileName = destiFileName.Trim() + extension;

                        file = this._destinationList.GetFile(destiFileName, destinationFolder.Url + XPlicaConstants.Slash + destiFileName, true);
                        if (file.Exists)
                        {
                            // An existing file raises the loop bound by one, so probing continues
                            // with the next counter; the first name that does not exist ends the
                            // loop through break.
                            rowCount = rowCount + 1;//alternate file name 
                        }
                        else if (!file.Exists)
                        {
                            break;
                        }
                    }
                }
                else
                {
                    long rowCount = this._taskSettings.ExportItems.GetTotalRowCount();
                    for (int i = 1; i <= rowCount; i++)
                    {
                        if (destiFileName.IndexOf('.') >= 0)
                        {
                            extension = destiFileName.Substring(destiFileName.LastIndexOf('.'));
                            destiFileName = destiFileName.Substring(0, destiFileName.LastIndexOf('.'));
                        }

                        // This branch does no trimming, unlike the token branch.
                        destiFileName = string.Format(CultureInfo.CurrentCulture, "{0}{1}{2}", this._taskSettings.FileOptions.PrependText, destiFileName, this._taskSettings.FileOptions.AppendText);
                        destiFileName += extension;

                        file = this._destinationList.GetFile(destiFileName, destinationFolder.Url + XPlicaConstants.Slash + destiFileName, true);
                        if (file.Exists)
                        {
                            rowCount = rowCount + 1;//alternate file name 
                        }
                        else if (!file.Exists)
                        {
                            break;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors are logged under ProcessTypeCaption, and the most recently probed file,
                // or the input file, is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.ProcessTypeCaption, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.MERGE_IN_ITEM_FAILED, ex.Message));
            }

            return file;
        }

        /// <summary>
        /// String overload of the same naming search: it starts from fileName, probes the same way,
        /// and returns the Name of the last file GetFile returned. Unlike the SPFile overload, it
        /// splits off the extension without first checking for a dot.
        /// </summary>
        private string GetDestinationFileWithPrependText(string fileName, SPFolder destinationFolder)
        {
            string destiFileName = fileName;
            SPFile file = null;
            try
            {
                if (this._taskSettings.FileOptions.PrependText.Contains(XPlicaConstants.DateTimeVariable) || this._taskSettings.FileOptions.AppendText.Contains(XPlicaConstants.DateTimeVariable))
                {
                    long rowCount = this._taskSettings.ExportItems.GetTotalRowCount();
                    for (int i = 1; i <= rowCount; i++)
                    {
                        // Everything from the last dot onward, dot included, is taken as the
                        // extension.
                        string extension = destiFileName.Substring(destiFileName.LastIndexOf('.'));

                        destiFileName = string.Format(CultureInfo.CurrentCulture, "{0}{1}{2}", this._taskSettings.FileOptions.PrependText.Replace(XPlicaConstants.DateTimeVariable, i.ToString()), destiFileName.Substring(0, destiFileName.LastIndexOf('.')), this._taskSettings.FileOptions.AppendText.Replace(XPlicaConstants.DateTimeVariable, i.ToString()));
                        destiFileName += extension;

                        file = this._destinationList.GetFile(destiFileName, destinationFolder.Url + XPlicaConstants.Slash + destiFileName, true);
                        if (file.Exists)
                        {
                            rowCount = rowCount + 1;//alternate file name 
                        }
                        else if (!file.Exists)
                        {
                            break;
                        }
                    }
                }
                else
                {
                    long rowCount = this._taskSettings.ExportItems.GetTotalRowCount();
                    for (int i = 1; i <= rowCount; i++)
                    {
                        string extension = destiFileName.Substring(destiFileName.LastIndexOf('.'));

                        destiFileName = string.Format(CultureInfo.CurrentCulture, "{0}{1}{2}", this._taskSettings.FileOptions.PrependText, destiFileName.Substring(0, destiFileName.LastIndexOf('.')), this._taskSettings.FileOptions.AppendText);
                        destiFileName += extension;

                        file = this._destinationList.GetFile(destiFileName, destinationFolder.Url + XPlicaConstants.Slash + destiFileName, true);
                        if (file.Exists)
                        {
                            rowCount = rowCount + 1;//alternate file name 
                        }
                        else if (!file.Exists)
                        {
                            break;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.ProcessTypeCaption, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.MERGE_IN_ITEM_FAILED, ex.Message));
            }

            return file.Name;
        }

        /// <summary>
        /// Checks whether fileName exists under folderUrl in _destinationList and returns false
        /// when the lookup throws. The file object is disposed in finally on both paths, which runs
        /// before the value returned inside try reaches the caller.
        /// </summary>
        private bool IsFileAlreadyExists(string fileName, string folderUrl)
        {
            bool isExists = false;
            SPFile destinationFile = null;

            try
            {
                destinationFile = this._destinationList.GetFile(fileName, folderUrl + XPlicaConstants.Slash + fileName, true);
                isExists = destinationFile.Exists;
                return isExists;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.ProcessTypeCaption, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.IS_FILE_ALREADY_EXISTS_FAILED, ex.Message));
            }
            finally
            {
                if (destinationFile != null)
                {
                    ((IDisposable)destinationFile).Dispose();
                    destinationFile = null;
                }
            }
            return isExists;
        }

        /// <summary>
        /// Builds an alternate name by inserting a tag between the base name and the extension,
        /// stores the result in _alternateFileName and also returns it. The tag comes from
        /// AlternateFileNameTag with the task-name, date and number tokens filled in; an empty
        /// setting gives an empty tag, so the name comes back unchanged for counts up to 10.
        /// </summary>
        private string GetAlternateFileName(string fileName, int count)
        {
            string dateTimeFormat = string.Empty;
            string fileExtension = string.Empty;
            string updatedFileName = string.Empty;
            // Cleared first, so on an exception the method returns an empty string rather than a
            // name left over from an earlier call.
            this._alternateFileName = string.Empty;
            try
            {
                // Only the last dot splits the name, so archive.tar.gz becomes archive.tar plus
                // .gz.
                if (fileName.Contains(XPlicaConstants.Dot))
                {
                    fileExtension = fileName.Substring(fileName.LastIndexOf(XPlicaConstants.Dot));
                    updatedFileName = fileName.Substring(0, fileName.LastIndexOf(XPlicaConstants.Dot));
                }
                else
                {
                    updatedFileName = fileName;
                }

                if (!string.IsNullOrEmpty(this._taskSettings.ItemOptions.AlternateFileNameTag))
                {
                    dateTimeFormat = this._taskSettings.ItemOptions.AlternateFileNameTag;

                    dateTimeFormat = dateTimeFormat.Replace(XPlicaConstants.TaskNameVariable, this._taskSettings.TaskName);
                    dateTimeFormat = dateTimeFormat.Replace(XPlicaConstants.DateVariable, DateTime.Now.ToString(XPlicaConstants.DateTimeArgs));
                    dateTimeFormat = dateTimeFormat.Replace(XPlicaConstants.NumberVariable, count.ToString());
                }

                // Beyond ten attempts the configured tag, counter included, is dropped and only
                // the current time formatted with DateTimeArgs is used. Example: report.docx with
                // count 11 gives report, then that timestamp, then .docx.
                if (count > 10)
                {
                    dateTimeFormat = DateTime.Now.ToString(XPlicaConstants.DateTimeArgs);
                }

                this._alternateFileName = updatedFileName + dateTimeFormat + fileExtension;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.ProcessTypeCaption, String.Format(CultureInfo.CurrentCulture, XPlicaResources.Resources.GET_ALTERNATE_NAME_FAILED, ex.Message));
            }

            return this._alternateFileName;
        }
        #endregion
    }
}
