// TaskRunnerCore.EnableWorkflowFeature (missing from the first commit): .PauseWorkflows's CreateUnavailableWorkflows hands it each
// source workflow whose template the destination lacks or that the source's template map does not hold, before the
// workflows are associated (.ProcessList). A template the destination has is associated under the destination's own name; one it
// lacks gets the feature of that id activated (in the site collection for site workflows, else in the web) through the
// server service where the run reaches the destination through it, else through the client object model. A workflow
// whose template can't be made available goes into processedDetails, which the caller drops from those it associates.
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void EnableWorkflowFeature(string templateId, bool isSiteLevel, SPWeb targetWeb, WorkflowDetails detail, bool hasInDestinationWeb, string existingName, ref List<WorkflowDetails> processedDetails)
        {
            if (hasInDestinationWeb)
            {
                if (!string.IsNullOrEmpty(existingName))
                {
                    detail.BaseTemplateName = existingName;
                }
                return;
            }
            string error = string.Empty;
            bool enabled = false;
            try
            {
                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                {
                    enabled = isSiteLevel ? _x64updater.ActivateSiteCollectionFeature(templateId) : _x64updater.ActivateWebFeature(templateId, out error);
                }
                else
                {
                    using (ClientContext context = _destinationRequestManager.CreateClientContext(targetWeb.Url))
                    {
                        FeatureCollection features = isSiteLevel ? context.Site.Features : context.Web.Features;
                        features.Add(new Guid(templateId), true, FeatureDefinitionScope.None);
                        context.ExecuteQuery();
                        enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                error = ex.Message;
            }
            if (!enabled)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0} : {1}", detail.Name, error);
                processedDetails.Add(detail);
            }
        }
    }
}
