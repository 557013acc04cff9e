/*
 * Reads a list's data from the server as XML: each request URL is built from a ResourceStrings
 * format string, the owner's ApiHandler base address and the list Id, then loaded through
 * context.LoadXmlDocumentAsync and queried with XPath using SharePointClient.DefaultNamespaces.
 * LoadProperties fills the list's state, including the Id that the views, items, server-relative
 * URL and role-assignment requests all format into their URLs, so it must run before them.
 * MountAsync loads views and then fields. Almost every method catches its own exceptions, logs the
 * message and returns null, an empty result or nothing, so callers see failure as absence.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading.Tasks;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;
namespace App.Principals
{
	public partial class ContentScanner
	{
		private sealed partial class ListContentScanner : ListBase, IDocumentSource<System.Xml.XPath.XPathNavigator>
		{
			/// <summary>
			/// The decoded fragment is appended back onto LocalPath because Uri splits off anything
			/// after '#'; for example ".../Docs/a#b.docx" gives LocalPath "/Docs/a" and Fragment
			/// "#b.docx", which rejoin as "/Docs/a#b.docx" before escaping.
			/// </summary>
			protected internal override async System.Threading.Tasks.Task<DocumentConnector> GetItemByUrlAsync(System.Uri url)
			{
				try
				{
					string fragment = System.Web.HttpUtility.UrlDecode(url.Fragment);
					string relativeUrl = (string.IsNullOrEmpty(fragment) ? url.LocalPath : System.String.Concat(url.LocalPath, fragment));
					string fileName = StringExtensions.EscapeUri(relativeUrl);
					System.String path = System.String.Empty;
					// Two request formats are chosen by whether the owner supports server-relative
					// paths; both take the base address with trailing slashes trimmed and the
					// escaped file name.
					if (this.owner.SupportsFeature(ContentScanner.FeatureSupported.ServerRelativePath))
					{
						path = System.String.Format(ResourceStrings.erx(), this.owner.ApiHandler.fwg.TrimEnd('/'), StringExtensions.FormatEscaped(fileName));
					}
					else
					{
						path = System.String.Format(ResourceStrings.ery(), this.owner.ApiHandler.fwg.TrimEnd('/'), StringExtensions.FormatEscaped(fileName));
					}
					// A null document falls through to the final return null, the same result as a
					// missing or empty page name.
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(path);
					if (document != null)
					{
						System.Xml.XPath.XPathNavigator navigator = document.CreateNavigator();
						// The null-conditional operators turn a missing node into null, which the
						// emptiness check below treats as not found.
						string pageName = navigator?.SelectSingleNode(ResourceStrings.erz(), SharePointClient.DefaultNamespaces)?.Value;
						if (!(System.String.IsNullOrEmpty(pageName)))
						{
							DocumentConnector page = new DocumentConnector(this.owner, pageName);
							// The connector is returned only after its aby call has been awaited.
							await page.aby();
							return page;
						}
					}
				}
				catch (System.Exception ex)
				{
					// Any exception from URL building, loading or parsing is logged with its
					// message only, and the method then returns null like the not-found case.
					LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty, ResourceStrings.erk(), ResourceStrings.eqm(), ex.Message);
				}
				return null;
			}
			/// <summary>
			/// Same lookup as GetItemByUrlAsync but with one fixed request format and no feature
			/// switch.
			/// </summary>
			protected internal override async System.Threading.Tasks.Task<DocumentConnector> GetItemByFolderUrlAsync(System.Uri url)
			{
				try
				{
					string fragment = System.Web.HttpUtility.UrlDecode(url.Fragment);
					string localPath = (string.IsNullOrEmpty(fragment) ? url.LocalPath : System.String.Concat(url.LocalPath, fragment));
					string pagePath = StringExtensions.EscapeUri(localPath);
					string requestUrl = System.String.Format(ResourceStrings.erw(), this.owner.ApiHandler.fwg.TrimEnd('/'), StringExtensions.FormatEscaped(pagePath));
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(requestUrl);
					if (document != null)
					{
						System.Xml.XPath.XPathNavigator navigator = document.CreateNavigator();
						string pageName = navigator?.SelectSingleNode(ResourceStrings.erz(), SharePointClient.DefaultNamespaces)?.Value;
						if (!(System.String.IsNullOrEmpty(pageName)))
						{
							DocumentConnector page = new DocumentConnector(this.owner, pageName);
							await page.aby();
							return page;
						}
					}
				}
				catch (System.Exception caughtError)
				{
					LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty, ResourceStrings.erk(), ResourceStrings.erl(), caughtError.Message);
				}
				return null;
			}
			protected override async System.Threading.Tasks.Task<string> GetServerRelativeUrlAsync()
			{
				try
				{
					// Uses fwf, not trimmed, instead of the fwg address used by the item lookups,
					// and needs Id to be set already.
					string path = System.String.Format(ResourceStrings.esd(), this.owner.apiHandler.fwf, this.Id);
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(path);
					// The document and selected node are not null-checked here, so an absent
					// result throws, is caught below, and the method returns null.
					System.Xml.XPath.XPathNavigator navigator = document.CreateNavigator();
					return navigator.SelectSingleNode(ResourceStrings.eku(), SharePointClient.DefaultNamespaces).Value;
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty, ResourceStrings.erk(), ResourceStrings.ejv(), ex.Message);
				}
				return null;
			}
			protected override async System.Threading.Tasks.Task<System.Collections.Generic.IList<SharePointView>> GetViewsAsync()
			{
				// The list exists before the request so that any failure still returns a list,
				// possibly empty, never null.
				System.Collections.Generic.List<SharePointView> views = new System.Collections.Generic.List<SharePointView>();
				try
				{
					string path = System.String.Format(ResourceStrings.esb(), this.owner.apiHandler.fwg.TrimEnd('/'), this.Id);
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(path);
					System.Xml.XPath.XPathNavigator navigator = document.CreateNavigator();
					System.Xml.XPath.XPathNodeIterator nodes = navigator.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
					foreach (System.Xml.XPath.XPathNavigator node in nodes)
					{
						// Each view is built in its own try, so one malformed node is logged and
						// skipped while the remaining views are still collected.
						try
						{
							views.Add(new SharePointView(this.owner, node));
						}
						catch (System.Exception itemError)
						{
							LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.esc(), itemError.Message);
						}
					}
					return views;
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.esc(), ex.Message);
				}
				return views;
			}
			protected internal override async System.Threading.Tasks.Task MountAsync()
			{
				try
				{
					// The views result is discarded here; GetViewsAsync already catches its own
					// errors, so this catch mostly sees failures from GetFieldsAsync.
					await this.GetViewsAsync();
					await this.GetFieldsAsync();
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.esb(), ex.Message);
				}
			}
			/// <summary>
			/// Expects a navigator positioned on the list's properties element; RequireNavigator is
			/// used for values that must exist, GetValueOrEmpty for Summary and ServerPath, which
			/// may be absent.
			/// </summary>
			public void LoadProperties(System.Xml.XPath.XPathNavigator propertiesNavigator)
			{
				// Keeps the raw properties XML alongside the parsed values.
				this.SchemaXml2 = propertiesNavigator.OuterXml;
				this.IsHidden = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjc(), SharePointClient.DefaultNamespaces), ResourceStrings.fja()).ValueAsBoolean;
				// The integer is cast straight to the enum, so a number with no named member is
				// stored as-is rather than rejected.
				this.listTemplate = (Pelvera.SharePoint.Core.SPListTemplateType)XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjd(), SharePointClient.DefaultNamespaces), ResourceStrings.fje()).ValueAsInt;
				this.BaseType = (Pelvera.SharePoint.Core.SPBaseType)XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.eld(), SharePointClient.DefaultNamespaces), ResourceStrings.fbq()).ValueAsInt;
				this.IsCatalog = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjf(), SharePointClient.DefaultNamespaces), ResourceStrings.fjg()).ValueAsBoolean;
				this.Title = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjh(), SharePointClient.DefaultNamespaces), ResourceStrings.fji()).Value;
				this.ItemCount = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjj(), SharePointClient.DefaultNamespaces), ResourceStrings.fiy()).ValueAsInt;
				this.LastModified = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fck(), SharePointClient.DefaultNamespaces), ResourceStrings.fcl()).ValueAsDateTime;
				// The Guid constructor throws on a malformed value, which aborts the rest of the
				// load because nothing here catches it.
				this.Id = new System.Guid(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.ҹ(), SharePointClient.DefaultNamespaces), ResourceStrings.Һ()).Value);
				this.Path = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.dyw(), SharePointClient.DefaultNamespaces), ResourceStrings.enl()).Value;
				this.Summary = XPathExtensions.GetValueOrEmpty(propertiesNavigator.SelectSingleNode(ResourceStrings.dyl(), SharePointClient.DefaultNamespaces));
				this.DefaultViewUrl = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.elc(), SharePointClient.DefaultNamespaces), ResourceStrings.fjk()).Value;
				this.IsSystemList = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.һ(), SharePointClient.DefaultNamespaces), ResourceStrings.Ә()).ValueAsBoolean;
				this.IsReadOnly = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.fjl(), SharePointClient.DefaultNamespaces), ResourceStrings.fiu()).ValueAsBoolean;
				// These three read the selected node directly rather than through
				// RequireNavigator.
				this.AllowsVersioning = propertiesNavigator.SelectSingleNode(ResourceStrings.fjm(), SharePointClient.DefaultNamespaces).ValueAsBoolean;
				this.AllowsContentTypes = propertiesNavigator.SelectSingleNode(ResourceStrings.fjn(), SharePointClient.DefaultNamespaces).ValueAsBoolean;
				this.IsLocked = propertiesNavigator.SelectSingleNode(ResourceStrings.fjo(), SharePointClient.DefaultNamespaces).ValueAsBoolean;
				this.ServerPath = XPathExtensions.GetValueOrEmpty(propertiesNavigator.SelectSingleNode(ResourceStrings.fbo(), SharePointClient.DefaultNamespaces));
			}
			protected internal override async System.Threading.Tasks.Task GetItemsAsync(Func<DocumentConnector, System.Threading.Tasks.Task<bool>> action)
			{
				try
				{
					// The request filter embeds the same 5000 limit that caps the loop below; the
					// format differs by whether item-list indexing is supported.
					string filter = System.String.Empty;
					if (this.owner.SupportsFeature(ContentScanner.FeatureSupported.ItemListIndex))
					{
						filter = System.String.Format(ResourceStrings.frs(), 5000);
					}
					else
					{
						filter = System.String.Format(ResourceStrings.free(), 5000);
					}
					string path = System.String.Format(ResourceStrings.esg(), this.owner.ApiHandler.fwg.TrimEnd('/'), this.Id, filter);
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(path);
					if (document != null)
					{
						// Counts only items whose callback returned true; an item whose
						// construction or callback throws is logged and not counted.
						int count = 0;
						System.Xml.XPath.XPathNavigator navigator = document.CreateNavigator();
						System.Xml.XPath.XPathNodeIterator nodes = navigator.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
						foreach (System.Xml.XPath.XPathNavigator node in nodes)
						{
							try
							{
								DocumentConnector item = new DocumentConnector(this.owner, this, node);
								// A false result from the callback stops enumeration at once,
								// before the count is incremented.
								if (!(await action(item)))
								{
									break;
								}
								count++;
								// Caps delivery at 5000 items: after the 5000th successful
								// callback the loop stops even if the response held more nodes.
								if (count == 5000)
								{
									break;
								}
							}
							catch (System.Exception itemError)
							{
								LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.ejy(), itemError.Message);
							}
						}
					}
				}
				catch (System.Exception ex)
				{
					// Failures outside a single item, such as loading the document, end the scan
					// and are logged; the callback may already have run for some items.
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.ejy(), ex.Message);
				}
			}
			protected internal override async System.Threading.Tasks.Task GetItemsAsync(Func<FolderItem, System.Threading.Tasks.Task<bool>> action)
			{
				try
				{
					System.Uri uriOfListItemXml = new System.Uri(System.String.Format(ResourceStrings.esh(), this.owner.ApiHandler.fwg.TrimEnd('/'), this.Id, Pelvera.SharePoint.Core.SPViewScope.DefaultValue));
					// The writer lives only for this block, so the object handed to the callback
					// must finish its work before the callback returns and the writer is disposed.
					using (EearkfPAn0CsWlvwnnD9Fx50M writer = new EearkfPAn0CsWlvwnnD9Fx50M(this.context))
					{
						writer.AddRootElement(ResourceStrings.ela());
						writer.AddOmmitedElement(WlcRwoOw5Hx76KcszM8.g3vcp.fis, aw.fen(0, 12));
						// The callback is invoked once with an object built from the owner, this
						// scanner and the writer.
						if (!(await action(new Pelvera.SharePoint.Core.dH(this.owner, this, writer))))
						{
							return;
						}
					}
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.erq(), ResourceStrings.ers(), ex.Message);
				}
			}
			protected internal override async System.Threading.Tasks.Task UpdateChoiceFieldAsync(FieldDefinition field, string formDigest)
			{
				try
				{
					System.Uri uriOfFieldChoicesXml = new System.Uri(System.String.Format(ResourceStrings.eps(), this.owner.ApiHandler.fwg, this.Id, field.B6XbadEFnmi));
					string requestUri = wHPDd6kahQ.azr(System.Text.Encoding.Default);
					string text;
					// Root elements are added in a fixed sequence before the text is produced, and
					// the field's B6XbadEFnmi is loaded from the writer's result in the same
					// block.
					using (EearkfPAn0CsWlvwnnD9Fx50M writer = new EearkfPAn0CsWlvwnnD9Fx50M(this.context))
					{
						writer.AddRootElement(ResourceStrings.elr());
						writer.AddRootElement(ResourceStrings.elu());
						writer.AddRootElement(ResourceStrings.elw());
						writer.AddRootElement(ResourceStrings.ely());
						writer.AddRootElement(ResourceStrings.elx());
						writer.AddRootElement(ResourceStrings.elv());
						writer.AddRootElement(ResourceStrings.elt());
						writer.AddRootElement(ResourceStrings.ele());
						text = writer.oWggSMfKKW1xGH0du1X(ResourceStrings.elf());
						((WlcRwoOw5Hx76KcszM8.g3vcp.PlSk9bfI6pMd6Iuml9b) field.B6XbadEFnmi).LoadProperties((writer.qFXOpvtKbeoevNUtwIV(requestUri, ResourceStrings.elj(), ResourceStrings.elb(), ResourceStrings.els(), ResourceStrings.elz(), ResourceStrings.elp(), ResourceStrings.elm(), ResourceStrings.elg(), ResourceStrings.elq())).srHOfdfv0(ResourceStrings.ekv()));
					}
					// Sending is wrapped separately so a send failure is logged under its own
					// message, distinct from a failure while building the request.
					try
					{
						await this.context.KQYO5h(uriOfFieldChoicesXml, formDigest, text);
						// The field's cache is cleared only when the send completed without
						// throwing.
						field.Soebj.Cache.Clear();
					}
					catch (System.Exception ex)
					{
						LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.ekb(), ex.Message);
					}
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.ekr(), ResourceStrings.eks(), ex.Message);
				}
			}
			protected override System.Threading.Tasks.Task<Pelvera.SharePoint.Core.SPListTemplateType> GetBaseTemplateAsync()
			{
				// Returns the template captured by LoadProperties without any request; before
				// LoadProperties runs it is the field's default value.
				return System.Threading.Tasks.Task.FromResult(this.listTemplate);
			}
			protected override async System.Threading.Tasks.Task<System.String> GetRoleAssignmentsSchemaXmlAsync()
			{
				try
				{
					string path = System.String.Format(ResourceStrings.erp(), this.owner.ApiHandler.fwf, this.Id);
					System.Xml.XPath.XPathDocument document = await this.context.LoadXmlDocumentAsync(path);
					// Returns the whole response as its outer XML string; any failure, including a
					// null document, leads to null.
					string schemaXml = document.CreateNavigator().OuterXml;
					return schemaXml;
				}
				catch (System.Exception ex)
				{
					LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty, ResourceStrings.eka(), ResourceStrings.ekb(), ex.Message);
				}
				return null;
			}
		}
	}
}
