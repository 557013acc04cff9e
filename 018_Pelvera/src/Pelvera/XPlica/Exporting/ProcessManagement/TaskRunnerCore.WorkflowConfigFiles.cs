/*
 * Rewrites the workflow files of a copied workflow so that they refer to lists, files and content
 * types on the destination web instead of the source web. ChangeWorkflowFiles fetches the source
 * XOML and passes it to ChangeWorkflowXoml, and it converts the rules file only when moving from a
 * 2007 source to a newer target. It then loads the target config file and hands it to
 * ChangeConfigXML together with the version strings of the first two files. ChangeConfigXML swaps
 * each list GUID for the GUID of the destination list with the same name, and it can copy task and
 * history lists through ProcessList. Copied lists are recorded in the shared processed-list
 * collections, and _destinationList is restored after each copy. Unless a template is used, the
 * final files are passed to TrackWorkflow and the workflow detail is added to the caller's list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaContentCore12;
using Pelvera.XPlica.Exporting.XPlicaListManagement;
using Pelvera.SharePoint.Remoting.SharePoint;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.Base;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using Pelvera.Windows.Application.Forms;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaSite2010;
using XPlicaWorkFlow2010;
using Pelvera.Windows.Application;



namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Provides the methods used by TaskRunner.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Private Methods

        /// <summary>
        /// Changes the configXML of the File with the required documents. 
        /// </summary>
        /// <param name="xomlVersionNumber">Version number of the XOML.</param>
        /// <param name="rulesVersionNumber">Version number of the Rules</param>
        /// <param name="detail">WFM details object.</param>
        /// <param name="targetWeb">Destination web.</param>
        /// <param name="workflowTemplateName">Workflow template name</param>
        /// <param name="doc">The XmlDocument containing the config.xml</param>
        /// <param name="category"> Category of the Workflow</param>
        private void ChangeConfigXML(String xomlVersionNumber, String rulesVersionNumber, WorkflowDetails detail, IXPlicaWeb targetWeb, String workflowTemplateName, ref XmlDocument doc, ref String category)
        {
            // Any exception stops the remaining sections and goes to the catch below. Changes
            // already made to doc stay in place, so the caller may check in a partly rewritten
            // config.
            try
            {
                #region [Declaration]
                // No prefixes are added to this manager, so the XPath constants must resolve
                // without custom namespace prefixes.
                XmlNamespaceManager nsmgr = new XmlNamespaceManager(doc.NameTable);
                // sourceList and mappedList are shared by the GUID lookup and the name fallback
                // below. The fallback runs only when the GUID lookup did not fill both of them.
                IXPlicaList sourceList = null;
                IXPlicaList mappedList = null;
                IXPlicaList mappedTaskList = null;
                // sourceTaskList is set in the association-data section and read again in the
                // content-type section at the end.
                IXPlicaList sourceTaskList = null;
                #endregion

                #region [Workflow]
                // The workflow node is selected twice, once to test that it exists and once to use
                // it. When the node is missing, the whole section, including the XOML and rules
                // file GUIDs, is skipped.
                if (doc.SelectSingleNode(SRXWFMHelper.ConfigXMLTaskListParentXmlPath, nsmgr) != null)
                {
                    XmlNode workflowTaskList = doc.SelectSingleNode(SRXWFMHelper.ConfigXMLTaskListParentXmlPath, nsmgr);
                    // This attribute must exist because it is written without a null check. If it
                    // is missing, the catch block ends the whole rewrite. Its value is the Version
                    // prefix followed by the XOML version string from the caller.
                    workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLWorkflowVersionXmlAttribute].Value = SRXWFMHelper.Version + xomlVersionNumber;
                    if (workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLWorkflowRuleAttribute] != null)
                    {
                        // The rules version is written only when the attribute is present, using
                        // the same prefix plus the rules file version.
                        workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLWorkflowRuleAttribute].Value = SRXWFMHelper.Version + rulesVersionNumber;
                    }
                    if (workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLWorkflowCategoryAttribute] != null)
                    {
                        // category keeps whatever value the caller passed in when the node has no
                        // category attribute.
                        category = workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLWorkflowCategoryAttribute].Value;
                    }

                    if (workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLListGUIDXmlAttribute] != null)
                    {
                        // Lists are matched by name rather than by GUID, because the source GUID
                        // is read on the source web and the destination list is looked up by the
                        // source list's name.
                        sourceList = _sourceWeb.GetListByID(workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLListGUIDXmlAttribute].Value);
                        mappedList = _destinationWeb.GetListByName(sourceList.GetListName());
                        if (mappedList != null)
                        {
                            // The destination GUID is uppercased and wrapped in the start and end
                            // constants, so a GUID 1a2b… becomes ConfigXMLGUIDStart + "1A2B…" +
                            // ConfigXMLGUIDEnd.
                            workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedList.GetListGuid().ToString().ToUpper() +
                                                     SRXWFMHelper.ConfigXMLGUIDEnd;
                        }
                        else
                        {
                            // When no destination list has that name, the source GUID is left in
                            // the attribute and only a log entry is written. mappedList stays
                            // null, so the name-based fallback below gets a chance.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                                    SRXWFMHelper.ChangeConfigXMLFailureInfoLogStatement,
                                                    new Object[] { SRXWFMHelper.ConfigXMLListGUIDXmlAttribute, sourceList.GetListName() + SRXWFMHelper.TaskListExists });
                        }
                    }

                    if (workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLListNameXmlAttribute] != null)
                    {
                        // The fallback runs when the GUID attribute was absent or produced no
                        // destination list. It replaces sourceList and mappedList with a lookup by
                        // the list name attribute.
                        if (sourceList == null || mappedList == null)
                        {
                            string listName = workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLListNameXmlAttribute].Value;

                            // Names that start with the user task list prefix are cut back to the
                            // text after the last UserTaskListVariable character. If that
                            // character is absent, LastIndexOf gives -1, so Substring(0) keeps the
                            // whole name.
                            if (listName.StartsWith(SRXWFMHelper.UserTaskListName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                listName = listName.Substring(listName.LastIndexOf(SRXWFMHelper.UserTaskListVariable) + 1);
                            }
                            sourceList = _sourceWeb.GetListByName(listName);
                            mappedList = _destinationWeb.GetListByName(sourceList.GetListName());
                        }
                    }

                    // The XOML file name is the template name plus the source XOML suffix. The
                    // rules file name below adds the rules extension to this same name.
                    String workflowFileName = workflowTemplateName + SRXWFMHelper.SrcXomlFile;
                    // The upload and GUID rewrite happen only when a destination list was resolved
                    // by one of the two lookups above.
                    if (mappedList != null && workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLXomlFileGUIDXmlAttribute] != null)
                    {
                        String workflowPath = mappedList.GetListTitle() + SRXWFMHelper.ForwardSlash + workflowTemplateName;
                        // The file lives under list title, then template name, then file name,
                        // joined by ForwardSlash. The last argument is passed as true, as in the
                        // other UploadFile calls here.
                        IXPlicaListFileInfo xomlFile = mappedList.UploadFile(workflowFileName, workflowPath + SRXWFMHelper.ForwardSlash + workflowFileName, true);
                        // Unlike the list GUIDs, this value is written with plain ToString(): no
                        // uppercasing and no start or end constants.
                        workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLXomlFileGUIDXmlAttribute].Value = xomlFile.GetListGuid().ToString();
                    }
                    if (mappedList != null && workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLRulesFileGUIDXmlAttribute] != null)
                    {
                        String workflowPath = mappedList.GetListTitle() + SRXWFMHelper.ForwardSlash + workflowTemplateName;
                        IXPlicaListFileInfo rulesFile = mappedList.UploadFile(workflowFileName + SRXWFMHelper.RulesFileExtension, workflowPath + SRXWFMHelper.ForwardSlash + workflowFileName + SRXWFMHelper.RulesFileExtension, true);
                        workflowTaskList.Attributes[SRXWFMHelper.ConfigXMLRulesFileGUIDXmlAttribute].Value = rulesFile.GetListGuid().ToString();
                    }
                }

                // The association-data section remaps the association list, the task list and the
                // history list, each one only when its attribute is present.
                if (doc.SelectSingleNode(SRXWFMHelper.ConfigXMLAssociationDataXmlPath, nsmgr) != null)
                {
                    XmlNode associationNode = doc.SelectSingleNode(SRXWFMHelper.ConfigXMLAssociationDataXmlPath, nsmgr);

                    if (associationNode.Attributes[SRXWFMHelper.ConfigXMLAssociationListGUIDXmlAttribute] != null)
                    {
                        // When the association list has no destination counterpart, the source
                        // GUID stays in place and nothing is logged, unlike the task and history
                        // lists.
                        IXPlicaList sourceAssociationList = _sourceWeb.GetListByID(associationNode.Attributes[SRXWFMHelper.ConfigXMLAssociationListGUIDXmlAttribute].Value);
                        IXPlicaList mappedAssociationList = _destinationWeb.GetListByName(sourceAssociationList.GetListName());
                        if (mappedAssociationList != null)
                        {
                            associationNode.Attributes[SRXWFMHelper.ConfigXMLAssociationListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedAssociationList.GetListGuid().ToString().ToUpper() +
                                                     SRXWFMHelper.ConfigXMLGUIDEnd;
                        }
                    }

                    if (associationNode.Attributes[SRXWFMHelper.ConfigXMLTaskListGUIDXmlAttribute] != null)
                    {
                        // sourceTaskList is kept in the method-level variable because the
                        // content-type section reuses it.
                        sourceTaskList = _sourceWeb.GetListByID(associationNode.Attributes[SRXWFMHelper.ConfigXMLTaskListGUIDXmlAttribute].Value);
                        mappedTaskList = _destinationWeb.GetListByName(sourceTaskList.GetListName());

                        if (mappedTaskList != null)
                        {
                            associationNode.Attributes[SRXWFMHelper.ConfigXMLTaskListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedTaskList.GetListGuid().ToString().ToUpper() +
                                                     SRXWFMHelper.ConfigXMLGUIDEnd;
                            // The task list content is copied only when three conditions hold. The
                            // list is in the root web or the migration is not web-level, it has
                            // not been copied yet, and the workflow history option is on.
                            if ((mappedTaskList.IsInRootWeb() || !isWebLevelMigration)
                                && !_processedWorkflowTaskListCollection.Contains(mappedTaskList.GetName())
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                // The current target list is saved and cleared for the nested
                                // ProcessList call, then put back afterwards. This leaves the
                                // caller's current target unchanged when this method returns.
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                ProcessList(_sourceWeb.GetListByName(sourceTaskList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                // The destination name is recorded so that later workflows sharing
                                // this task list do not copy it again.
                                _processedWorkflowTaskListCollection.Add(mappedTaskList.GetName());
                                _destinationList = lastTargetList;
                            }
                        }
                        else
                        {
                            // With no destination list yet, the list is either copied with
                            // ProcessList and looked up again by name, or an empty list is made
                            // with CreateList on targetWeb. The processed-collection check is not
                            // needed here, since the list did not exist.
                            if ((_sourceWeb.GetListByName(sourceTaskList.GetListName()).IsInRootWeb() || !isWebLevelMigration)
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                ProcessList(_sourceWeb.GetListByName(sourceTaskList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                mappedTaskList = _destinationWeb.GetListByName(sourceTaskList.GetListName());
                                // The name added here comes from the list found after the copy, so
                                // later workflows will treat it as processed.
                                _processedWorkflowTaskListCollection.Add(mappedTaskList.GetName());
                                _destinationList = lastTargetList;
                            }
                            else
                            {
                                //create task list
                                mappedTaskList = CreateList(targetWeb, sourceTaskList);
                            }

                            // If CreateList or the second lookup produced nothing, the source GUID
                            // stays and a failure is logged.
                            if (mappedTaskList != null)
                            {
                                associationNode.Attributes[SRXWFMHelper.ConfigXMLTaskListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedTaskList.GetListGuid().ToString().ToUpper() +
                                                         SRXWFMHelper.ConfigXMLGUIDEnd;
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                                        SRXWFMHelper.ChangeConfigXMLFailureInfoLogStatement,
                                                        new Object[] { SRXWFMHelper.ConfigXMLTaskListGUIDXmlAttribute, SRXWFMHelper.WorkflowListDoesNotExists + sourceTaskList.GetListName() });
                            }
                        }
                    }

                    // The history list follows the same pattern as the task list, but it uses its
                    // own processed collection, _processedWorkflowHistorylistCollection.
                    if (associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute] != null)
                    {
                        IXPlicaList sourceHistoryList = _sourceWeb.GetListByID(associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute].Value);
                        IXPlicaList mappedHistoryList = _destinationWeb.GetListByName(sourceHistoryList.GetListName());

                        if (mappedHistoryList != null)
                        {
                            associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedHistoryList.GetListGuid().ToString().ToUpper() +
                                                     SRXWFMHelper.ConfigXMLGUIDEnd;
                            if ((mappedHistoryList.IsInRootWeb() || !isWebLevelMigration)
                                && !_processedWorkflowHistorylistCollection.Contains(mappedHistoryList.GetName())
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                // Same save, clear, copy and restore order as for the task list,
                                // so the shared _destinationList survives the nested call.
                                ProcessList(_sourceWeb.GetListByName(sourceHistoryList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                _processedWorkflowHistorylistCollection.Add(mappedHistoryList.GetName());
                                _destinationList = lastTargetList;
                            }
                        }
                        else
                        {
                            // The root-web test is made against the source list, looked up again
                            // by name, because no destination list exists yet.
                            if ((_sourceWeb.GetListByName(sourceHistoryList.GetListName()).IsInRootWeb() || !isWebLevelMigration)
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                ProcessList(_sourceWeb.GetListByName(sourceHistoryList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                mappedHistoryList = _destinationWeb.GetListByName(sourceHistoryList.GetListName());
                                _processedWorkflowHistorylistCollection.Add(mappedHistoryList.GetName());
                                _destinationList = lastTargetList;
                            }
                            else
                            {
                                //create history list
                                mappedHistoryList = CreateList(targetWeb, sourceHistoryList);
                            }

                            // A null result leaves the source history GUID in place and adds a log
                            // entry naming the source list.
                            if (mappedHistoryList != null)
                            {
                                associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedHistoryList.GetListGuid().ToString().ToUpper() +
                                                     SRXWFMHelper.ConfigXMLGUIDEnd;
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                                SRXWFMHelper.ChangeConfigXMLFailureInfoLogStatement,
                                                new Object[] { SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute, SRXWFMHelper.WorkflowListDoesNotExists + sourceHistoryList.GetListName() });
                            }
                        }
                    }
                    else if (_sourceWeb.GetVersion().GetFamily() == SPVersionFamily.OSPS2007)
                    {
                        //Sharepoint 2007, use the WorkflowHistoryList
                        IXPlicaList sourceWorkflowHistoryList = _sourceWeb.GetListByName(SRXWFMHelper.WorkflowHistoryListName);
                        // This branch is reached only for 2007 sources whose association data has
                        // no history list GUID. The history list is then looked up by the fixed
                        // WorkflowHistoryListName instead of by ID.
                        IXPlicaList mappedWorkflowHistoryList = _destinationWeb.GetListByName(sourceWorkflowHistoryList.GetListName());

                        if (mappedWorkflowHistoryList != null)
                        {
                            // In this branch the history attribute was absent, so it is created
                            // and appended before its value is set.
                            if (associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute] == null)
                            {
                                associationNode.Attributes.Append(doc.CreateAttribute(SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute));
                            }
                            associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedWorkflowHistoryList.GetListGuid().ToString().ToUpper() + SRXWFMHelper.ConfigXMLGUIDEnd;
                            // The copy conditions match the other history branch and share its
                            // processed collection. A list copied here is skipped by later
                            // workflows that reference it by GUID.
                            if ((mappedWorkflowHistoryList.IsInRootWeb() || !isWebLevelMigration)
                                && !_processedWorkflowHistorylistCollection.Contains(mappedWorkflowHistoryList.GetName())
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                ProcessList(_sourceWeb.GetListByName(sourceWorkflowHistoryList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                _processedWorkflowHistorylistCollection.Add(mappedWorkflowHistoryList.GetName());
                                _destinationList = lastTargetList;
                            }
                        }
                        else
                        {
                            // With no destination history list, the list is copied or created
                            // exactly as in the other branches.
                            if ((_sourceWeb.GetListByName(sourceWorkflowHistoryList.GetListName()).IsInRootWeb() || !isWebLevelMigration)
                                && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                            {
                                IXPlicaList lastTargetList = _destinationList;
                                _destinationList = null;
                                ProcessList(_sourceWeb.GetListByName(sourceWorkflowHistoryList.GetListName()), _destinationWeb, _sourceWeb, false, false, true);
                                mappedWorkflowHistoryList = _destinationWeb.GetListByName(sourceWorkflowHistoryList.GetListName());
                                _processedWorkflowHistorylistCollection.Add(mappedWorkflowHistoryList.GetName());
                                _destinationList = lastTargetList;
                            }
                            else
                            {
                                //create history list
                                mappedWorkflowHistoryList = CreateList(targetWeb, sourceWorkflowHistoryList);
                            }

                            // After a copy or a create, the attribute is again created if needed,
                            // then filled with the formatted destination GUID.
                            if (mappedWorkflowHistoryList != null)
                            {
                                if (associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute] == null)
                                {
                                    associationNode.Attributes.Append(doc.CreateAttribute(SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute));
                                }
                                associationNode.Attributes[SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute].Value = SRXWFMHelper.ConfigXMLGUIDStart + mappedWorkflowHistoryList.GetListGuid().ToString().ToUpper() +
                                                         SRXWFMHelper.ConfigXMLGUIDEnd;
                            }
                            else
                            {
                                // The log entry names the source list that could not be mapped.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                                SRXWFMHelper.ChangeConfigXMLFailureInfoLogStatement,
                                                new Object[] { SRXWFMHelper.ConfigXMLHistoryListGUIDXmlAttribute, SRXWFMHelper.WorkflowListDoesNotExists + sourceWorkflowHistoryList.GetListName() });
                            }
                        }
                    }
                }

                // Each child of the association-list parent node is treated as a content type
                // reference and its ID attribute is remapped.
                if (doc.SelectSingleNode(SRXWFMHelper.ConfigXMLAssociationListParentXmlPath, nsmgr) != null)
                {
                    XmlNode contentTypes = doc.SelectSingleNode(SRXWFMHelper.ConfigXMLAssociationListParentXmlPath, nsmgr);
                    foreach (XmlNode node in contentTypes)
                    {
                        IXPlicaContentType sourceTargetContentType = null;
                        if (node.Attributes[SRXWFMHelper.ConfigXMLNameXmlAttribute] != null)
                        {
                            // A destination content type with the same name is preferred. Nodes
                            // without a name attribute skip this lookup.
                            sourceTargetContentType = _destinationWeb.GetContentTypeByName(node.Attributes[SRXWFMHelper.ConfigXMLNameXmlAttribute].Value);
                        }
                        if (sourceTargetContentType != null)
                        {
                            // The destination content type's own ID replaces the source ID.
                            node.Attributes[SRXWFMHelper.ConfigXMLIdXmlAttribute].Value = sourceTargetContentType.ContentTypeId.ToString();
                        }
                        else
                        {
                            // The fallback looks up the content type on the task list resolved in
                            // the association section above, so it depends on that section having
                            // run.
                            IXPlicaContentType sourceContentType = sourceTaskList.GetContentTypeByName(node.Attributes[SRXWFMHelper.ConfigXMLNameXmlAttribute].Value);
                            // The destination's parent content type for the source ID is used in
                            // its place. An empty result leaves the original ID unchanged.
                            String destinationParentID = _destinationWeb.GetParentContentTypeName(sourceContentType.GetContentTypeID());
                            if (!String.IsNullOrEmpty(destinationParentID))
                            {
                                node.Attributes[SRXWFMHelper.ConfigXMLIdXmlAttribute].Value = destinationParentID;
                            }
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // The log entry records the workflow name, the template and the exception message.
                // The ref outputs keep whatever was set before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                     SRXWFMHelper.ChangeConfigXMLFailureInfoLogStatement,
                                     new Object[] { detail.Name, workflowTemplateName, ex.Message });
            }
        }

        /// <summary>
        /// Changes the workflow files required for the .tmplFile/.wsp. Uploads the changed file and track the import process.
        /// </summary>
        /// <param name="targetList">List which should be used to get the workflow.</param>
        /// <param name="sourceWeb">Source web.</param>
        /// <param name="targetWeb">Destination web.</param>
        /// <param name="detail">WFM details object.</param>
        /// <param name="workflowTemplateName">Workflow template name</param>
        /// <param name="listWorkflows">List which contains WFM details of all the copied WFM's</param>
        /// <param name="hasTemplate">True to skip tracking the workflow.</param>
        /// <returns>Returns false if a workflow file is missing or cannot be opened; otherwise true.</returns>
        private Boolean ChangeWorkflowFiles(IXPlicaList targetList, IXPlicaWeb sourceWeb, IXPlicaWeb targetWeb, WorkflowDetails detail, String workflowTemplateName, ref List<WorkflowDetails> listWorkflows, Boolean hasTemplate = false)
        {
            // An exception anywhere below is logged by the catch, and control still reaches the
            // final return true.
            try
            {
                // This debug entry marks the start, before any file is fetched.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.DebugFileName,
                                          SRXWFMHelper.ChangeWorkflowFilesBeginLogStatement,
                                          new Object[] { targetList.GetName(), workflowTemplateName });

                // One XmlDocument is reused for the XOML, rules and config files. Each Load
                // replaces the previous content, which is why each OuterXml is copied into a
                // string before the next load.
                XmlDocument doc = new XmlDocument();
                String workflowSrcFileName = workflowTemplateName + SRXWFMHelper.SrcXomlFile;
                String workflowSrcPath = targetList.GetListTitle() + SRXWFMHelper.ForwardSlash + workflowTemplateName;
                // The path is list title, then template name, then file name, joined by
                // ForwardSlash. For example, title T and template A give T, A and A + SrcXomlFile.
                IXPlicaListFileInfo fileXOmlVerSrc = targetList.UploadFile(workflowSrcFileName, workflowSrcPath + SRXWFMHelper.ForwardSlash + workflowSrcFileName, true);
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.DebugFileName,
                                                      SRXWFMHelper.ChangedWorkflowFilesLogStatement,
                                                      new Object[] { fileXOmlVerSrc.GetListFileVersion().GetVersionLabel(), workflowSrcPath, workflowSrcFileName });

                // A missing source XOML stops the method with false before any file is changed.
                if (!fileXOmlVerSrc.GetListFileInfoExists())
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                             SRXWFMHelper.ChangeWorkflowFilesFailureInfoLogStatement,
                                             new Object[] { SRXWFMHelper.WorkflowSourceXomlFile, detail.Name, workflowTemplateName });

                    return false;
                }

                // A null stream from OpenWorkflowFile also returns false. Nothing has been checked
                // in at this point.
                Stream xomlStream = OpenWorkflowFile(fileXOmlVerSrc, targetList);
                if (xomlStream == null)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                         SRXWFMHelper.ChangeWorkflowFilesFailureInfoLogStatement,
                                         new Object[] { detail.Name, workflowTemplateName });
                    return false;
                }

                // ChangeWorkflowXoml edits the loaded XOML in place through the ref document
                // before it is written back.
                doc.Load(xomlStream);
                ChangeWorkflowXoml(detail, sourceWeb, targetWeb, targetList, workflowTemplateName, ref doc);

                using (Stream byteFile = GenerateStreamFromString(doc.OuterXml))
                {
                    // The edited XOML is checked back in, and then its status is reset.
                    fileXOmlVerSrc.CheckInListFile(byteFile, String.Empty, false, true);
                }
                fileXOmlVerSrc.ResetStatus();

                // This snapshot keeps the edited XOML for TrackWorkflow, since doc is reloaded
                // with the rules file next.
                String xomlSrcVer = doc.OuterXml;
                String workflowRulesSrcFileName = workflowTemplateName + SRXWFMHelper.SrcRulesXml;
                String workflowRulesSrcPath = targetList.GetListTitle() + SRXWFMHelper.ForwardSlash + workflowTemplateName;
                // The rules file uses the SrcRulesXml suffix in the same folder as the XOML.
                IXPlicaListFileInfo fileRulesVerSrc = targetList.UploadFile(workflowRulesSrcFileName, workflowRulesSrcPath + SRXWFMHelper.ForwardSlash + workflowRulesSrcFileName, true);

                // rulesSrcVer stays null when there is no rules file, and TrackWorkflow then
                // receives null.
                String rulesSrcVer = null;

                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.DebugFileName,
                                                         SRXWFMHelper.ChangedWorkflowRulesFileLogStatement,
                                                         new Object[] { workflowRulesSrcFileName, workflowRulesSrcPath, fileRulesVerSrc.GetName(), fileRulesVerSrc.GetListFileVersion().GetVersionLabel() });

                // The rules file is optional, unlike the XOML and config files. When it is
                // missing, the method moves on to the config file.
                if (fileRulesVerSrc.GetListFileInfoExists())
                {
                    Stream rulesStream = OpenWorkflowFile(fileRulesVerSrc, targetList);
                    if (rulesStream == null)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                             SRXWFMHelper.ChangeWorkflowRulesFailureInfoLogStatement,
                                             new Object[] { detail.Name, workflowTemplateName });
                        // This false return comes after the XOML check-in above, which is not
                        // undone.
                        return false;
                    }

                    // The rules are loaded into the shared document, replacing the XOML that was
                    // snapshotted above.
                    doc.Load(rulesStream);
                    // Rules from a 2007 source are converted for a newer target.
                    if (_sourceWeb.GetVersion().GetFamily() == SPVersionFamily.OSPS2007 && targetWeb.GetVersion().GetFamily() > SPVersionFamily.OSPS2007)
                    {
                        // Conversion depends on the SPVersionFamily enum order, where a higher
                        // value counts as newer than OSPS2007. Only converted rules are checked
                        // back in.
                        ChangeWorkflowRules(detail, workflowTemplateName, ref doc);
                        using (Stream byteFile = GenerateStreamFromString(doc.OuterXml))
                        {
                            fileRulesVerSrc.CheckInListFile(byteFile, String.Empty, false, true);
                        }
                        fileRulesVerSrc.ResetStatus();
                    }
                    // The rules snapshot is taken whether or not the rules were converted.
                    rulesSrcVer = doc.OuterXml;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.DebugFileName,
                                                     SRXWFMHelper.RulesFileContentLogStatement,
                                                     rulesSrcVer);
                }

                String workflowTargetFileName = workflowTemplateName + SRXWFMHelper.TargetXomlFile;
                String workflowTargetPath = targetList.GetListTitle() + SRXWFMHelper.ForwardSlash + workflowTemplateName;
                // The target config file uses the TargetXomlFile suffix in the same list folder.
                IXPlicaListFileInfo fileXOmlTarget = targetList.UploadFile(workflowTargetFileName, workflowTargetPath + SRXWFMHelper.ForwardSlash + workflowTargetFileName, true);

                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.DebugFileName,
                                                       SRXWFMHelper.ChangedWorkflowConfigFileLogStatement,
                                                       new Object[] { workflowTargetFileName, workflowTargetPath, fileXOmlTarget.GetListFileVersion().GetVersionLabel(), fileXOmlTarget.GetName() });

                // Without the target config file there is nothing to remap, so the method returns
                // false.
                if (!fileXOmlTarget.GetListFileInfoExists())
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                          SRXWFMHelper.ChangeWorkflowConfigFailureInfoLogStatement,
                                          new Object[] { SRXWFMHelper.WorkflowSourceXomlFile, detail.Name, workflowTemplateName });

                    return false;
                }

                // Both earlier files have been handled by this point. A failure here leaves them
                // in their edited state.
                Stream configStream = OpenWorkflowFile(fileXOmlTarget, targetList);
                if (configStream == null)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                         SRXWFMHelper.ChangeWorkflowConfigFailureInfoLogStatement,
                                         new Object[] { detail.Name, workflowTemplateName });
                    return false;
                }

                // Loading the config replaces the rules content in the shared document.
                doc.Load(configStream);

                String category = String.Empty;
                // The version strings come from the XOML and rules file infos, and ChangeConfigXML
                // writes them into the config with the Version prefix. The rules file info is used
                // even when no rules file exists.
                ChangeConfigXML(fileXOmlVerSrc.GetVersion().ToString(), fileRulesVerSrc.GetVersion().ToString(), detail, targetWeb, workflowTemplateName, ref doc, ref category);

                using (Stream byteFile = GenerateStreamFromString(doc.OuterXml))
                {
                    // A 2007 destination uses the four-argument check-in. Newer destinations pass
                    // _isFilePublishNeeded and false for the last flag.
                    if (targetList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.OSPS2007)
                    {
                        fileXOmlTarget.CheckInListFile(byteFile, String.Empty, false, true);
                    }
                    else
                    {
                        fileXOmlTarget.CheckInListFile(byteFile, _isFilePublishNeeded, String.Empty, false, false);
                    }
                }

                // After the reset, the rewritten config is copied into a string for tracking.
                fileXOmlTarget.ResetStatus();
                String xomlTarget = doc.OuterXml;

                // The web part file is changed only for 2007 sources.
                if (sourceWeb.GetVersion().GetFamily() == SPVersionFamily.OSPS2007)
                {
                    ChangeWorkflowWebPartFile(targetList, sourceWeb, detail, workflowTemplateName);
                }

                // With hasTemplate set, both tracking and the listWorkflows entry are skipped.
                if (!hasTemplate)
                {
                    // The tracked path is the destination web's relative URL, then the template
                    // name, then the target config file name.
                    String targetFile = _destinationWeb.GetRelativeURL() + SRXWFMHelper.ForwardSlash + workflowTemplateName + SRXWFMHelper.ForwardSlash + workflowTargetFileName;

                    // An empty or null result from TrackWorkflow means success. Any other text is
                    // treated as a failure message.
                    String trackInfo = _destinationWeb.TrackWorkflow(xomlSrcVer, xomlTarget, rulesSrcVer, targetFile, fileXOmlTarget.GetVersion().ToString());
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                                  SRXWFMHelper.TrackWorkflowDebugLogStatement,
                                                  new Object[] { targetFile, trackInfo });
                    // The detail is added to the caller's list before the result is checked, so
                    // failed workflows are listed too.
                    listWorkflows.Add(detail);
                    if (!String.IsNullOrEmpty(trackInfo))
                    {
                        // Status and remarks are set before TrackImportProcess is called, so they
                        // are already in place when it runs.
                        _actionStatus = SRXWFMHelper.WFMStatusTrackFail + detail.Name + SRXWFMHelper.ExclamationEndBracket;
                        _actionRemarks = trackInfo;
                        TrackImportProcess();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                               SRXWFMHelper.TrackWorkflowErrorLogStatement,
                                               new Object[] { SRXWFMHelper.WorkflowTrackInfo, detail.Name, trackInfo });
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged here and not rethrown, so the caller only sees the return
                // value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SRXWFMHelper.LogFileName,
                                           SRXWFMHelper.TrackWorkflowErrorLogStatement,
                                           new Object[] { detail.Name, workflowTemplateName, ex.Message });
            }
            // Only the five early exits above return false. Success and caught exceptions both
            // reach this return true.
            return true;
        }
        #endregion
    }
}
