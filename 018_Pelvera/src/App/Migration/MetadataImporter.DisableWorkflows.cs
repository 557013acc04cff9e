/*
 * Turns off the enabled SharePoint workflow associations on the configured list and on that list's
 * content types, and records each disabled association's name in disabledWorkflowNames. One client
 * context for the site URL serves every query. It first loads the list by title, then fetches the
 * list's enabled associations and its content types in a single round trip. Content-type
 * associations are loaded one content type at a time. Each disable is sent in its own
 * ExecuteQuery, so a failure is logged and the remaining associations are still processed. Errors
 * are written to the export logger and are not rethrown.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        private void DisableActiveWorkflows()
        {
            // A new list is created on each call, so names recorded by an earlier run are dropped.
            disabledWorkflowNames = new List<string>();
            using (ClientContext context = ClientContextFactory2.CreateContext(SiteSettings.GetInstance().GetSiteUrl()))
            {
                var web = context.Web;

                var listTitle = SiteSettings.GetListTitle();

                // LoadQuery only queues the request; nothing is fetched until ExecuteQuery runs.
                // The Include call limits the loaded properties to Title and ContentTypes, and the
                // Where clause filters lists by title on the server.
                var contextLists = context.LoadQuery(
                                        web.Lists.Include(
                                                    z => z.Title,
                                                    z => z.ContentTypes
                                                 ).Where(z => z.Title == listTitle));
                try
                {
                    context.ExecuteQuery();
                }
                catch (System.Exception ex)
                {
                    Logging.ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.LoadListStep(), ex.Message);
                }

                // Takes the first list whose title matches. With no match this is null, and the
                // later member access lands in the catch at the bottom.
                var list = contextLists.FirstOrDefault();

                try
                {

                    // This query and the content-type query below are both queued and sent
                    // together by the single ExecuteQuery that follows them.
                    var associations =
                                    context.LoadQuery(
                                                list.WorkflowAssociations.Include(
                                                                z => z.Enabled,
                                                                z => z.Name
                                                            ).Where(z => z.Enabled == true)
                                          );


                    var contentTypes = context.LoadQuery(list.ContentTypes.Include(
                                                            z => z.Name,
                                                            z => z.WorkflowAssociations
                                                           )
                                                          .Where(z => z.WorkflowAssociations != null));


                    context.ExecuteQuery();

                    foreach (var contentType in contentTypes)
                    {
                        // A content type's associations can only be queried once the content types
                        // have been loaded, so each content type needs its own round trip.
                        var contentTypeAssociations = context.LoadQuery(contentType.WorkflowAssociations.Include(
                                                                  z => z.Enabled,
                                                                     z => z.Name
                                                                 ).Where(z => z.Enabled == true));

                        context.ExecuteQuery();

                        foreach (var association in contentTypeAssociations)
                        {
                            if (association.Enabled)
                            {

                                association.Enabled = false;
                                association.Update();
                                // The name is added before the change is sent. It stays in
                                // disabledWorkflowNames even if the ExecuteQuery below fails and
                                // is logged.
                                disabledWorkflowNames.Add(association.Name);

                                try
                                {
                                    context.ExecuteQuery();
                                }
                                catch (Exception ex)
                                {
                                    Logging.ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.DisableContentTypeWorkflowStep(), ex.Message);
                                }
                            }
                        }
                    }

                    // Handles the list-level associations loaded earlier, after all content-type
                    // associations have been processed.
                    foreach (var association in associations)
                    {
                        if (association.Enabled)
                        {
                            association.Enabled = false;
                            association.Update();

                            disabledWorkflowNames.Add(association.Name);

                            try
                            {
                                context.ExecuteQuery();
                            }
                            catch (Exception ex)
                            {
                                Logging.ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.DisableListWorkflowStep(), ex.Message);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches any failure between loading the associations and the last disable
                    // that is not already caught inside the loops, for example a failed batch
                    // load.
                    Logging.ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.DisableWorkflowsStep(), ex.Message);
                }
            }
        }
    }
}
