/*
 * Fetches a remote list item's file content, attachments, site metadata and XML through the shared
 * HTTP client `Client2`, building each request URL from `Source` (site, parent list and item id)
 * and format strings in `ResourceStrings`. Most methods catch any exception, log it through
 * `LogHost`, and return a fallback (false, null, an empty list or an empty string) instead of
 * throwing. `GetDocumentIdAsync` has no catch, so its exceptions reach the caller.
 * `GetDocumentXmlAsync` calls `GetNavigatorAsync` twice, once for schema and once for data, and
 * merges the results. `DocumentItem` is a second nested cache type with a tick counter.
 */
using Diagnostics2;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
	public partial class DocumentConnector
	{
		private sealed partial class DocumentContext : CacheBase<XPathNavigator>, ICacheSource<XPathNavigator>
		{
			/// <summary>
			/// Returns true only after the whole body has been copied into `destination`. A null
			/// response or a non-success status is logged and yields false. If the copy throws
			/// partway, the error is logged and false is returned, but bytes already written stay
			/// in `destination`.
			/// </summary>
			public async Task<bool> CopyToAsync(Stream destination)
			{
				bool succeeded = false;
				// Declared before the try so the catch can still log it, even when reading
				// `Source` throws first.
				string siteUrl = string.Empty;
				try
				{
					siteUrl = this.Source.SiteUrl;
					string fileName = this.Source.Id;
					ContentScanner library = this.Source.ParentList;
					// Trimming the trailing '/' makes a base URL with or without a final slash
					// produce the same download URL.
					string contentUrl = string.Format(ResourceStrings.FileDownloadUrlFormat(), library.ApiHandler.BaseUrl.TrimEnd('/'), library.Id, fileName);
					// `ResponseHeadersRead` completes once the headers arrive, so the body is
					// streamed into `destination` below rather than buffered in memory first.
					using (HttpResponseMessage response = await this.Client2.SendRequestAsync(contentUrl, HttpCompletionOption.ResponseHeadersRead, default(CancellationToken)))
					{
						if (response == null)
						{
							LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.DownloadFailedMessage(), new string[] { siteUrl, ResourceStrings.RequestFailedText(), contentUrl });
						}
						else if (!response.IsSuccessStatusCode)
						{
							LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.DownloadFailedMessage(), new string[] { siteUrl, ResourceStrings.RequestFailedText(), contentUrl });
						}
						else
						{
							await response.Content.CopyToAsync(destination);
							succeeded = true;
						}
					}
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.DownloadFailedMessage(), new string[] { siteUrl, ex.Message });
				}
				return succeeded;
			}

			/// <summary>
			/// Returns the loader only after `MountAsync2` finishes. If construction or mounting
			/// throws, the error is logged and null is returned, so callers must handle null.
			/// </summary>
			public async Task<SiteMetadataLoader> LoadSiteMetadataAsync()
			{
				try
				{
					SiteMetadataLoader loader = new SiteMetadataLoader(this.Source);
					await loader.MountAsync2();
					return loader;
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.LoadSiteMetadataFailed(), new string[] { ex.Message });
				}
				return null;
			}

			/// <summary>
			/// Never returns null. A null document or no matching entries gives an empty list, and
			/// an exception partway through the loop returns the files added so far.
			/// </summary>
			public async Task<IList<RemoteFile>> GetAttachmentsAsync()
			{
				List<RemoteFile> items = new List<RemoteFile>();
				try
				{
					XPathDocument document = await this.Client2.LoadXmlDocumentAsync(string.Format(ResourceStrings.AttachmentsUrlFormat(), this.Source.ApiHandler.Url, this.Source.ParentList.Id, this.Source.Id), default(CancellationToken));
					XPathNavigator navigator = document?.CreateNavigator();
					XPathNodeIterator nodes = navigator?.Select(ResourceStrings.AttachmentEntryXPath(), SharePointClient.DefaultNamespaces);
					if (nodes != null)
					{
						foreach (XPathNavigator currentNode in nodes)
						{
							items.Add(new RemoteFile(this.Source, currentNode));
						}
					}
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.LoadAttachmentsFailed(), new string[] { this.Source.SiteUrl, ex.Message });
				}
				return items;
			}

			/// <summary>
			/// True only when the item fetched from the server reports the same id as `Source.Id`.
			/// A null document gives false. A missing id node makes `.Value` throw, which is logged
			/// and also gives false.
			/// </summary>
			public async Task<bool> CheckDocumentAsync()
			{
				try
				{
					XPathDocument document = await this.Client2.LoadXmlDocumentAsync(string.Format(ResourceStrings.ItemUrlFormat(), this.Source.ApiHandler.Url, this.Source.ParentList.Id, this.Source.Id), default(CancellationToken));
					if (document != null)
					{
						XPathNavigator navigator = document.CreateNavigator();
						string id = navigator.SelectSingleNode(ResourceStrings.ItemIdXPath(), SharePointClient.DefaultNamespaces).Value;
						return id == this.Source.Id;
					}
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceDocument(), ResourceStrings.CheckItemFailed(), new string[] { this.Source.ApiHandler.Url, this.Source.ParentList.Id.ToString(), this.Source.Id, ex.Message });
				}
				return false;
			}

			/// <summary>
			/// Not wrapped in try/catch, so failures from field loading, metadata lookup or Guid
			/// parsing propagate to the caller. Each fallback uses `Guid.NewGuid()`, so two calls
			/// on the same item can return different ids.
			/// </summary>
			public async Task<Guid> GetDocumentIdAsync()
			{
				if (this.Source.ParentList.BaseType == SPBaseType.DocumentLibrary)
				{
					// The awaited task is held in a shared field, so the library check is not
					// repeated per call.
					bool isDocumentLibrary = await this.documentLibraryCheck.Value;
					if (isDocumentLibrary)
					{
						return this.defaultId;
					}
					return Guid.NewGuid();
				}
				List<FieldDefinition> itemIds = new List<FieldDefinition>();
				IList<FieldDefinition> allItems = await this.Source.FieldSource.Fields;
				// Only the first field matching the predicate is used. If none matches, a fresh
				// Guid is returned.
				FieldDefinition item = allItems.FirstOrDefault(PropertyPredicates.Instance.MatchesThirdField);
				if (item == null)
				{
					return Guid.NewGuid();
				}
				itemIds.Add(item);
				Dictionary<FieldDefinition, TextPair> metadata = await this.GetMetadataAsync(itemIds);
				if (metadata[item].ValueText == null)
				{
					return Guid.NewGuid();
				}
				// `ValueText` must be in a format the Guid constructor accepts. Anything else
				// throws `FormatException`.
				return new Guid(metadata[item].ValueText);
			}

			/// <summary>
			/// Returns an XML declaration plus one root element holding the schema root followed by
			/// the data root. If only one request succeeded, that document's XML is returned alone.
			/// If neither did, an empty string is returned.
			/// </summary>
			public async Task<string> GetDocumentXmlAsync(IList<FieldDefinition> items)
			{
				try
				{
					XPathNavigator schemaNavigator = await this.GetNavigatorAsync(string.Format(ResourceStrings.ItemSchemaUrlFormat(), this.Source.ApiHandler.Url, this.Source.ParentList.Id, this.itemId));
					XPathNavigator dataNavigator = await this.GetNavigatorAsync(string.Format(ResourceStrings.ItemDataUrlFormat(), this.Source.ApiHandler.Url, this.Source.ParentList.Id, this.itemId));
					if (schemaNavigator != null && dataNavigator != null)
					{
						// `ReadSubtree` exposes each navigator as an `XmlReader`, so it can be
						// loaded into an `XDocument` whose root can be placed inside the combined
						// element.
						XDocument schemaDocument = XDocument.Load(schemaNavigator.ReadSubtree());
						XDocument dataDocument = XDocument.Load(dataNavigator.ReadSubtree());
						XDocument combinedDocument = new XDocument(new XDeclaration(ResourceStrings.XmlVersion(), ResourceStrings.XmlEncoding(), ResourceStrings.XmlStandalone()), new XElement(ResourceStrings.RootElementName(), schemaDocument.Root, dataDocument.Root));
						return combinedDocument.CreateNavigator().OuterXml;
					}
					if (schemaNavigator != null)
					{
						return schemaNavigator.OuterXml;
					}
					if (dataNavigator != null)
					{
						return dataNavigator.OuterXml;
					}
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(this.Source.ParentList.Id, ResourceStrings.LogSourceItem(), ResourceStrings.LoadItemXmlFailed(), new string[] { this.itemId, ex.Message });
				}
				return string.Empty;
			}

			/// <summary>
			/// Failures are logged against the parent list and `itemId`, and return null.
			/// `GetDocumentXmlAsync` treats that null as a missing half.
			/// </summary>
			public async Task<XPathNavigator> GetNavigatorAsync(string url)
			{
				try
				{
					XPathDocument document = await this.Client2.LoadXmlDocumentAsync(url, default(CancellationToken));
					if (document != null)
					{
						return document.CreateNavigator();
					}
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(this.Source.ParentList.Id, ResourceStrings.LogSourceItem(), ResourceStrings.LoadItemXmlFailed(), new string[] { this.itemId, ex.Message });
				}
				return null;
			}

			/// <summary>
			/// Any failure, including a null document reaching `CreateNavigator`, is caught, logged
			/// under the general source, and results in an empty string.
			/// </summary>
			public async Task<string> GetOuterXmlAsync()
			{
				try
				{
					XPathDocument document = await this.Client2.LoadXmlDocumentAsync(string.Format(ResourceStrings.ItemXmlUrlFormat(), this.Source.ParentList.ApiHandler.BaseUrl.TrimEnd('/'), this.Source.ParentList.Id, this.itemId), default(CancellationToken));
					XPathNavigator navigator = document.CreateNavigator();
					return navigator.OuterXml;
				}
				catch (Exception ex)
				{
					LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.LogSourceGeneral(), ResourceStrings.LoadXmlFailed(), new string[] { ex.Message });
				}
				return string.Empty;
			}
		}

		private sealed partial class DocumentItem : CacheBase<XmlNode>, ICacheSource<XmlNode>
		{
			private long cacheTicks = 0L;

			internal DocumentItem(DocumentConnector connector) : base(connector)
			{
			}
		}
	}
}
