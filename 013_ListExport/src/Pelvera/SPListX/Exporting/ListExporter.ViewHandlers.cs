namespace Pelvera.SPListX.Exporting
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using System.Xml;
	using Pelvera.SPListX;
	using Pelvera.SPListX.Exporting;
	using LogAccess;
	using RemoteSiteModel;
	using RemoteConnection;
	using Pelvera.SPListX.Exporting.ProcessManagement;
	using System.Data;
	using System.IO;
	using System.Runtime.InteropServices;
	using Pelvera.SharePoint.Remoting.RequestManagement;

	public partial class ListExporter
	{
		/// <summary>
		///     This class is responsible for exporting files in document library.
		/// </summary>
		private class ab : aa
		{
			/// <summary>
			/// A zero te means the first Export call still has to read the total count.
			/// </summary>
			public ab()
			{
				parentEntryPath = string.Empty;
				viewGuid = Guid.Empty;
				filterText = string.Empty;
				te = 0;
			}

			/// <summary>
			///   Gets the xml content without Include, View and ViewFields tag in a CamlQuery.
			/// </summary>
			/// <param name="caml">The CamlQuery</param>
			/// <returns>Xml content without Include, View and ViewFields tag in a CamlQuery</returns>
			private XmlNode GetViewContentNode(string caml)
			{
				XmlNode returnXmlNode = null;
				// returns the xml content without Include, View and ViewFields tag in a CamlQuery
				try
				{
					if (!string.IsNullOrEmpty(caml))
					{
						XmlDocument tempXmlDocument = new XmlDocument();
						// The resolver is cleared so the wrapped query cannot pull in external
						// entities.
						tempXmlDocument.XmlResolver = null;
						// The query is wrapped by the abo and abp strings so fragments with
						// several top-level nodes still parse; a parse error is logged and null is
						// returned.
						tempXmlDocument.LoadXml(bg.abo() + caml + bg.abp());
						IEnumerable<XmlNode> elementView = tempXmlDocument.FirstChild.ChildNodes.Cast<XmlNode>().Where(element => element.Name.Equals(bg.Ө(), StringComparison.InvariantCultureIgnoreCase));
						if (elementView.Count() > 0)
						{
							XmlNode returnView = elementView.FirstOrDefault();

							if (returnView != null)
							{
								// Only the first child of the first matching element is taken;
								// further children are dropped.
								returnXmlNode = returnView.FirstChild;
							}
						}
					}
				}
				catch (Exception obj)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abq(), bg.abr(), new object[] { caml, obj.Message });
				}
				return returnXmlNode;
			}

			/// <summary>
			///    Appends the specified filter using the caml. If View has filter tgs append it with AND operator.
			/// </summary>
			/// <param name="camlView">    The caml view.</param>
			/// <param name="appendFilter">The append filter.</param>
			/// <returns>
			///    Appended caml query
			/// </returns>
			private string AppendFilter(string camlView, string appendFilter)
			{
				XmlNode viewContentNode = null;
				XmlNode xmlNode        = null;

				try
				{
					// The filter is parsed only when the view yields content; if either part is
					// missing the filter alone is returned, discarding the view's own clause.
					viewContentNode = GetViewContentNode(camlView);
					//Appends the specified filter using the camlview.
					if (viewContentNode != null)
					{
						xmlNode = GetViewContentNode(appendFilter);
					}

					if (xmlNode != null)
					{
						//Intialize the XMLDocument which returns the new camlview
						XmlDocument doc = new XmlDocument();
						//Create element as View 
						XmlElement viewElement = doc.CreateElement(bg.Ө());
						//Create the element that combines both nodes
						XmlElement combineElement = doc.CreateElement(bg.abm());
						//Returns a duplicate of the view node.
						XmlNode viewCopy = doc.ImportNode(viewContentNode, true);
						//Returns a duplicate of the filter node.
						XmlNode filterCopy = doc.ImportNode(xmlNode, true);
						//Appends the view element node at the specified XmlNode
						doc.AppendChild(viewElement);
						//Appends the combining element to the view element
						viewElement.AppendChild(combineElement);
						//Appends the node at the specified XmlNode
						combineElement.AppendChild(viewCopy);
						// Both nodes are imported, because nodes from other documents cannot be
						// appended directly.
						combineElement.AppendChild(filterCopy);
						return viewElement.OuterXml;
					}
					else
					{
						return appendFilter;
					}
				}
				catch (Exception caught)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.abn(), caught.Message);
				}
				return appendFilter;
			}

			public ListItemExportHandlerType qwP4V { get { return ListItemExportHandlerType.File; } }

			/// <summary>
			///   Export files stream data and write into packages / files in the disk.
			/// </summary>
			/// <param name="itemResult">The item result.</param>
			public void Export(ListItemResult itemResult)
			{
				// This handler returns at once for items the check flags, which the folder handler
				// keeps instead.
				if (itemResult.IsFolderResult())
				{
					return;
				}

				bool success = true;
				DocumentRecord listItem = null;

				try
				{
					success = true;

					// On the first call bqo takes the total count and bqp is left at 0, since te++
					// yields the old value.
					if (te == 0)
					{
						td.bqp = 0d;
						td.bqo = ((__nac89c6f4c3baaaebcfa10cd7)itemResult).__nf39aa3e85a3b7f8f08a00fcd();
						td.bqp = te++;
					}
					// When bqj is not set, the call only requests the file count and exports
					// nothing.
					if (!td.bqj)
					{
						td.currentWeb.RequestManager.ZYKeJ(RequestType.FilesCount);
						return;
					}
					try
					{
						td.TaskRunnerEventSource.ShowServerBusy(false);

						// Get spListItem
						if ((int)currentList.GetWeb().GetObjectVersion().GetServerFamily() < 2)
						{
							listItem = currentList.GetFile(itemResult.yOvfbZ());
						}
						else
						{
							listItem = currentList.r0cFN(itemResult.GetResultPath(), itemResult.GetResultListId(), itemResult.GetResultItemId(), itemResult.GetResultFieldValues());
						}
						if (listItem.ObjectExists())
						{
							td.oz(G5yZ2, itemResult.GetResultPath(), 1d, listItem, viewGuid, parentEntryPath);
						}
					}
					catch (Exception caught)
					{
						success = false;
						td.ResultNumber = -11;
						td.kx = bg.aee();
						td.ResultRemarks = caught.Message;
						ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aef(), bg.aeg(), new object[] { caught.Message, caught.StackTrace });
					}
					finally
					{
						// Dispose all the objects which is going to be used again.
						if (null != listItem)
						{
							// The item is disposed even on failure so it is not held across calls.
							listItem.Dispose();
							listItem = null;
						}

						if (!success)
						{
							td.rb();
						}
					}

					// A progress line is logged every 100 attempts, never at zero.
					if ((td.handledItemCount != 0)
						&& (td.handledItemCount % 100 == 0))
					{
						ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aef(), bg.aeg(), bg.abf() + td.handledItemCount);
					}
				}
				catch (Exception caught)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aef(), bg.aeh(), caught.Message);
				}
			}

			public ItemRequestQuery GetQueryString(ref ItemRequestQuery query)
			{
				// From level 2 up, the query strings start with the prefix abh when no view is
				// set.
				if ((int)currentWeb.GetObjectVersion().GetServerFamily() >= 2)
				{
                    
                    if (viewGuid.Equals(Guid.Empty))
                    {
						query.SetQueryText(bg.abh());
						if (!string.IsNullOrEmpty(filterText)){
							
							// With a filter, the earlier call is followed by a second one that
							// adds the filter after the prefix.
							query.SetQueryText(bg.abh() + filterText);
						}
                    }
					else if (string.IsNullOrEmpty(filterText))
					{
						query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}
					else
					{
						query.SetQueryText(bg.abh() + AppendFilter(listView.GetCamlQuery().GetCamlQuery(), filterText));
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}
				}
                //SPListManager without Caml
                else
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(filterText))
                        {
                            // Without a view or a filter, the field named by abi is preferred over
                            // abk; with neither field the query is empty.
                            if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()) != null)
                            {
                                query.SetQueryText(bg.abj());
                            }
                            else if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abk()) != null)
                            {
                                query.SetQueryText(bg.abl());
                            }
                            else
								query.SetQueryText(String.Empty);
                        }else
                            query.SetQueryText(filterText);

                    }
                    else if (string.IsNullOrEmpty(filterText))
                    {
                        query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
                        query.SetViewFieldsXml(listView.GetViewFieldsXml());
                    }
                    else
                    {
                        query.SetQueryText(AppendFilter(listView.GetCamlQuery().GetCamlQuery(), filterText));
                        query.SetViewFieldsXml(listView.GetViewFieldsXml());
                    }
                }

				return query;
			}

			/// <summary>
			///  Prepares to Document Library specific settings like user query string.
			/// </summary>
			/// <param name="runnerCore">        The export runner core.</param>
			/// <param name="sourceList">        The source list.</param>
			/// <param name="view">              The view.</param>
			/// <param name="destinationUrl">    The destination URL.</param>
			/// <param name="parentENodePath">   The parent E node path.</param>
			public void Prepare(ListExporter runnerCore, SiteList sourceList, ListViewInfo view, string destinationUrl, string parentENodePath)
			{
				
				td = runnerCore;
				currentList = sourceList;
				currentWeb = currentList.GetWeb();
				G5yZ2 = destinationUrl;
				parentEntryPath = parentENodePath;

				if (view != null)
				{
					listView = view;
					viewGuid = view.GetObjectId();
				}
				filterText = td.clImz;
			}

		}


		/// <summary>
		///     This class is responsible for exporting files and folders in document library.
		/// </summary>
		private class FilesAndFoldersHandler : aa
		{
			/// <summary>
			/// A zero tk means the first Export call still has to read the total count.
			/// </summary>
			public FilesAndFoldersHandler()
			{
				filterText = string.Empty;
				tk = 0;
			}

			/// <summary>
			///   Gets the xml content without Include, View and ViewFields tag in a CamlQuery.
			/// </summary>
			/// <param name="caml">The CamlQuery</param>
			/// <returns>Xml content without Include, View and ViewFields tag in a CamlQuery</returns>
			private XmlNode GetViewContentNode(string caml)
			{
				XmlNode returnXmlNode = null;
				// returns the xml content without Include, View and ViewFields tag in a CamlQuery
				try
				{
					if (!string.IsNullOrEmpty(caml))
					{
						XmlDocument tempXmlDocument = new XmlDocument();
						tempXmlDocument.XmlResolver = null;
						tempXmlDocument.LoadXml(bg.abo() + caml + bg.abp());
						IEnumerable<XmlNode> elementView = tempXmlDocument.FirstChild.ChildNodes.Cast<XmlNode>().Where(element => element.Name.Equals(bg.Ө(), StringComparison.InvariantCultureIgnoreCase));
						if (elementView.Count() > 0)
						{
							XmlNode returnView = elementView.FirstOrDefault();

							if (returnView != null)
							{
								returnXmlNode = returnView.FirstChild;
							}
						}
					}
				}
				catch (Exception obj)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abq(), bg.abr(), new object[] { caml, obj.Message });
				}
				return returnXmlNode;
			}

			/// <summary>
			///    Appends the specified filter using the caml. If View has filter tgs append it with AND operator.
			/// </summary>
			/// <param name="camlView">    The caml view.</param>
			/// <param name="appendFilter">The append filter.</param>
			/// <returns>
			///    Appended caml query
			/// </returns>
			private string AppendFilter(string camlView, string appendFilter)
			{
				XmlNode viewContentNode = null;
				XmlNode xmlNode = null;
				
				try
				{
					viewContentNode = GetViewContentNode(camlView);
					//Appends the specified filter using the camlview.
					if (viewContentNode != null)
					{
						xmlNode = GetViewContentNode(appendFilter);
					}
					
					if (xmlNode != null)
					{
						//Intialize the XMLDocument which returns the new camlview
						XmlDocument doc = new XmlDocument();
						//Create element as View 
						XmlElement viewNode = doc.CreateElement(bg.Ө());
						//Create the element that combines both nodes
						XmlElement filterNode = doc.CreateElement(bg.abm());
						//Returns a duplicate of the view node.
						XmlNode viewCopy = doc.ImportNode(viewContentNode, true);
						//Returns a duplicate of the filter node.
						XmlNode filterCopy = doc.ImportNode(xmlNode, true);
						//Appends the view element node at the specified XmlNode
						doc.AppendChild(viewNode);
						//Appends the combining element to the view element
						viewNode.AppendChild(filterNode);
						//Appends the node at the specified XmlNode
						filterNode.AppendChild(viewCopy);
						filterNode.AppendChild(filterCopy);
						//Gets the appended Caml query where filter and view nodes returns
						return viewNode.OuterXml;
					}
					else
					{
						return appendFilter;
					}
				}
				catch (Exception obj)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.abn(), obj.Message);
				}
				return appendFilter;
			}

			public ListItemExportHandlerType qwP4V { get { return ListItemExportHandlerType.Folder; } }

			/// <summary>
			///  Prepares to Document Library specific settings like user query string.
			/// </summary>
			/// <param name="runnerCore">        The export runner core.</param>
			/// <param name="sourceList">        The source list.</param>
			/// <param name="view">              The view.</param>
			/// <param name="destinationUrl">    The destination URL.</param>
			/// <param name="parentENodePath">   The parent E node path.</param>
			public void Prepare(ListExporter runnerCore, SiteList sourceList, ListViewInfo view, string destinationUrl, string parentENodePath)
			{
				tj = runnerCore;
				// Unlike the file handler, the list and its manager are taken from the runner
				// core, not from sourceList.
				th = sourceList.GetFullUrl();
				ti = destinationUrl;
				_listGuid = sourceList.GetObjectId();
				parentEntryPath = parentENodePath;
				currentWeb = tj.currentWeb;
				currentList = tj.currentList;
				if (view != null)
				{
					viewGuid = view.GetObjectId();
					listView = view;
				}
				filterText = tj.clImz;
			}

			public ItemRequestQuery GetQueryString(ref ItemRequestQuery query)
			{
				if ((int)currentWeb.GetObjectVersion().GetServerFamily() >= 2)
				{
					if (viewGuid.Equals(Guid.Empty))
					{
						if (string.IsNullOrEmpty(filterText))
						{
							query.SetQueryText(bg.abh());
						}
						else
						{
							// Folder queries use the prefix aec when a filter is present, not abh
							// as the file handler does.
							query.SetQueryText(bg.aec() + filterText);
						}
					}
					else if (string.IsNullOrEmpty(filterText))
					{
						query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}
					else
					{
						query.SetQueryText(bg.aec() + AppendFilter(listView.GetCamlQuery().GetCamlQuery(), filterText));
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}
				}
				else
				{
					//SPListManager without Caml
					if (viewGuid.Equals(Guid.Empty))
					{
						
						if (string.IsNullOrEmpty(filterText))
						{
							if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abi()) != null)
							{
								query.SetQueryText(bg.aed());
							}
							else if (currentList.GetListFields().GetByInternalNameOrTitle(bg.abk()) != null)
							{
								query.SetQueryText(bg.abl());
							}
							else
								query.SetQueryText(String.Empty);
						}else
							query.SetQueryText(filterText);
					}
					else if (string.IsNullOrEmpty(filterText))
					{
						query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}
					else
					{
						query.SetQueryText(AppendFilter(listView.GetCamlQuery().GetCamlQuery(), filterText));
						query.SetViewFieldsXml(listView.GetViewFieldsXml());
					}

				}
				
				return query;
			}

			/// <summary>
			///   Export files stream data and write into packages / files in the disk.
			/// </summary>
			/// <param name="itemResult">The item result.</param>
			public void Export(ListItemResult itemResult)
			{
				bool success = true;
				LibraryFolder foldeListItemr = null;
				try
				{
					success = true;

					if (tk == 0)
					{
						tj.bqp = 0d;
						tj.bqo = ((__nac89c6f4c3baaaebcfa10cd7)itemResult).__nf39aa3e85a3b7f8f08a00fcd();
						tj.bqp = tk++;
					}
					if (!tj.bqj)
					{
						tj.currentWeb.RequestManager.ZYKeJ(RequestType.FoldersCount);
						return;
					}
					// Only items that pass this check are folders worth exporting; all others are
					// skipped.
					if (!itemResult.IsFolderResult())
					{
						return;
					}
					foldeListItemr = null;
					try
					{
						// Get spFolderItem
						if ((int)currentList.GetWeb().GetObjectVersion().GetServerFamily() < 2)
						{
							foldeListItemr = currentList.Ifpm9(itemResult.yOvfbZ());
						}
						else
						{
							foldeListItemr = currentList.GetItemAtUrl(itemResult.GetResultPath(), itemResult.GetResultListId(), itemResult.GetResultItemId(), itemResult.GetResultFieldValues());
						}
						if (null != foldeListItemr && foldeListItemr.ObjectExists())
						{
							tj.GfrrfZ++;
							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__n7c6805c69d6f2747d1d935f8();
							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.UpdateFolderProcessed(tj.gc, tj.taskMode, tj.hw.__n48427b9fcbd9ec5c6fe2d22f());
							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.Persist();
							// Each folder gets a path from the parent path and a running number;
							// tl is never reset, so numbers stay unique within this handler.
							string currentENodePath = string.Format(bg.Ҹ(), parentEntryPath, tl += 1);

							// When ExportListItem returns false, bqp is increased here so the processed
							// count still moves on.
							if (!tj.ExportListItem(itemResult.GetResultListId(), ti, tj.hw.FolderOptions.ImportWithFolderStructure, 1d, foldeListItemr, listView, new ah(currentENodePath)))
							{
								tj.bqp++;
								tj.Lrplb();
							}
						}
						else
						{
							ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.adx(), bg.ady());
						}
					}
					catch (Exception caught)
					{
						success = false;
						tj.ResultNumber = -11;
						tj.kx = bg.adz();
						tj.ResultRemarks = caught.Message;
						ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.adx(), caught.Message);
					}
					finally
					{
						// Dispose all the objects which is going to be used again.
						if (null != foldeListItemr)
						{
							foldeListItemr.Dispose();
							foldeListItemr = null;
						}
						if (!success)
						{
							tj.rb();
						}
					}
				}
				catch (Exception caught)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aea(), bg.aeb(), caught.Message);
				}
			}
		}
	}
}
