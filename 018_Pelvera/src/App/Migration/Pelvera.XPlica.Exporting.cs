/*
 * Reads the workflow associations of the SharePoint site at the current connection URL through the
 * client object model and flattens them into WorkflowDetails records. Site-level associations are
 * loaded and tagged Site first. Then the site's content types are loaded, and each one's
 * associations are fetched in their own round trip and tagged SiteContentType together with the
 * content type name. Any exception is logged and its message handed back through the out
 * parameter, while the method still returns whatever list exists at that point.
 */
using Logging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
	public class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
	{
		/// <summary>
		/// Returns site and content-type workflow associations in one list, site entries first; e
		/// carries an error message, or stays empty on success.
		/// </summary>
		public List<WorkflowDetails> GetWorkflowDetails(out string e)
		{
			// Stays null if the failure happens before the first query returns, so callers can
			// tell "nothing read" apart from an empty list.
			List<WorkflowDetails> list = null;
			WorkflowDetails workflowDetails = null;
			// The out value is set to empty here and receives the error message if a round trip
			// fails.
			e = string.Empty;
			try
			{
				using (ClientContext clientContext = ClientContextFactory.GetClientContext(ConnectionSettings.GetCurrentUrl()))
				{
					Microsoft.SharePoint.Client.Web web = clientContext.Web;
					// Include names every property read below; reading a property that was not
					// requested after ExecuteQuery makes the client object model throw.
					IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> enumerable = clientContext.LoadQuery<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation>(web.WorkflowAssociations.Include(new Expression<Func<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation, object>>[]
					{
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AllowManual,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AssociationData,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AutoStartChange,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AutoStartCreate,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.BaseId,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Description,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Enabled,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.HistoryListTitle,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Name,
						(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.TaskListTitle
					}).Select((Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa));
					// LoadQuery only queues the request; the enumerable stays empty until this
					// round trip fills it.
					clientContext.ExecuteQuery();
					// Created only after the first round trip succeeds, so a later failure returns
					// the site entries gathered so far.
					list = new List<WorkflowDetails>();
					using (IEnumerator<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> enumerator = enumerable.GetEnumerator())
					{
						while (enumerator.MoveNext())
						{
							Microsoft.SharePoint.Client.Workflow.WorkflowAssociation workflowAssociation = enumerator.Current;
							workflowDetails = new WorkflowDetails();
							workflowDetails.Name = workflowAssociation.Name;
							workflowDetails.AllowManual = workflowAssociation.AllowManual;
							workflowDetails.AssociationData = workflowAssociation.AssociationData;
							workflowDetails.AutoStartChange = workflowAssociation.AutoStartChange;
							workflowDetails.AutoStartCreate = workflowAssociation.AutoStartCreate;
							workflowDetails.Description = workflowAssociation.Description;
							workflowDetails.Enabled = workflowAssociation.Enabled;
							workflowDetails.HistoryListTitle = workflowAssociation.HistoryListTitle;
							workflowDetails.TaskListTitle = workflowAssociation.TaskListTitle;
							// The template identifier is taken from the association's BaseId.
							workflowDetails.TemplateId = workflowAssociation.BaseId;
							// Site entries leave ContentTypeName unset; only the content-type pass
							// below fills it.
							workflowDetails.Type = AssociationType.Site;
							list.Add(workflowDetails);
						}
					}
					// Loads each content type's name and association collection in one batch,
					// keeping only content types whose WorkflowAssociations is not null.
					IEnumerable<Microsoft.SharePoint.Client.ContentType> enumerable2 = clientContext.LoadQuery<Microsoft.SharePoint.Client.ContentType>(web.ContentTypes.Include(new Expression<Func<Microsoft.SharePoint.Client.ContentType, object>>[]
					{
						(Microsoft.SharePoint.Client.ContentType ct) => ct.Name,
						(Microsoft.SharePoint.Client.ContentType ct) => ct.WorkflowAssociations
					}).Where((Microsoft.SharePoint.Client.ContentType ct) => ct.WorkflowAssociations != null));
					clientContext.ExecuteQuery();
					foreach (Microsoft.SharePoint.Client.ContentType contentType in enumerable2)
					{
						// Each content type costs its own ExecuteQuery, so ten content types mean
						// ten more round trips after the two above.
						IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> enumerable3 = clientContext.LoadQuery<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation>(contentType.WorkflowAssociations.Include(new Expression<Func<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation, object>>[]
						{
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AllowManual,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AssociationData,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AutoStartChange,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.AutoStartCreate,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.BaseId,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Description,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Enabled,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.HistoryListTitle,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.Name,
							(Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa.TaskListTitle
						}).Select((Microsoft.SharePoint.Client.Workflow.WorkflowAssociation wfa) => wfa));
						clientContext.ExecuteQuery();
						foreach (Microsoft.SharePoint.Client.Workflow.WorkflowAssociation workflowAssociation in enumerable3)
						{
							workflowDetails = new WorkflowDetails();
							// The owning content type's name lets a consumer tell apart
							// associations with the same Name on different content types.
							workflowDetails.ContentTypeName = contentType.Name;
							workflowDetails.Name = workflowAssociation.Name;
							workflowDetails.AllowManual = workflowAssociation.AllowManual;
							workflowDetails.AssociationData = workflowAssociation.AssociationData;
							workflowDetails.AutoStartChange = workflowAssociation.AutoStartChange;
							workflowDetails.AutoStartCreate = workflowAssociation.AutoStartCreate;
							workflowDetails.Description = workflowAssociation.Description;
							workflowDetails.Enabled = workflowAssociation.Enabled;
							workflowDetails.HistoryListTitle = workflowAssociation.HistoryListTitle;
							workflowDetails.TaskListTitle = workflowAssociation.TaskListTitle;
							workflowDetails.TemplateId = workflowAssociation.BaseId;
							workflowDetails.Type = AssociationType.SiteContentType;
							list.Add(workflowDetails);
						}
					}
				}
			}
			catch (Exception ex)
			{
				// The failure is logged here and also returned to the caller through e; execution
				// then falls through to the return with no rethrow.
				ExportLogger.GetInstance().WriteToLog(Strings.GetLogSource(), Strings.GetWorkflowDetailsError(), ex.Message);
				e = ex.Message;
			}
			// On failure this is null or a partial list, depending on how far the round trips got
			// before the exception.
			return list;
		}
	}
}
