/*
 * Supplies helpers that the partial TaskRunnerCore class uses while copying content from a source
 * web to a destination web: term set lookup, navigation URL rewriting, template mapping and
 * workflow association rewriting. Term sets are read through the SharePoint client object model,
 * one ExecuteQuery round trip per level, and flattened into a list. Navigation nodes in the shared
 * _quickLaunchNodes and _topLinkNodes dictionaries are changed in place. The three mapping methods
 * read the user's template pairs from _listTemplateOptionsManager; on a match they fill the shared
 * _action* fields and call TrackImportProcess. Workflow association XML is rewritten so its group
 * IDs and logon names point at destination principals.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Xml;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.SharePointObjects;
using Pelvera.SharePoint.Remoting.SharePointObjects.MemberShip;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Web = Pelvera.SharePoint.Remoting.SPWeb;
using TermSetInformation = Pelvera.SharePoint.Remoting.TaxonomyDetails;
using NodeItem = Pelvera.SharePoint.Remoting.NavigationNodes;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        ///     Fetches the information about Term stores
        /// </summary>
        public List<TermSetInformation> GetTermSetInformation(Web destinationWeb)
        {
            // Filled across all term stores and returned even when a failure stops loading
            // partway, so a caller can get a partial or empty list instead of an exception.
            var termSetInformation = new List<TermSetInformation>();
            // The context targets the destination web's URL and is disposed when the block exits,
            // after every query below has run.
            using (ClientContext clientContext = _destinationRequestManager.CreateClientContext(destinationWeb.GetURL()))
            {
                try
                {
                    // Only the session object is obtained here; its TermStores collection stays
                    // empty until the Load and ExecuteQuery pair below fetches it.
                    TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(clientContext);
                    // These carry the current store's name and id down into the nested loops, so
                    // every row built there records which store it came from.
                    string termStoreName = string.Empty;
                    string termStoreId = string.Empty;
                    clientContext.Load(taxonomySession.TermStores);
                    clientContext.ExecuteQuery();
                    // Each level needs its own round trip: one for the stores, one per store for
                    // its groups and one per group for its term sets. For example, 2 stores with 3
                    // groups each take 1 + 2 + 6 = 9 ExecuteQuery calls.
                    foreach (TermStore termStore in taxonomySession.TermStores)
                    {
                        // A failure inside one store is logged and the loop moves on to the next
                        // store; rows already added from the failed store stay in the list.
                        try
                        {
                            termStoreName = termStore.Name;
                            termStoreId = termStore.Id.ToString();
                            clientContext.Load(termStore.Groups);
                            clientContext.ExecuteQuery();
                            foreach (TermGroup termGroup in termStore.Groups)
                            {
                                clientContext.Load(termGroup.TermSets);
                                clientContext.ExecuteQuery();
                                foreach (TermSet termSet in termGroup.TermSets)
                                {
                                    // One row per term set, holding store, group and set names
                                    // plus their GUIDs as strings in the default Guid.ToString
                                    // format.
                                    var termSetInfo = new TermSetInformation();
                                    termSetInfo.TermSetName = termSet.Name;
                                    termSetInfo.TermSetGUID = termSet.Id.ToString();
                                    termSetInfo.TaxonomyGroupGUID = termGroup.Id.ToString();
                                    termSetInfo.TaxonomyGroupName = termGroup.Name;
                                    termSetInfo.TermStoreName = termStoreName;
                                    termSetInfo.TermStoreGUID = termStoreId;
                                    termSetInformation.Add(termSetInfo);
                                }
                            }
                        }
                        catch (Exception iex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("MsgFailedToExecute"), Resource.GetString("Exception_Message") + iex.Message + Resource.GetString("PortalHierarchy_TermStoreInformationLoadException"));
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Reached when the session or the TermStores load fails. The method still
                    // returns whatever was gathered before the failure, often an empty list.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("MsgFailedToExecute"), new object[] { Resource.GetString("PortalHierarchy_TermStoreLoadException"), ex.Message });
                }
            }
            return termSetInformation;
        }

        /// <summary>
        /// Updates the quick launch and top link navigation URLs that point to the source path so they point to the target path.
        /// </summary>
        public void UpdateNavigationLink(Web sourceWeb, Web targetWeb, string sourceUrl, string targetUrl)
        {
            // Runs only when the source portal type cast to int is above 0 and the target's is
            // above 1. Otherwise the method returns and no node is touched.
            if ((int)(sourceWeb.GetPortalType().GetPortalType()) > 0 && (int)(targetWeb.GetPortalType().GetPortalType()) > 1)
            {
                try
                {
                    // new Uri throws UriFormatException on relative or malformed input. That is
                    // caught below and logged, and every node keeps its URL.
                    var sourceWebsUrl = new Uri(sourceUrl);
                    var destinationWebUrl = new Uri(targetUrl);

                    sourceUrl = sourceWebsUrl.LocalPath;
                    targetUrl = destinationWebUrl.LocalPath;
                    // Each dictionary value is a list of top-level nodes. Only those nodes and
                    // their direct children are checked, so deeper descendants keep their URLs.
                    foreach (List<NodeItem> quickLaunchNode in _quickLaunchNodes.Values)
                    {
                        foreach (NodeItem startNode in quickLaunchNode)
                        {
                            // The test is exact, case-insensitive equality. A node whose URL only
                            // starts with the source path, such as a page below it, is not
                            // rewritten. Nodes are changed in place, so any code holding the same
                            // dictionaries sees the new URL.
                            if (string.Equals(sourceUrl, startNode.GetURL(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                startNode.SetURL(targetUrl);
                            }
                            // Nodes without a child collection return null here and are skipped.
                            if (startNode.GetChildNodes() != null)
                            {
                                foreach (NodeItem childNode in startNode.GetChildNodes())
                                {
                                    if (string.Equals(sourceUrl, childNode.GetURL(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        childNode.SetURL(targetUrl);
                                    }
                                }
                            }
                        }
                    }
                    // The top link bar gets the same two-level pass as the quick launch.
                    foreach (List<NodeItem> nodeItems in _topLinkNodes.Values)
                    {
                        foreach (NodeItem startNode in nodeItems)
                        {
                            if (string.Equals(sourceUrl, startNode.GetURL(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                startNode.SetURL(targetUrl);
                            }
                            if (startNode.GetChildNodes() != null)
                            {
                                foreach (NodeItem childNode in startNode.GetChildNodes())
                                {
                                    if (string.Equals(sourceUrl, childNode.GetURL(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        childNode.SetURL(targetUrl);
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // If the failure came after the LocalPath assignments, the logged sourceUrl
                    // and targetUrl are the path forms, not the full URLs passed in.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("Navigation_Update_No_Match"), new object[] { ex.Message, sourceUrl, targetUrl });
                }
            }
        }
        
        /// <summary>
        ///     List Content Types that added to the list without content type enabled.
        /// </summary>
        private void LoadListWithoutContentTypes()
        {
            // The list is replaced on every call rather than appended to, so calling this more
            // than once does not create duplicate entries.
            _listsWithoutContentTypes = new List<int>();
            _listsWithoutContentTypes.Add(102);
            _listsWithoutContentTypes.Add(110);
            _listsWithoutContentTypes.Add(111);
            _listsWithoutContentTypes.Add(112);
            _listsWithoutContentTypes.Add(113);
            _listsWithoutContentTypes.Add(114);
            _listsWithoutContentTypes.Add(116);
            _listsWithoutContentTypes.Add(117);
            _listsWithoutContentTypes.Add(118);
            _listsWithoutContentTypes.Add(119);
            _listsWithoutContentTypes.Add(120);
            _listsWithoutContentTypes.Add(121);
            _listsWithoutContentTypes.Add(122);
            _listsWithoutContentTypes.Add(123);
            _listsWithoutContentTypes.Add(202);
            _listsWithoutContentTypes.Add(207);
            _listsWithoutContentTypes.Add(211);
            _listsWithoutContentTypes.Add(210);
            _listsWithoutContentTypes.Add(204);
            _listsWithoutContentTypes.Add(201);
            _listsWithoutContentTypes.Add(303);
        }

        /// <summary>
        /// Maps the source site definition id of a list to the target site definition id. The mapping
        /// is performed only if the target list template is already opted by the user from the defaulted mapping.
        /// </summary>
        /// <param name="sourceTemplateID">The site definition id of the list in the source site collection.</param>
        /// <returns>The mapped target site definition id of the list.</returns>
        private string MapListDocumentTemplate(string sourceTemplateID)
        {
            // LoadListTemplates supplies id-to-name pairs. The source id is turned into a name,
            // the user's pairs are matched on that name, and the target name is turned back into
            // an id. For example, with "A1"→"Alpha" and "B2"→"Beta" and a user pair Alpha→Beta,
            // input "A1" returns "B2".
            Dictionary<string, string> listTemplates = LoadListTemplates();
            var sourceTemplate = string.Empty;
            // Defaults to the input, so a missing mapping or a failure hands back the source id
            // unchanged.
            string targetTemplateID = sourceTemplateID;
            try
            {
                // If the id is not a key, sourceTemplate becomes null, the query below normally
                // matches nothing and the id passes through. A null sourceTemplateID makes
                // TryGetValue throw; the catch logs it and null is returned.
                listTemplates.TryGetValue(sourceTemplateID, out sourceTemplate);

                if (_listTemplateOptionsManager != null && _listTemplateOptionsManager.Templates.MappedTemplates.Count > 0)
                {
                    // The query is deferred, so Any and First below each run it over
                    // MappedTemplates again.
                    IEnumerable<string> templateId = (from TemplatePair templatePair in _listTemplateOptionsManager.Templates.MappedTemplates
                                                      where string.Equals(templatePair.SourceListTemplate, sourceTemplate, StringComparison.InvariantCultureIgnoreCase)
                                                      select templatePair.TargetListTemplate);
                    if (templateId.Any())
                    {
                        // When several pairs share the source name, only the first pair in
                        // collection order is used.
                        string listTemplate = templateId.First();
                        // Every entry is scanned without stopping at the first hit. If several ids
                        // share the target name, the last one in enumeration order is returned,
                        // and TrackImportProcess runs once for each matching id.
                        foreach (var listTemplateKeyValue in listTemplates)
                        {
                            if (string.Equals(listTemplateKeyValue.Value, listTemplate, StringComparison.InvariantCultureIgnoreCase))
                            {
                                targetTemplateID = listTemplateKeyValue.Key;
                                // The status text is a resource prefix, the chosen template name
                                // and a resource suffix. The result is set to 1 and the remarks
                                // are cleared before the entry is tracked.
                                _actionStatus = Resource.GetString("Migration_ListTemplateMapping_UserChoice") + listTemplateKeyValue.Value + Resource.GetString("Migration_ListTemplateMapping_UserChoice_End");
                                _actionResult = 1;
                                _actionRemarks = "";
                                TrackImportProcess();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The returned id is whatever targetTemplateID held when the exception was thrown:
                // the input, or a key already chosen in the loop.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("Migration_ListTemplateMapping_Error"), ex.Message);
            }
            return targetTemplateID;
        }

        /// <summary>
        /// Maps the source site definition id of a list to the target site definition id. The mapping
        /// is performed only if the target list template is already opted by the user from the defaulted mapping.
        /// </summary>
        /// <param name="sourceTemplateName">The site definition name of the list in the source site collection.</param>
        /// <returns>The mapped target site definition name.</returns>
        private string MapListTemplate(string sourceTemplateName)
        {
            // Returns an empty string when no pair matches or on failure, whereas
            // MapListDocumentTemplate returns its input. Callers must treat empty as meaning no
            // user mapping.
            var listTemplate = string.Empty;
            try
            {
                // Mapping runs only when a manager exists and holds at least one pair.
                if (_listTemplateOptionsManager != null && _listTemplateOptionsManager.Templates.MappedTemplates.Count > 0)
                {
                    // First tries a pair keyed by the source list itself: each pair's source value
                    // is URL-decoded and compared with _sourceList.GetJustURL(). A per-list choice
                    // therefore wins over template-based pairs. For example, a stored
                    // "Shared%20Documents" decodes to "Shared Documents" before the comparison.
                    IEnumerable<string> templateId = (from TemplatePair templatePair in _listTemplateOptionsManager.Templates.MappedTemplates
                                                      where string.Equals(HttpUtility.UrlDecode(templatePair.SourceListTemplate), _sourceList.GetJustURL(), StringComparison.InvariantCultureIgnoreCase)
                                                      select templatePair.TargetListTemplate);
                    if (templateId.Any())
                    {
                        if (templateId.Any())
                        {
                            listTemplate = templateId.First();
                            _actionStatus = Resource.GetString("Migration_ListTemplateMapping_UserChoice") + listTemplate + Resource.GetString("Migration_ListTemplateMapping_UserChoice_End");
                            _actionResult = 1;
                            _actionRemarks = "";
                            TrackImportProcess();
                        }
                    }
                    else
                    {
                        // Reached only when no pair matched the list URL. A pair matches if its
                        // source equals either the given name or
                        // _sourceList.GetListTemplateName(), and the first match in collection
                        // order wins, whichever of the two it matched.
                        IEnumerable<string> mappedTemplates = from TemplatePair templatePair in _listTemplateOptionsManager.Templates.MappedTemplates
                                                              where string.Equals(templatePair.SourceListTemplate, sourceTemplateName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(templatePair.SourceListTemplate, _sourceList.GetListTemplateName(), StringComparison.InvariantCultureIgnoreCase)
                                                              select templatePair.TargetListTemplate;
                        if (mappedTemplates.Any())
                        {
                            // The chosen target name is tracked the same way as in the URL-keyed
                            // branch above.
                            listTemplate = mappedTemplates.First();
                            _actionStatus = Resource.GetString("Migration_ListTemplateMapping_UserChoice") + listTemplate + Resource.GetString("Migration_ListTemplateMapping_UserChoice_End");
                            _actionResult = 1;
                            _actionRemarks = "";
                            TrackImportProcess();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // listTemplate still holds its value at the time of failure: empty, or the chosen
                // name if the failure came after it was assigned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("Migration_ListTemplateMapping_Error"), ex.Message);
            }
            return listTemplate;
        }

        /// <summary>
        ///  Maps the source site url or site template of a site to the target site url or site template. The mapping
        ///  is performed only if the target site template is already opted by the user from the defaulted mapping.
        /// </summary>
        private string MapSiteTemplate(string siteUrl, string siteTemplate)
        {
            // Stays empty when no pair matches, when there is no manager, or on failure.
            var targetListTemplate = string.Empty;
            try
            {
                if (_listTemplateOptionsManager != null && _listTemplateOptionsManager.Templates.MappedTemplates.Count > 0)
                {
                    // Uses the same MappedTemplates collection as the list mappings. A site pair
                    // may be keyed by the site's URL or by its template, and whichever matching
                    // pair comes first in collection order wins.
                    IEnumerable<string> templateId = (from TemplatePair templatePair in _listTemplateOptionsManager.Templates.MappedTemplates
                                                      where string.Equals(templatePair.SourceListTemplate, siteUrl, StringComparison.InvariantCultureIgnoreCase) || string.Equals(templatePair.SourceListTemplate, siteTemplate, StringComparison.InvariantCultureIgnoreCase)
                                                      select templatePair.TargetListTemplate);
                    if (templateId.Any())
                    {
                        targetListTemplate = templateId.First();
                        // The base URL fields are emptied before this entry is tracked, so no URL
                        // left in these shared fields by an earlier action remains there.
                        _actionSourceBaseURL = "";
                        _actionDestinationBaseURL = "";
                        _actionStatus = Resource.GetString("Migration_ListTemplateMapping_SiteTemplate_UserChoice") + targetListTemplate + Resource.GetString("Migration_ListTemplateMapping_SiteTemplate_UserChoice_End");
                        _actionResult = 1;
                        _actionRemarks = "";
                        TrackImportProcess();
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged; the return value is whatever
                // targetListTemplate held at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("Migration_ListTemplateMapping_Error"), ex.Message);
            }
            return targetListTemplate;
        }

        /// <summary>
        /// Process the XML data of the Workflow Association to update the group IDs and logon names of the users
        /// before performing the Workflow Association.
        /// </summary>
        private string ProcessWorkflowData(string associationData, string WorkflowTemplate, string ListName, string ContentTypeName)
        {
            // Result contract: null when associationData is null or processing throws; the input
            // unchanged when the template is not one of the source web's workflow templates;
            // otherwise the rewritten XML.
            var dataValue = string.Empty;
            if (associationData != null)
            {
                var xmlData = new XmlDocument();
                // With no resolver, XmlDocument does not fetch external DTDs or entities
                // referenced by the association data while loading.
                xmlData.XmlResolver = null;
                // The template name is looked up as a key of the source web's workflow template
                // dictionary, using that dictionary's key comparison.
                if (_sourceWeb.GetWorkflowTemplatesname().ContainsKey(WorkflowTemplate))
                {
                    try
                    {
                        xmlData.LoadXml(associationData);
                        // Registers the prefixes that the XPath expressions below depend on.
                        // Prefixes and namespace URIs come from resource strings. An XPath using
                        // an unregistered prefix makes SelectSingleNode throw, which ends in the
                        // catch and a null result.
                        var nsManager = new XmlNamespaceManager(xmlData.NameTable);
                        nsManager.AddNamespace(Resource.GetString("StepMappingConst_D"), Resource.GetString("StepMappingConst_Url"));
                        nsManager.AddNamespace(Resource.GetString("StepMappingConst_Xsi"), Resource.GetString("StepMappingConst_W3"));
                        nsManager.AddNamespace(Resource.GetString("StepMappingConst_Xsd"), Resource.GetString("StepMappingConst_W3Org"));
                        nsManager.AddNamespace(Resource.GetString("StepMappingConst_Servicesui"), Resource.GetString("StepMappingConst_ServicesUrl"));
                        nsManager.AddNamespace(Resource.GetString("StepMappingConst_SPD"), Resource.GetString("StepMappingConst_SPDurl"));
                        // With a null ListName nothing is rewritten, but the XML is still
                        // re-serialized through OuterXml below, so the output can differ in
                        // formatting from the input.
                        if (ListName != null)
                        {
                            // The same ListName is resolved against both webs; the resulting pair
                            // is used only by the three-state branch to translate group ids.
                            var web = _sourceWeb.GetSubWeb(ListName);
                            var dweb = _destinationWeb.GetSubWeb(ListName);
                            GroupUser guser = null;

                            // The three template checks are separate ifs, not else-if, and each
                            // compares against a resource-string name without regard to case.
                            if (WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowThreeState"), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // All three assignee nodes must exist; if any is missing, none of
                                // them is rewritten.
                                if (xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToSysID"), nsManager) != null && xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToOneSysID"), nsManager) != null && xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToTwoSysID"), nsManager) != null)
                                {
                                    // Each InnerText is parsed by new Guid, which throws
                                    // FormatException for a non-GUID value. That aborts the whole
                                    // method into the catch and returns null.
                                    string groupIDFirst = xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToSysID"), nsManager).InnerText;
                                    string groupIDSecond = xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToOneSysID"), nsManager).InnerText;
                                    string groupIDThird = xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToTwoSysID"), nsManager).InnerText;
                                    // The group is translated by name: the source group is found
                                    // by its sys id, its name is read, and the destination group
                                    // with that same name is looked up. A source group named
                                    // Approvers thus maps to the destination group named Approvers
                                    // and its id.
                                    guser = dweb.GetGroup().GetGroupUserGroupListDetails(web.GetGroup().GetUserGroupBySysID(new Guid(groupIDFirst)).GetGroupName());
                                    // The new text is a resource prefix, the destination group id
                                    // in uppercase and a resource suffix. When no destination
                                    // group is found, guser is null and the original text stays.
                                    if (guser != null && xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToSysID"), nsManager) != null)
                                        xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToSysID"), nsManager).InnerText = Resource.GetString("DCorpWorkFlowConst_GUID") + guser.GetGroupID().ToString().ToUpper() + Resource.GetString("MS_P_EndNG");                                    
                                    guser = dweb.GetGroup().GetGroupUserGroupListDetails(web.GetGroup().GetUserGroupBySysID(new Guid(groupIDSecond)).GetGroupName());
                                    if (guser != null && xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToOneSysID"), nsManager) != null)
                                        xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToOneSysID"), nsManager).InnerText = Resource.GetString("DCorpWorkFlowConst_GUID") + guser.GetGroupID().ToString().ToUpper() + Resource.GetString("MS_P_EndNG");                                    
                                    guser = dweb.GetGroup().GetGroupUserGroupListDetails(web.GetGroup().GetUserGroupBySysID(new Guid(groupIDThird)).GetGroupName());
                                    if (guser != null && xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToTwoSysID"), nsManager) != null)
                                        xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignToTwoSysID"), nsManager).InnerText = Resource.GetString("DCorpWorkFlowConst_GUID") + guser.GetGroupID().ToString().ToUpper() + Resource.GetString("MS_P_EndNG");                                    
                                }
                            }
                            if (WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowApproval"), StringComparison.InvariantCultureIgnoreCase) || WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowCollect"), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // destinationLogonName is passed by ref so GetDestinationUser can
                                // return the mapped logon name alongside its status string.
                                string sourceLogonName = string.Empty;
                                string destinationLogonName = string.Empty;
                                string mappedDesUserCollectionSingle = string.Empty;
                                if (xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollection"), nsManager) != null)
                                {
                                    // Each child of the collection node is expected to hold an ID
                                    // node. A child without one makes SelectSingleNode return null
                                    // and the InnerText read throw, sending the method to the
                                    // catch.
                                    foreach (XmlNode childNode in xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollection"), nsManager).ChildNodes)
                                    {
                                        sourceLogonName = childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildID"), nsManager).InnerText;
                                        mappedDesUserCollectionSingle = _destinationWeb.GetDestinationUser(sourceLogonName, UserIDQueryType.LogOnName, ref destinationLogonName);
                                        // The status string is compared with two resource
                                        // messages, and any other value counts as success. On a
                                        // miss the node keeps the source logon name and an error
                                        // is logged.
                                        if (!mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Not_Found")) && !mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Disabled")))
                                        {
                                            childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildID"), nsManager).InnerText = destinationLogonName;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("User_Not_Found"), Resource.GetString("Migration_Missed_User"));
                                        }
                                    }
                                }
                                if (xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_UserSingle"), nsManager) != null)
                                {
                                    // Enumerating an XmlNode directly walks its child nodes, so
                                    // this loop covers the same nodes as a ChildNodes loop.
                                    foreach (XmlNode childNode in xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_UserSingle"), nsManager))
                                    {
                                        sourceLogonName = childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildID"), nsManager).InnerText;
                                        mappedDesUserCollectionSingle = _destinationWeb.GetDestinationUser(sourceLogonName, UserIDQueryType.LogOnName, ref destinationLogonName);
                                        if (!mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Not_Found")) && !mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Disabled")))
                                        {
                                            childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildID"), nsManager).InnerText = destinationLogonName;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("User_Not_Found"), Resource.GetString("Migration_Missed_User"));
                                        }
                                    }
                                }
                            }
                            if (WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowAnApprovalWithStages"), StringComparison.InvariantCultureIgnoreCase) || WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowAnApprovalWithDocumentRouting"), StringComparison.InvariantCultureIgnoreCase) || WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowACollectFeedbackWithStages"), StringComparison.InvariantCultureIgnoreCase) || WorkflowTemplate.Equals(Resource.GetString("S2010WorkflowACollectFeedbackWithDocumentRouting"), StringComparison.InvariantCultureIgnoreCase))
                            {
                                string sourceLogonName = string.Empty;
                                string destinationLogonName = string.Empty;
                                string mappedDesUserCollectionSingle = string.Empty;
                                // Any one of the three stage containers allows the scan. The scan
                                // then takes every element with the stage local name in the
                                // services namespace across the whole document, not only inside
                                // the container that matched.
                                if (xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignStages"), nsManager) != null || xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignApprovalStages"), nsManager) != null || xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionStages"), nsManager) != null)
                                {
                                    foreach (XmlNode node in xmlData.GetElementsByTagName(Resource.GetString("StepMappingConst_Stage"), Resource.GetString("StepMappingConst_ServicesUrl")))
                                    {
                                        // The XPath is evaluated relative to each stage, and
                                        // stages without an assignee collection are skipped.
                                        XmlNode assignCollectionChild = node.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionWithStages"), nsManager);
                                        if (assignCollectionChild != null)
                                        {
                                            foreach (XmlNode childNode in assignCollectionChild.ChildNodes)
                                            {
                                                sourceLogonName = childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildIDStages"), nsManager).InnerText;
                                                mappedDesUserCollectionSingle = _destinationWeb.GetDestinationUser(sourceLogonName, UserIDQueryType.LogOnName, ref destinationLogonName);
                                                if (!mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Not_Found")) && !mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Disabled")))
                                                {
                                                    childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildIDStages"), nsManager).InnerText = destinationLogonName;
                                                }
                                                else
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("User_Not_Found"), Resource.GetString("Migration_Missed_User"));
                                                }
                                            }
                                        }
                                    }
                                }
                                if (xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_UserSingleWithStage"), nsManager) != null)
                                {
                                    // The single-user node under the stages is handled the same
                                    // way as its counterpart without stages above, but with the
                                    // stage-specific ID path.
                                    foreach (XmlNode childNode in xmlData.SelectSingleNode(Resource.GetString("StepMappingConst_UserSingleWithStage"), nsManager))
                                    {
                                        sourceLogonName = childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildIDStages"), nsManager).InnerText;
                                        mappedDesUserCollectionSingle = _destinationWeb.GetDestinationUser(sourceLogonName, UserIDQueryType.LogOnName, ref destinationLogonName);
                                        if (!mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Not_Found")) && !mappedDesUserCollectionSingle.Equals(Resource.GetString("Ident_Msg_User_Disabled")))
                                        {
                                            childNode.SelectSingleNode(Resource.GetString("StepMappingConst_AssignCollectionChildIDStages"), nsManager).InnerText = destinationLogonName;
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("User_Not_Found"), Resource.GetString("Migration_Missed_User"));
                                        }
                                    }
                                }
                            }
                        }
                        // Serialized after all branches. When no template branch matched, the
                        // result is the parsed original re-serialized.
                        dataValue = xmlData.OuterXml;
                    }
                    catch (Exception ex)
                    {
                        // Any parse, XPath, Guid or lookup failure is logged, and null is
                        // returned. Edits made before the failure are discarded.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.GetString("Common_Error"), Resource.GetString("User_Not_Found"), ex.Message);
                        dataValue = null;
                    }
                }
                else
                {
                    // A template not in the source web's list is passed through as-is, without
                    // being parsed.
                    dataValue = associationData;
                }
            }
            else
            {
                // Null input gives a null result.
                dataValue = null;
            }
            return dataValue;
        }
    }
}
