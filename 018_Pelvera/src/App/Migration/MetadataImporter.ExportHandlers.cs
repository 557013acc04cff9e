/*
 * Defines the callback objects MetadataImporter passes to the remoting layer. Collectors receive
 * item, view or list results in OnCollect and forward them to the importer's composing methods.
 * Three IExportHandler implementations export one item result at a time. A handler must get its
 * importer, source list and destination folder through Prepare before GetQueryString or Export
 * runs, since both read those fields. The handlers share progress and error state on the importer,
 * and they stop and cancel pending requests once its _isProcessContinue flag is false; exceptions
 * raised inside their try blocks are logged rather than rethrown.
 */
using System;
using System.Collections.Generic;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
	/// <summary>
	///  This class contains the information required 
	///  to export the list items from the source.
	/// </summary>
	public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
	{
		public partial class ExportRequest : AuthModels.IItemCollector, AuthModels.ICollectionTarget, AuthModels.IUrlSource, AuthModels.IWorkItem
		{
			/// <summary>
			/// Reads the list id from the owning list reference on every access and returns it as a
			/// string.
			/// </summary>
			public string ListGuid
			{
				get
				{
					return this.owner.GetListID().ToString();
				}
			}

			public string ListItemID
			{
				get
				{
					return this.currentItemId;
				}
			}

			/// <summary>
			/// Exposes owner, the same list reference that ListGuid reads its id from.
			/// </summary>
			public ListManagement.DocumentSetRef ParentList
			{
				get { return owner; }
			}

			/// <summary>
			/// Returns the URL of baseWeb, not of the list.
			/// </summary>
			public string Url
			{
				get
				{
					return this.baseWeb.GetUrl();
				}
			}

			public void OnCollect ( AuthModels.CollectionResult result )
			{
				try
				{
					// The cast assumes this collector is only fed item results; any other result
					// type throws and is logged by the catch below.
					AuthModels.ItemCollectionResult allItemsCollectionResult = (AuthModels.ItemCollectionResult) result;
					// A destination list wins: when both targets are set, the item is only
					// appended to the export descriptor and nothing is uploaded. When neither is
					// set, the collected content is dropped.
					if ( destinationList != null )
					{
						_composingCore.AppendToExportDescriptorForItem ( _currentSourceInformation, destinationList, allItemsCollectionResult.GetContent ( ) );
					}
					else if ( destinationFolder != null )
					{
						_composingCore.UploadFile ( allItemsCollectionResult.GetContent ( ), _currentSourceInformation, destinationFolder );
					}
				}
				catch ( Exception ex )
				{
					// Only the exception message is logged, and the exception is not rethrown to
					// the collection caller.
					Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportRequest.OnCollect", "Caught an exception while exporting item content", ex.Message );
				}
			}
		}

		public partial class FileCollector : AuthModels.IViewCollector, AuthModels.IUrlSource, AuthModels.IWorkItem
		{
			/// <summary>
			/// Constructor for FileCollector
			/// </summary>
			/// <param name="sourceList">Referes to the SP List of the returning views</param>
			/// <param name="sourceWeb">Referes to the location of the SP List containing the views</param>
			/// <param name="destinationWeb">Referes to the location where the view should be created</param>
			public FileCollector ( MetadataImporter runnerCore, ListManagement.RemoteRenamedItem sourceList, ListManagement.ExportRequest sourceWeb, ListManagement.ExportRequest destinationWeb )
			{
				// This constructor sets the source and destination webs and leaves destList unset,
				// so it fits the cross-web path in OnCollect.
				this._composingCore = runnerCore;
				this.list = sourceList;
				this.destinationWeb = destinationWeb;
				this.sourceWeb = sourceWeb;
			}

			/// <summary>
			/// Constructor for FileCollector
			/// </summary>
			public FileCollector ( MetadataImporter runnerCore, ListManagement.RemoteRenamedItem sourceView, ListManagement.RemoteRenamedItem destView )
			{
				// This constructor supplies destList and leaves the webs unset, so it fits the
				// same-web path in OnCollect that calls CreateView.
				this._composingCore = runnerCore;
				this.list = sourceView;
				this.destList = destView;
			}

			public string Url
			{
				get
				{
					// The URL comes from the list or view passed first to either constructor.
					return this.list.GetUrl ( );
				}
			}

			public void OnCollect ( AuthModels.CollectionResult result )
			{
				try
				{
					AuthModels.ViewCollectionResult viewResult = ( AuthModels.ViewCollectionResult) result;
					// Each view result names its web by URL. That web is opened from the source
					// site's root web, so the view can be rebuilt as a RemoteRenamedItem bound to
					// the right site and web.
					ListManagement.ExportRequest listWeb = list.GetSite ( ).GetRootWeb ( ).OpenWeb ( viewResult.GetUrl ( ), null, false );
					ListManagement.RemoteRenamedItem sourceView = new ListManagement.RemoteRenamedItem ( list.GetSite ( ), listWeb, viewResult );

					// isSameWeb picks the path. CreateView needs destList from the second
					// constructor, and ProcessMovedFolder needs the webs from the first; the
					// fields for the path not taken stay null.
					if ( isSameWeb )
					{
						_composingCore.CreateView ( sourceView, destList );
					}
					else
					{
						_composingCore.ProcessMovedFolder ( sourceView, sourceWeb, destinationWeb );
					}
				}
				catch ( System.Exception ex )
				{
					Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ViewCollectionComposer.OnCollect", "Caught an exception (temporarily ignored) while exporting views", ex.Message );
				}
			}

			/// <summary>
			/// The work item is identified by the id of the source list or view.
			/// </summary>
			public System.Guid AreaGuid
			{
				get { return list.GetId ( ); }
			}
		}

		public partial class LibraryCollector : AuthModels.IListCollector, AuthModels.ICollectLibrariesOption, AuthModels.ICollectionTarget, AuthModels.IUrlSource, AuthModels.IWorkItem, AuthModels.IQuerySource
		{
			/// <summary>
			/// baseWeb holds the source web, which both Url and the list wrapper in OnCollect rely
			/// on.
			/// </summary>
			public LibraryCollector ( MetadataImporter runnerCore, ListManagement.ExportRequest sourceWeb, ListManagement.ExportRequest destinationWeb )
			{
				this._composingCore = runnerCore;
				this.baseWeb = sourceWeb;
				this.destinationWeb = destinationWeb;
			}

			public bool CollectLibrariesOnly
			{
				get
				{
					// Fixed at false; nothing in this class changes it.
					return false;
				}
			}

			public string Url
			{
				get
				{
					return this.baseWeb.GetUrl();
				}
			}

			public void OnCollect ( AuthModels.CollectionResult result )
			{
				try
				{
					// Each collected list is paired with the source web, so MigrateWebElements
					// gets the list together with its own web and the destination web.
					ListManagement.DocumentSetRef sourceList = new ListManagement.DocumentSetRef ( ( ( AuthModels.ListCollectionResult ) result ).GetList ( ), baseWeb );
					_composingCore.MigrateWebElements ( sourceList, baseWeb, destinationWeb );
				}
				catch ( Exception ex )
				{
					Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.SPWebCollectionComposer.OnCollect", "Caught an exception (temporarily ignored) while exporting list", ex.Message );
				}
			}

			public string Query
			{
				get
				{
					// No filter query is supplied by this collector.
					return string.Empty;
				}
			}
		}

		public partial class FileExportHandler : IExportHandler
		{
			public FileExportHandler ( )
			{
				// itemCount starts at zero, so the first non-folder Export call resets the
				// importer's counters.
				this.itemCount = 0;
			}

			/// <summary>
			/// Must run before GetQueryString and Export. Until it does, GetQueryString returns an
			/// empty string and Export has no importer to work with.
			/// </summary>
			public void Prepare ( MetadataImporter runnerCore, ListManagement.DocumentSetRef sourceList, ListManagement.ExportItem destinationFolder )
			{
				this._runnerCore = runnerCore;
				this._sourceList = sourceList;
				this.destinationFolder = destinationFolder;
			}

			public string GetQueryString ( )
			{
				string destQuery = string.Empty;

				if ( _runnerCore != null && _sourceList != null )
				{
					// On O15 and later servers, a fixed RecursiveAll view is used with any custom
					// CAMLQuery appended after it. For example, CAMLQuery "X" gives the view XML
					// followed directly by X.
					if ( _sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) >= SPVersionFamily.SP2012_O15 )
					{
						destQuery = "<View Scope=\"RecursiveAll\" XPlicaCamlQueryID=\"COMPOSING_LIST_ITEM\"><Query><Where></Where></Query></View>";

						if ( !string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
							destQuery = destQuery + _runnerCore.CAMLQuery;
					}
					else
					{
						// Older servers use a custom CAMLQuery as given. Without one, the scope
						// follows the marker fields of the importer's source list: ListScope gives
						// RecursiveAll, otherwise Recursive gives Recursive, and neither gives an
						// empty query.
						if ( string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
						{
							if ( this._runnerCore._sourceList.GetFields ( ).Find ( ConArg.ListScope ) != null )
								destQuery = "<View Scope=\"RecursiveAll\" XPlicaCamlQueryID=\"COMPOSING_LIST_SCOPE\"><Query><Where></Where></Query></View>";
							else if ( this._runnerCore._sourceList.GetFields ( ).Find ( ConArg.Recursive ) != null )
								destQuery = "<View Scope=\"Recursive\" XPlicaCamlQueryID=\"COMPOSING_LIST_RECURSIVE\"><Query><Where></Where></Query></View>";
							else
								destQuery = string.Empty;
						}
						else
							destQuery = _runnerCore.CAMLQuery;
					}
				}
				return destQuery;
			}

			public void Export ( AuthModels.ItemResult itemResult )
			{
				// Folders are skipped here; FolderExportHandler exports only folders.
				if ( itemResult.IsFolder ( ) )
				{
					return;
				}

				// noException records whether the inner try failed, so that finally calls
				// HandleExceptionDescriptor only after an error.
				bool noException = true;

				ListManagement.DocumentFile currentListItem = null;

				try
				{
					noException = true;
					// This block runs once per handler. itemCount++ is a post-increment, so
					// currentExportItemCount is set to 0, itemCount becomes 1 and later calls skip
					// the block. The total comes from casting the item result to CollectionResult;
					// a failed cast lands in the outer catch.
					if ( this.itemCount == 0 )
					{
						this._runnerCore.currentExportItemCount			= 0;
						this._runnerCore.currenTotalItems				= ( ( AuthModels.CollectionResult ) itemResult ).GetTotalCount ( );
						this._runnerCore.currentExportItemCount			= this.itemCount++;
					}
					// Checked on every item. Once the importer stops the process, pending
					// list-item requests are cancelled and this item is not exported.
					if ( !this._runnerCore._isProcessContinue )
					{
						this._runnerCore.baseWeb.RequestManager.CancelRequests ( RequestType.ListItem );
						return;
					}

					try
					{
						// Below O15 the file is built from the item's XML node. From O15 on it is
						// built from id, file reference, name and field values, and the field
						// values must be a Dictionary<string, object> or the cast throws into the
						// catch below.
						if ( this._sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) < SPVersionFamily.SP2012_O15 )
						{
							currentListItem = this._sourceList.GetFileFromXml ( itemResult.GetXmlNode ( ) );
						}
						else
						{
							currentListItem = this._sourceList.GetFile ( itemResult.GetId ( ), itemResult.GetFileRef ( ), itemResult.GetName ( ), ( Dictionary<string, object> ) itemResult.GetFieldValues ( ) );
						}

						if ( currentListItem.Exists ( ) )
						{
							this._runnerCore.CreateListItem ( currentListItem, this.destinationFolder, 1 );
						}
					}

					catch ( Exception ex )
					{
						// Stores error level -11 and the message on the importer for
						// HandleExceptionDescriptor, which runs in finally after the file is
						// disposed.
						noException = false;
						this._runnerCore.errorLevel			= -11;
						this._runnerCore.exceptionDescription	= "List item exporting procedure encounted an exception";
						this._runnerCore.exceptionDetails		= ex.Message;
						Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToFileHandler.Export", "Caught an exception while exporting list item", ex.Message );
					}
					finally
					{
						if ( currentListItem != null )
						{
							currentListItem.Dispose ( );
							currentListItem = null;
						}
						if ( !noException )
						{
							this._runnerCore.HandleExceptionDescriptor ( );
						}
					}

					// Logs progress when progressCount is a nonzero multiple of 100, such as 100
					// or 300 but not 0 or 150. This method does not change progressCount.
					if ( this._runnerCore.progressCount != 0 && this._runnerCore.progressCount % 100 == 0 )
					{
						Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToFileHandler.Export", "Caught an exception while exporting list item", "Process count: " + _runnerCore.progressCount.ToString ( ) );
					}
				}
				catch ( Exception ex1 )
				{
					// Catches failures outside the inner try, such as the first-item cast or
					// request cancellation.
					Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToFileHandler.Export", "Caught an exception while exporting list item (inside Export())", ex1.Message );
				}
			}


			public ListItemExportHandlerType ExportHandlerType3
			{
				get
				{
					return ListItemExportHandlerType.File;
				}
			}

			ListItemExportHandlerType IExportHandler.ExportHandlerType
			{
				get
				{
					return this.ExportHandlerType3;
				}
			}
		}

		public partial class ItemExportHandler : IExportHandler
		{
			public ItemExportHandler ( )
			{
				this.itemCount = 0;
			}

			public void Prepare ( MetadataImporter runnerCore, ListManagement.DocumentSetRef sourceList, ListManagement.ExportItem destinationFolder )
			{
				this._runnerCore = runnerCore;
				this._sourceList = sourceList;
				this.destinationFolder = destinationFolder;
			}

			public string GetQueryString ( )
			{
				string destQuery = string.Empty;

				if ( _runnerCore != null && _sourceList != null )
				{
					if ( _sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) >= SPVersionFamily.SP2012_O15 )
					{
						// Same choice of query as in FileExportHandler, but the view XML has no
						// XPlicaCamlQueryID attribute.
						destQuery = "<View Scope=\"RecursiveAll\"><Query><Where></Where></Query></View>";

						if ( !string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
							destQuery = destQuery + _runnerCore.CAMLQuery;
					}
					else
					{
						if ( string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
						{
							if ( this._runnerCore._sourceList.GetFields().Find ( ConArg.ListScope ) != null )
								destQuery = "<View Scope=\"RecursiveAll\"><Query><Where></Where></Query></View>";
							else if ( this._runnerCore._sourceList.GetFields().Find ( ConArg.Recursive ) != null )
								destQuery = "<View Scope=\"Recursive\"><Query><Where></Where></Query></View>";
							else
								destQuery = string.Empty;
						}
						else
							destQuery = _runnerCore.CAMLQuery;
					}
				}
				return destQuery;
			}

			public void Export ( AuthModels.ItemResult itemResult )
			{
				if ( itemResult.IsFolder ( ) )
				{
					return;
				}

				bool noException = true;

				ListManagement.FileItem currentListItem = null;

				try
				{
					noException = true;

					if ( this.itemCount == 0 )
					{
						this._runnerCore.currentExportItemCount			= 0;
						this._runnerCore.currenTotalItems				= ( ( AuthModels.CollectionResult ) itemResult ).GetTotalCount ( );
						this._runnerCore.currentExportItemCount			= this.itemCount++;
					}
					if ( !this._runnerCore._isProcessContinue )
					{
						this._runnerCore.baseWeb.RequestManager.CancelRequests ( RequestType.ListItem );
						return;
					}

					try
					{
						if ( this._sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) < SPVersionFamily.SP2012_O15 )
						{
							// On SP2010 with base template 1100, an item's content type id is
							// checked before the item is built from XML. Other older servers go
							// straight to GetFileItemFromXml on the importer's source list.
							if ( this._sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) == SPVersionFamily.SP2010 && this._sourceList.GetBaseTemplate() == 1100 )
							{
								if ( itemResult.GetXmlNode ( ).HasAttribute ( ConArg.ContentTypeID ) )
								{
									int currentContentTypeId = -1;
									// TryParse leaves 0 when the value does not parse, so an
									// unparseable content type id is treated like 0 and the item
									// is recorded as unsupported.
									int.TryParse ( itemResult.GetXmlNode ( ).Attributes [ ConArg.ContentTypeID ].Value, out currentContentTypeId );
									if ( currentContentTypeId == 0 )
									{
										ExportParameters unsopprtedDataList = new ExportParameters ( );
										// Reads the server URL, content type id, item id and list
										// id from the node. A missing attribute makes the indexer
										// return null, and the .Value access throws into the catch
										// below.
										unsopprtedDataList.Suffix		= itemResult.GetXmlNode ( ).Attributes [ ConArg.serverUrl ].Value;
										unsopprtedDataList.Prefix		= itemResult.GetContentTypeId ( );
										unsopprtedDataList.Delimiter	= itemResult.GetXmlNode ( ).Attributes [ ConArg.id ].Value;
										unsopprtedDataList.Note			= itemResult.GetXmlNode ( ).Attributes [ ConArg.ListId ].Value;
										this._runnerCore.AddUnsupportedItem ( unsopprtedDataList );
										// A null currentListItem sends the item to the skip log
										// below instead of CreateListItems.
										currentListItem = null;
									}
									else
									{
										currentListItem = this._runnerCore._sourceList.GetFileItemFromXml ( itemResult.GetXmlNode ( ) );
									}
								}
								else
								{
									currentListItem = this._runnerCore._sourceList.GetFileItemFromXml ( itemResult.GetXmlNode ( ) );
								}
							}
							else
							{
								currentListItem = this._runnerCore._sourceList.GetFileItemFromXml ( itemResult.GetXmlNode ( ) );
							}
						}
						else
						{
							// From O15 on, the content type id must parse as an integer under the
							// invariant culture; otherwise int.Parse throws and the error path
							// records -11.
							currentListItem = this._runnerCore._sourceList.GetFileItem ( itemResult.GetId ( ), itemResult.GetFileRef ( ), itemResult.GetName ( ), ( Dictionary<string, object> ) itemResult.GetFieldValues ( ), int.Parse ( itemResult.GetContentTypeId ( ), System.Globalization.CultureInfo.InvariantCulture ) );
						}

						if ( currentListItem != null )
						{
							this._runnerCore.CreateListItems ( currentListItem, this.destinationFolder, 1d );
						}
						else
							Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToItemsHandler", "currentListItem is null. So skipping", "SPListItemInformationCollectorTask.Running.ExportListItemsToItemsHandlerTaskProcess" );
					}
					catch ( Exception ex )
					{
						// Same error handling as the file handler, with its own description text.
						noException = false;
						this._runnerCore.errorLevel			= -11;
						this._runnerCore.exceptionDescription	= "List item exporting : Exception";
						this._runnerCore.exceptionDetails		= ex.Message;
						Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToItemsHandler", "Caught an exception", ex.Message );
					}
					finally
					{
						if ( currentListItem != null )
						{
							currentListItem.Dispose ( );
							currentListItem = null;
						}
						if ( !noException )
						{
							this._runnerCore.HandleExceptionDescriptor ( );
						}
					}

					if ( this._runnerCore.progressCount != 0 && this._runnerCore.progressCount % 100 == 0 )
					{
						Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToItemsHandler", "Export progress", "Process count: " + _runnerCore.progressCount.ToString ( ) );
					}
				}
				catch ( Exception ex1 )
				{
					Logging.ExportLogger.GetInstance ( )
								.WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToItemsHandler",
												"Caught an exception while exporting list item (inside Export())", ex1.Message );
				}
			}

			/// <summary>
			/// Reports Item only through the interface; this handler has no public type property of
			/// its own.
			/// </summary>
			ListItemExportHandlerType IExportHandler.ExportHandlerType
			{
				get
				{
					return ListItemExportHandlerType.Item;
				}
			}
		}

		public partial class FolderExportHandler : IExportHandler
		{
			public FolderExportHandler ( )
			{
				this.itemCount = 0;
			}

			public void Prepare ( MetadataImporter runnerCore, ListManagement.DocumentSetRef sourceList, ListManagement.ExportItem destinationFolder )
			{
				this._runnerCore = runnerCore;
				this._sourceList = sourceList;
				this.destinationFolder = destinationFolder;
			}

			public string GetQueryString ( )
			{
				string destQuery = string.Empty;

				if ( _runnerCore != null && _sourceList != null )
				{
					if ( _sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) >= SPVersionFamily.SP2012_O15 )
					{
						destQuery = "<View Scope=\"RecursiveAll\"><Query><Where></Where></Query></View>";

						if ( !string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
							destQuery = destQuery + _runnerCore.CAMLQuery;
					}
					else
					{
						if ( string.IsNullOrEmpty ( _runnerCore.CAMLQuery ) )
						{
							// In older-server scope checks, this handler reads the fields of the
							// list passed to Prepare, not those of the importer's source list.
							if ( this._sourceList.GetFields ( ).Find ( ConArg.ListScope ) != null )
								destQuery = "<View Scope=\"RecursiveAll\"><Query><Where></Where></Query></View>";
							else if ( this._sourceList.GetFields ( ).Find ( ConArg.Recursive ) != null )
								destQuery = "<View Scope=\"Recursive\"><Query><Where></Where></Query></View>";
							else
								destQuery = string.Empty;
						}
						else
							destQuery = _runnerCore.CAMLQuery;
					}
				}
				return destQuery;
			}

			public void Export ( AuthModels.ItemResult itemResult )
			{
				// Only folders are handled; every non-folder item returns at once.
				if ( !itemResult.IsFolder ( ) )
				{
					return;
				}

				bool noException = true;

				try
				{
					noException = true;

					if ( this.itemCount == 0 )
					{
						this._runnerCore.currentExportItemCount = 0;
						this._runnerCore.currenTotalItems = ( ( AuthModels.CollectionResult ) itemResult ).GetTotalCount ( );
						this._runnerCore.currentExportItemCount = this.itemCount++;
					}
					if ( !this._runnerCore._isProcessContinue )
					{
						// Cancellation here targets folder requests, not list-item requests.
						this._runnerCore.baseWeb.RequestManager.CancelRequests ( RequestType.Folder );
						return;
					}

					// Declared outside the inner try so that finally can dispose whatever folder
					// was built, even when a later step throws.
					ListManagement.ExportItem currentDestinationFolder = null;

					try
					{
						if ( this._sourceList.GetParentWeb ( ).GetConnection ( ).GetVersionFamily ( ) >= SPVersionFamily.SP2012_O15 )
						{
							currentDestinationFolder = _runnerCore._sourceList.GetFolder ( itemResult.GetId ( ), itemResult.GetFileRef ( ), itemResult.GetName ( ), ( Dictionary<string, object> ) itemResult.GetFieldValues ( ) );
						}
						else
						{
							currentDestinationFolder = this._runnerCore._sourceList.GetFolderFromXml ( itemResult.GetXmlNode ( ) );
						}

						// Counted before the existence check, so folders that turn out not to
						// exist still raise noOfLibrariesProcessed.
						this._runnerCore.noOfLibrariesProcessed++;
						if ( currentDestinationFolder.Exists ( ) )
						{
							// MigrateItem gets the folder, its file reference, the destination
							// folder and the ImportWithFolderStructure setting. When it returns
							// false, currentExportItemCount goes up by one and the export
							// descriptor is saved.
							if ( !this._runnerCore.MigrateItem ( currentDestinationFolder, itemResult.GetFileRef ( ), this.destinationFolder, this._runnerCore.importSettings.FolderOptions.ImportWithFolderStructure, false, 1d ) )
							{
								this._runnerCore.currentExportItemCount += 1;
								this._runnerCore.SaveExportDescriptor ( );
							}
						}
					}
					catch ( Exception ex )
					{
						noException = false;
						// -12 marks a folder failure, apart from the -11 that the item and file
						// handlers use.
						this._runnerCore.errorLevel = -12;
						this._runnerCore.exceptionDescription = "Exporting library to folder : Exception";
						this._runnerCore.exceptionDetails = ex.Message;
						Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToFolderHandler.Export", "Caught an exception while exporting library", ex.Message );
					}
					finally
					{
						if ( currentDestinationFolder != null )
						{
							currentDestinationFolder.Dispose ( );
							currentDestinationFolder = null;
						}

						if ( !noException )
						{
							this._runnerCore.HandleExceptionDescriptor ( );
						}
					}
				}
				catch ( Exception ex1 )
				{
					Logging.ExportLogger.GetInstance ( ).WriteToLog ( "Pelvera.XPlica.Exporting.SPListItemInformationCollector.ExportListItemsToFolderHandler.Export", "Caught an exception while exporting library (inside Export())", ex1.Message );
				}
			}

			/// <summary>
			/// The interface property below forwards to this public one.
			/// </summary>
			public ListItemExportHandlerType ExportHandlerType2
			{
				get { return ListItemExportHandlerType.Folder; }
			}

			ListItemExportHandlerType IExportHandler.ExportHandlerType
			{
				get { return this.ExportHandlerType2; }
			}
		}

		#region Non public classes

		internal partial class CachedFieldInfo
		{
			/// <summary>
			/// Stores the login and its LobSystemDetails as given.
			/// </summary>
			internal CachedFieldInfo ( string login, LobSystemDetails lobSystemDetails )
			{
				this.Login			= login;
				this.LobSystemDetails	= lobSystemDetails;
			}
		}

		#endregion
	}
}
