// A list item's SharePoint 2007/2010 workflows (missing from the first commit): the running instances and the associations
// a migrated item keeps, which the runner restarts on the destination item once its list is done. The main version's
// partials name the one class by other versions' names (.WriteFile ISPAssociation, .FolderItemsAndAttachments XWorkflowInstance, .WriteListItem SOMWorkflowInstance,
// .ExportFolder SPWorkflowInstanceManager, .ProcessList WorkflowInstance and Workflow, .RunTask AssociationRuleItem: aliases in the project file and
// in .ProcessList); they queue an item's instances in TaskRunnerCore._workflowInstances (.WriteFile, .FolderItemsAndAttachments, .WriteListItem, .ExportFolder), and .ProcessList starts, for each
// running instance, the item's association of the same id with its association data (Workflow.StartWorkflow).
// Read and started through part 032's Workflow web service proxy (_vti_bin/workflow.asmx: GetWorkflowDataForItem,
// StartWorkflow) with the item's web's request manager and credentials.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using WorkflowService = Pelvera.SharePoint.Remoting.WorkflowManagement.Workflow;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// A workflow of a list item: a running instance (its association id and internal state) or an association of the item's
    /// list (its id, name and association data).
    /// </summary>
    public sealed class ItemWorkflow
    {
        private const string WorkflowServicePath = "/_vti_bin/workflow.asmx";
        private static readonly ConditionalWeakTable<SPListItem, XmlNode> _workflowData = new ConditionalWeakTable<SPListItem, XmlNode>();

        public Guid AssociationId { get; }
        /// <summary>The instance's internal state (2 running, 1026 running with new events); 0 for an association.</summary>
        public int StatusId { get; }
        public string Name { get; }
        /// <summary>The association data (XML) an association starts its instances with; empty for an instance.</summary>
        public string Data { get; }

        private ItemWorkflow(Guid associationId, int statusId, string name, string data)
        {
            AssociationId = associationId;
            StatusId = statusId;
            Name = name ?? string.Empty;
            Data = data ?? string.Empty;
        }

        public int GetStatusId() => StatusId;
        public Guid GetAssociationId() => AssociationId;
        public string GetName() => Name;
        public string GetDataIDValue() => Data;

        /// <summary>The running and ended workflow instances of the item (ActiveWorkflowsData/Workflows/Workflow).</summary>
        internal static List<ItemWorkflow> InstancesOf(SPListItem item)
        {
            List<ItemWorkflow> instances = new List<ItemWorkflow>();
            XmlNode data = WorkflowDataOf(item);
            if (data != null)
            {
                foreach (XmlNode node in data.SelectNodes("//*[local-name()='ActiveWorkflowsData']//*[local-name()='Workflow']"))
                {
                    int state;
                    int.TryParse(Attribute(node, "InternalState"), out state);
                    instances.Add(new ItemWorkflow(ParseGuid(Attribute(node, "TemplateId")), state, string.Empty, string.Empty));
                }
            }
            return instances;
        }

        /// <summary>The workflow associations the item can be started with (TemplateData/WorkflowTemplates/WorkflowTemplate).</summary>
        internal static List<ItemWorkflow> AssociationsOf(SPListItem item)
        {
            List<ItemWorkflow> associations = new List<ItemWorkflow>();
            XmlNode data = WorkflowDataOf(item);
            if (data != null)
            {
                foreach (XmlNode node in data.SelectNodes("//*[local-name()='WorkflowTemplates']/*[local-name()='WorkflowTemplate']"))
                {
                    XmlNode idSet = node.SelectSingleNode("*[local-name()='WorkflowTemplateIdSet']");
                    XmlNode associationData = node.SelectSingleNode("*[local-name()='AssociationData']");
                    string text = associationData == null ? string.Empty : associationData.InnerText.Trim();
                    associations.Add(new ItemWorkflow(ParseGuid(Attribute(idSet, "TemplateId")), 0, Attribute(node, "Name"), text));
                }
            }
            return associations;
        }

        /// <summary>
        /// Starts the item's association of the given name with the given association data (.ProcessList, on the destination item).
        /// False when the item has no association of that name.
        /// </summary>
        public static bool StartWorkflow(SPListItem item, string associationName, XmlNode data)
        {
            foreach (ItemWorkflow association in AssociationsOf(item))
            {
                if (string.Equals(association.Name, associationName, StringComparison.OrdinalIgnoreCase))
                {
                    Service(item).StartWorkflow(item.AbsoluteUrl, association.AssociationId, data);
                    return true;
                }
            }
            return false;
        }

        private static WorkflowService Service(SPListItem item)
        {
            string webUrl = item.ParentWeb.Url.TrimEnd('/');
            HttpRequestManager requestManager = item.RequestManager;
            WorkflowService service = new WorkflowService();
            service.Url = webUrl + WorkflowServicePath;
            if (requestManager != null)
            {
                service.Credentials = requestManager.Credentials;
                requestManager.AssociateCredentialConfiguration(service, webUrl);
            }
            return service;
        }

        /// <summary>
        /// The item's workflow data, read once per item. A server that doesn't serve the workflow service (SharePoint Online,
        /// the stand-in server) or an item it can't read: null, i.e. the item has no workflows to migrate.
        /// </summary>
        private static XmlNode WorkflowDataOf(SPListItem item)
        {
            if (item == null)
            {
                return null;
            }
            return _workflowData.GetValue(item, i =>
            {
                try
                {
                    return Service(i).GetWorkflowDataForItem(i.AbsoluteUrl);
                }
                catch (Exception)
                {
                    return null;
                }
            });
        }

        private static string Attribute(XmlNode node, string name)
        {
            XmlAttribute attribute = node == null || node.Attributes == null ? null : node.Attributes[name];
            return attribute == null ? string.Empty : attribute.Value;
        }

        private static Guid ParseGuid(string value)
        {
            Guid id;
            return Guid.TryParse(value, out id) ? id : Guid.Empty;
        }
    }

    internal static class ItemWorkflowMembers
    {
        extension(SPListItem item)
        {
            /// <summary>The item's workflow instances (.FolderItemsAndAttachments, .ExportFolder).</summary>
            public List<ItemWorkflow> WorkflowInstances => ItemWorkflow.InstancesOf(item);
            /// <summary>The item's workflow instances (.WriteFile queues them as the destination item's workflows to restart).</summary>
            public List<ItemWorkflow> WorkflowAssociations => ItemWorkflow.InstancesOf(item);
            public List<ItemWorkflow> GetWorkflowInstances() => ItemWorkflow.InstancesOf(item);
            /// <summary>The associations the item can be started with (.ProcessList, on the destination item).</summary>
            public List<ItemWorkflow> GetAssociations() => ItemWorkflow.AssociationsOf(item);
        }
    }
}
