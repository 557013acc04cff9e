// The web's workflow templates by name (missing from the first commit): .TemplatesAndNavigation's ProcessWorkflowData rewrites a workflow's
// association data only for a template the source web lists (GetWorkflowTemplatesname().ContainsKey(name)), and .PauseWorkflows's
// CreateUnavailableWorkflows asks whether a template id is among the source web's (GetWFTypesMap().ContainsValue(id)).
// Both read the same map: template name -> template id, as the web's client object model lists them.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class SPWebWorkflowTemplateMembers
    {
        /// <summary>The web's workflow templates, name to id; empty where the web can't be read.</summary>
        public static Dictionary<string, string> GetWorkflowTemplatesname(this SPWeb web)
        {
            Dictionary<string, string> templates = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            try
            {
                using (ClientContext context = web.RequestManager.CreateClientContext(web.Url))
                {
                    IEnumerable<WorkflowTemplate> loaded = context.LoadQuery(context.Web.WorkflowTemplates.Include(t => t.Name, t => t.Id));
                    context.ExecuteQuery();
                    foreach (WorkflowTemplate template in loaded)
                    {
                        templates[template.Name] = template.Id.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetWorkflowTemplatesname", web.Url, ex.Message);
            }
            return templates;
        }

        /// <summary>The web's workflow templates, name to id (the ids as text).</summary>
        public static Dictionary<string, string> GetWFTypesMap(this SPWeb web) => web.GetWorkflowTemplatesname();
    }
}
