namespace Pelvera.SPListX.Exporting
{
    using BtMNGZ;
    using b = BtMNGZ.ar;
    using __nb4d7df16034c50d179745818;
    using RemoteConnection;
    using LogAccess;
    using RemoteSiteModel;
    using TextUtilities;
    using Lrplb;
    using t;
    using System;
    using System.Xml;
    using System.Data;
    using System.IO;
    using System.Text;
    using System.Linq;
    using System.Windows.Forms;
    using System.Reflection.Emit;
    using System.Runtime.InteropServices;
    using System.DirectoryServices;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting.Search;

    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        private partial class j : IListViewRequest, IListItemCollector, IUrlRequest, IResultCollector, IExportRequest
        {            
            #region Internal constructor
            /// <summary>
            /// Builds the item query once, here, from the collector's state at construction time.
            /// OnCollect later works through the copied currentList and through the collector
            /// itself, not through this query.
            /// </summary>
            internal j(ListExporter collector, string url, string relativeUrl, 
                string viewFilesBasePath, Guid listGuid, ListViewInfo viewInformation, double remainingFilesCount)
            {
                // mj is the owning exporter; OnCollect reads its azy flag and writes its azs, azr
                // and error fields through this reference.
                mj = collector;
                
                webUrl = url;
                // mh backs RelativeUrl; mi is the base path that OnCollect passes to
                // ExportItemAndAttachments.
                mh = relativeUrl;
                mi = viewFilesBasePath;
                                
                _listGuid = listGuid;
                
                mm = remainingFilesCount;
                slfJ7 = remainingFilesCount;
                // ml takes the owner's azs as it is now; OnCollect later resets azs on the owner
                // but does not update ml.
                ml = mj.azs;

                // currentWeb and currentList are copied from the owner once; OnCollect looks items
                // up through currentList but reaches the request manager through mj.currentWeb.
                currentWeb = mj.currentWeb;
                currentList = mj.currentList;
                
                // CAML is the owner's extra filter from clImz; null or empty selects the branches
                // below that use only the view or a default query.
                String CAML = mj.clImz;

                mn = new ItemRequestQuery();
                // Only a non-null viewInformation sets viewGuid; the branches below read
                // viewInformation only when viewGuid is not Guid.Empty.
                if (viewInformation != null)
                {
                    viewGuid = viewInformation.GetObjectId();                    
                }                

                StringBuilder fieldRefBuilder = new StringBuilder();

                // Adds one entry per field of currentList, each built as b.ar.uw() + converted name +
                // b.ar.ux(). The built text is set on the query whatever branch follows.
                foreach (RemoteListField field in currentList.GetListFields())
                {
                    fieldRefBuilder.Append(b.ar.uw() + FilterQuoter.Quotes(field.GetInternalName()) + b.ar.ux());
                }

                // The field text goes to p2oXJZ before any query text is chosen; a list with no
                // fields gives an empty string here.
                mn.p2oXJZ(fieldRefBuilder.ToString());

                // On the 2007 family the query text starts with the b.ar.uy() string in every case
                // except a view with empty CAML, which uses the view's query unprefixed; other
                // families never add that prefix.
                if (currentWeb.GetObjectVersion().GetServerFamily() == SPVersionFamily.spVersion2007)
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {                        
                        if (String.IsNullOrEmpty(CAML))
                        {
                            mn.SetQueryText(b.ar.uy());
                        }
                        else
                        {
                            // Example: no view and CAML text X give the b.ar.uy() string followed
                            // directly by X, with nothing inserted between them.
                            mn.SetQueryText(b.ar.uy() + CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            // View without an extra filter: the view's own CAML query and
                            // view-fields XML are used unchanged.
                            mn.SetQueryText(viewInformation.GetCamlQuery().GetCamlQuery());
                            mn.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                        else
                        {
                            // Both branches that use a view also copy the view setting through
                            // SetViewFieldsXml; only the query text differs between
                            // them.
                            mn.SetQueryText(b.ar.uy() + CAMLMergeClauses(viewInformation.GetCamlQuery().GetCamlQuery(), CAML));
                            mn.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                    }

                }
                else
                {
                    // Non-2007 families: the same four cases as above, but without any prefix on
                    // the query text.
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            // With neither a view nor CAML, the default query depends on the
                            // list's fields, matched by internal name or title. A field matching
                            // b.ar.uz() selects b.ar.vh(); otherwise a field matching b.ar.vb()
                            // selects b.ar.vc(); otherwise the text is String.Empty.
                            if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.uz()) != null)
                            {
                                mn.SetQueryText(b.ar.vh());
                            }
                            else
                            {
                                if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.vb()) != null)
                                {
                                    mn.SetQueryText(b.ar.vc());
                                }
                                else
                                {
                                    mn.SetQueryText(String.Empty);
                                }
                            }
                        }
                        else
                        {
                            // Without a view there is nothing to merge, so the owner's CAML is
                            // used as given.
                            mn.SetQueryText(CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            mn.SetQueryText(viewInformation.GetCamlQuery().GetCamlQuery());
                            mn.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                        else
                        {
                            // If merging fails, CAMLMergeClauses returns the CAML alone. The
                            // view's filter then drops out of the query text, while its
                            // view-fields XML is still applied on the next line.
                            mn.SetQueryText(CAMLMergeClauses(viewInformation.GetCamlQuery().GetCamlQuery(), CAML));
                            mn.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                    }
                }

                
            }
            #endregion

            #region private method
            /// <summary>
            /// Returns the first child of the document's first node when the root element's name
            /// equals b.ar.uq(), ignoring case. Returns null for any other root name, for a root
            /// with no children, or when parsing throws; a throw is logged together with the full
            /// text.
            /// </summary>
            private XmlNode GetCAMLQueryNode(String CAMLQueryText)
            {
                XmlNode returnNode = null;

                try
                {
                    XmlDocument CAMLDocument = new XmlDocument();
                    // A null XmlResolver stops LoadXml from resolving external DTDs or entities
                    // referenced by the query text.
                    CAMLDocument.XmlResolver = null;

                    // Empty or malformed text makes LoadXml throw; the catch below logs it and the
                    // method returns null.
                    CAMLDocument.LoadXml(CAMLQueryText);

                    // The case-insensitive compare accepts a root whose name differs from
                    // b.ar.uq() only in letter case.
                    if (String.Equals(CAMLDocument.DocumentElement.Name,
                        b.ar.uq(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // CAMLDocument.FirstChild is the root only when the text has no XML
                        // declaration or leading comment; otherwise it is that leading node, whose
                        // FirstChild is null.
                        XmlNode queryNode = CAMLDocument.FirstChild;

                        if (queryNode != null)
                        {
                            // Only the root's first child is kept, so if the root holds two
                            // clauses, only the first is merged.
                            returnNode = queryNode.FirstChild;
                        }
                    }
                                        
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.uu(), b.ar.uv(), CAMLQueryText, ex.Message);
                }

                return returnNode;
            }

            /// <summary>
            /// Joins the view's query and the owner's CAML. Each text is reduced to its first inner
            /// node by GetCAMLQueryNode. Both nodes are placed, view first, under a new b.ar.ur()
            /// element inside a new b.ar.uq() root, and that root's outer XML is returned. If
            /// either node is missing, or building throws, CAMLQueryText is returned unchanged.
            /// </summary>
            private String CAMLMergeClauses(String internalViewQueryText, String CAMLQueryText)
            {
                XmlNode internalViewQueryNode = null;
                XmlNode CAMLQueryNode = null;

                try
                {
                    internalViewQueryNode = GetCAMLQueryNode(internalViewQueryText);

                    // When the view query gives no node, the CAML text is not parsed;
                    // CAMLQueryNode stays null and the else branch returns CAMLQueryText.
                    if (internalViewQueryNode != null)
                    {
                        CAMLQueryNode = GetCAMLQueryNode(CAMLQueryText);                        
                    }

                    if (CAMLQueryNode != null)
                    {
                        XmlDocument joinedCAML = new XmlDocument();

                        XmlElement CAMLQueryElement = joinedCAML.CreateElement(b.ar.uq());
                        XmlElement queryElement = joinedCAML.CreateElement(b.ar.ur());

                        // ImportNode with deep set to true copies both nodes into joinedCAML;
                        // AppendChild rejects nodes that belong to another XmlDocument.
                        XmlNode importedInternalViewQueryNode = joinedCAML.ImportNode(internalViewQueryNode, true);
                        XmlNode importedCAMLQueryNode = joinedCAML.ImportNode(CAMLQueryNode, true);

                        joinedCAML.AppendChild(CAMLQueryElement);
                        CAMLQueryElement.AppendChild(queryElement);
                        queryElement.AppendChild(importedInternalViewQueryNode);
                        // Example: if the view's root holds A and the CAML's root holds B, the
                        // result is a b.ar.uq() root containing one b.ar.ur() element, which
                        // contains A followed by B.
                        queryElement.AppendChild(importedCAMLQueryNode);

                        return CAMLQueryElement.OuterXml;

                    }
                    else
                    {
                        return CAMLQueryText;
                    }                        
                }
                catch (Exception ex)
                {
                    // Build failures are logged without the query texts, and the method falls
                    // through to return the CAML text alone.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ut(), ex.Message);
                }

                return CAMLQueryText;
                
            }

            #endregion

            #region IListItemCollector interface members
            /// <summary>
            /// Requests items, not folders; OnCollect also drops any row that reports itself as a
            /// folder.
            /// </summary>
            public Boolean CollectFolderOnly
            {
                get { return false; }
            }

            /// <summary>
            /// Setting mk to 0 makes the next OnCollect call treat its row as the first and refresh
            /// the owner's azs and azr.
            /// </summary>
            public void OnPrepareCollect()
            {
                mk = 0;
            }
            

            public String RelativeUrl
            {
                get { return mh; }
            }

            public Guid ViewGuid
            {
                get { return viewGuid; }
            }

            public ItemRequestQuery ViewQuery
            {
                get { return mn; }
            }

            public RequestResultType CollectResultType
            {
                get { return RequestResultType.DataTable; }
            }

            /// <summary>
            /// Implemented explicitly, so ListGuid is reachable only through IListItemCollector
            /// here, while k and n expose it as a public property.
            /// </summary>
            Guid IListItemCollector.ListGuid
            {
                get { return _listGuid; }
            }

            #endregion

            #region IUrlRequest interface members
            /// <summary>
            /// Also explicit: Url is visible only through IUrlRequest on j.
            /// </summary>
            String IUrlRequest.Url
            {
                get { return webUrl; }
            }
            #endregion

            #region IResultCollector interface members
            /// <summary>
            /// Handles one server row for the item collector. It does the first-row bookkeeping,
            /// stops when the owner's azy is false, and skips folders. It then looks the item up by
            /// the row's yOvfbZ() value and exports the item and its attachments under mi.
            /// </summary>
            public void OnCollect(__nac89c6f4c3baaaebcfa10cd7 serverResult)
            {
                // The cast sits outside the try, so a result of any other type throws
                // InvalidCastException to the caller instead of being logged.
                ListItemResult collectResult = (ListItemResult)serverResult;
                Boolean resultsPersisted = true;
                
                try
                {
                    // First-row trace: mk is 0, so azs is set to 0 and azr is filled. Then azs =
                    // mk++ stores 0 and leaves mk at 1, so later rows skip this block until
                    // OnPrepareCollect runs again.
                    if (mk == 0)
                    {
                        mj.azs = 0;
                        mj.azr = serverResult.__nf39aa3e85a3b7f8f08a00fcd();
                        mj.azs = mk++;
                    }
                    
                    // While the owner's azy stays false, no row is exported. Every such row calls
                    // ZYKeJ with NAVISION_GET_LIST on mj.currentWeb's RequestManager and returns.
                    if (!mj.azy)
                    {
                        mj.currentWeb.RequestManager.ZYKeJ(RequestType.NAVISION_GET_LIST);
                        return;
                    }
                    // Folder rows are dropped here; class k is the collector that handles folders.
                    if (collectResult.IsFolderResult())
                    {
                        return;
                    }

                    String viewFilesPath = Path.Combine(mi, collectResult.GetResultPath());

                    ExportItem persistedViews = null;

                    try
                    {
                        // A null item is logged and skipped. This is not a failure:
                        // resultsPersisted stays true and mj.it() is not called.
                        persistedViews = currentList.GetItemByUrl(collectResult.yOvfbZ());

                        if (persistedViews != null)
                        {
                            // Passes mi, the row's result path, the literal 1 and false, the item
                            // and this collector's ViewGuid.
                            mj.ExportItemAndAttachments(mi, collectResult.GetResultPath(), 1, persistedViews, false, ViewGuid);                            
                        }
                        else
                        {
                            ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.vd(), b.ar.ve());
                        }
                    }
                    catch (Exception ex)
                    {
                        // A throw during lookup or export records -11, the b.ar.vf() code and the
                        // exception message on the owner. It also clears resultsPersisted, so the
                        // finally block calls mj.it().
                        resultsPersisted = false;                        
                        mj.ResultNumber = -11;
                        mj.ec = b.ar.vf();
                        mj.ResultRemarks = ex.Message;

                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.vd(), ex.Message);
                    }
                    finally
                    {
                        // The item is disposed in finally whether the export succeeds or throws;
                        // mj.it() runs only after that disposal.
                        if (persistedViews != null)
                        {
                            persistedViews.Dispose();
                            persistedViews = null;
                        }

                        if (!resultsPersisted)
                        {
                            mj.it();
                        }                        
                    }                                                                                 
                    
                    // Writes a progress entry every 100 on mj.handledItemCount; a count of 0 also matches.
                    if (mj.handledItemCount % 100 == 0)
                    {
                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.vd(), b.ar.µ() + mj.handledItemCount.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions from the first-row bookkeeping, ZYKeJ or the progress log are
                    // logged here and not rethrown.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.vg(), ex.Message);                    
                }
                                             
            }

            /// <summary>
            /// Nothing happens when collection ends; the counter is reset only by OnPrepareCollect.
            /// </summary>
            public void OnEndCollect(ListItemCollectState listItemState)
            {
                
            }

            
            public int azz
            {
                get { return K9P64Z; }
            }    
            #endregion
        }

        private partial class k : IListViewRequest, IListItemCollector, IUrlRequest, IResultCollector, IExportRequest
        {
            #region Internal constructor
            /// <summary>
            /// Folder collector. It builds its query like j, but also stores webRelativeUrl in mq,
            /// the path later passed to ExportListItem, and exportlistName in parentEntryPath,
            /// which OnCollect puts into each folder's message.
            /// </summary>
            internal k(ListExporter collector, string url, string relativeUrl, string webRelativeUrl, Guid listGuid, ListViewInfo viewInformation, double remainingFilesCount, String exportlistName)
            {
                mr = collector;
                
                webUrl = url;
                mp = relativeUrl;
                mq = webRelativeUrl;
                                
                _listGuid = listGuid;
                
                mu = remainingFilesCount;
                slfJ7 = remainingFilesCount;
                mt = mr.azs;
                parentEntryPath = exportlistName;

                currentWeb = mr.currentWeb;
                currentList = mr.currentList;
                
                String CAML = mr.clImz;

                mv = new ItemRequestQuery();
                if (viewInformation != null)
                {
                    // The view object is kept so OnCollect can pass it on to ExportListItem.
                    viewGuid = viewInformation.GetObjectId();
                    listView = viewInformation;
                }

                StringBuilder fieldRefBuilder = new StringBuilder();

                foreach (RemoteListField field in currentList.GetListFields())
                {
                    fieldRefBuilder.Append(b.ar.uw() + FilterQuoter.Quotes(field.GetInternalName()) + b.ar.ux());
                }

                mv.p2oXJZ(fieldRefBuilder.ToString());

                if (currentWeb.GetObjectVersion().GetServerFamily() == SPVersionFamily.spVersion2007)
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            mv.SetQueryText(b.ar.uy());
                        }
                        else
                        {
                            // Unlike j and n, on the 2007 family a non-empty CAML is prefixed with
                            // b.ar.ª() rather than b.ar.uy(); the no-filter case still uses
                            // b.ar.uy().
                            mv.SetQueryText(b.ar.ª() + CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            mv.SetQueryText(viewInformation.GetCamlQuery().GetCamlQuery());
                            mv.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                        else
                        {
                            // The same b.ar.ª() prefix is put in front of the merged view-and-CAML
                            // text.
                            mv.SetQueryText(b.ar.ª() + CAMLMergeClauses(viewInformation.GetCamlQuery().GetCamlQuery(), CAML));
                            mv.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                    }

                }
                else
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.uz()) != null)
                            {
                                // Here a field matching b.ar.uz() selects b.ar.va(), where j and n
                                // use b.ar.vh() for the same case.
                                mv.SetQueryText(b.ar.va());
                            }
                            else
                            {
                                if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.vb()) != null)
                                {
                                    mv.SetQueryText(b.ar.vc());
                                }
                                else
                                {
                                    mv.SetQueryText(String.Empty);
                                }
                            }
                        }
                        else
                        {
                            mv.SetQueryText(CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            mv.SetQueryText(viewInformation.GetCamlQuery().GetCamlQuery());
                            mv.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                        else
                        {
                            // As in j, a failed merge leaves only the CAML as query text while the
                            // view fields still apply.
                            mv.SetQueryText(CAMLMergeClauses(viewInformation.GetCamlQuery().GetCamlQuery(), CAML));
                            mv.SetViewFieldsXml(viewInformation.GetViewFieldsXml());
                        }
                    }
                }
                
            }
            #endregion

            #region private method
            /// <summary>
            /// Same parsing rules as j's GetCAMLQueryNode: the root name must equal b.ar.uq(),
            /// ignoring case; the result is the root's first child, or null otherwise.
            /// </summary>
            private XmlNode GetCAMLQueryNode(String CAMLQueryText)
            {
                XmlNode returnNode = null;

                try
                {
                    XmlDocument CAMLDocument = new XmlDocument();
                    CAMLDocument.XmlResolver = null;

                    CAMLDocument.LoadXml(CAMLQueryText);

                    if (String.Equals(CAMLDocument.DocumentElement.Name,
                        b.ar.uq(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        XmlNode queryNode = CAMLDocument.FirstChild;

                        if (queryNode != null)
                        {
                            returnNode = queryNode.FirstChild;
                        }
                    }
                                        
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.uu(), b.ar.uv(), CAMLQueryText, ex.Message);
                }

                return returnNode;
            }

            /// <summary>
            /// Same merge as j: the view node comes first, then the CAML node, and any missing node
            /// or failure gives back the CAML text.
            /// </summary>
            private String CAMLMergeClauses(String internalViewQueryText, String CAMLQueryText)
            {
                XmlNode internalViewQueryNode = null;
                XmlNode CAMLQueryNode = null;

                try
                {
                    internalViewQueryNode = GetCAMLQueryNode(internalViewQueryText);

                    if (internalViewQueryNode != null)
                    {
                        CAMLQueryNode = GetCAMLQueryNode(CAMLQueryText);                        
                    }

                    if (CAMLQueryNode != null)
                    {
                        XmlDocument joinedCAML = new XmlDocument();

                        XmlElement CAMLQueryElement = joinedCAML.CreateElement(b.ar.uq());
                        XmlElement queryElement = joinedCAML.CreateElement(b.ar.ur());

                        XmlNode importedInternalViewQueryNode = joinedCAML.ImportNode(internalViewQueryNode, true);
                        XmlNode importedCAMLQueryNode = joinedCAML.ImportNode(CAMLQueryNode, true);

                        joinedCAML.AppendChild(CAMLQueryElement);
                        CAMLQueryElement.AppendChild(queryElement);
                        queryElement.AppendChild(importedInternalViewQueryNode);
                        queryElement.AppendChild(importedCAMLQueryNode);

                        return CAMLQueryElement.OuterXml;

                    }
                    else
                    {
                        return CAMLQueryText;
                    }                        
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ut(), ex.Message);
                }

                return CAMLQueryText;
                
            }

            #endregion

            #region IListItemCollector interface members
            /// <summary>
            /// Requests folders only, and OnCollect additionally returns early for any row that is
            /// not a folder.
            /// </summary>
            public Boolean CollectFolderOnly
            {
                get { return true; }
            }

            /// <summary>
            /// Resetting ms marks the next row as the first for the owner's totals. mw, the folder
            /// number used in messages, is not reset here, so numbering carries across collections
            /// on the same object.
            /// </summary>
            public void OnPrepareCollect()
            {
                ms = 0;
            }


            public String RelativeUrl
            {
                get { return mp; }
            }

            public Guid ViewGuid
            {
                get { return viewGuid; }
            }

            public ItemRequestQuery ViewQuery
            {
                get { return mv; }
            }

            public RequestResultType CollectResultType
            {
                get { return RequestResultType.DataTable; }
            }

            public Guid ListGuid
            {
                get { return _listGuid; }
            }
            #endregion

            #region IUrlRequest interface members
            public String Url
            {
                get { return webUrl; }
            }
            #endregion

            public int baa
            {
                get { return K9P64Z; }
            }

            #region IResultCollector interface members
            /// <summary>
            /// Handles one server row for the folder collector. The first-row bookkeeping and azy
            /// check match j's, except that ZYKeJ receives NAVISION_GET_BINARY. Only folder rows
            /// continue: each is fetched with Ifpm9 and exported through ExportListItem with a
            /// numbered message.
            /// </summary>
            public void OnCollect(__nac89c6f4c3baaaebcfa10cd7 serverResult)
            {
                ListItemResult collectResult = (ListItemResult)serverResult;
                Boolean resultsPersisted = true;

                LibraryFolder persistedViews = null;
                try
                {
                    if (ms == 0)
                    {
                        mr.azs = 0;
                        mr.azr = serverResult.__nf39aa3e85a3b7f8f08a00fcd();
                        mr.azs = ms++;
                    }

                    if (!mr.azy)
                    {
                        mr.currentWeb.RequestManager.ZYKeJ(RequestType.NAVISION_GET_BINARY);
                        return;
                    }
                    if (!collectResult.IsFolderResult())
                    {
                        return;
                    }

                    String viewFilesPath = Path.Combine(mq, collectResult.GetResultPath());

                    persistedViews = null;
                    try
                    {
                        persistedViews = currentList.Ifpm9(collectResult.yOvfbZ());

                        // A folder that is null or whose ObjectExists() is false is logged and
                        // skipped without setting any error on the owner.
                        if (persistedViews != null && persistedViews.ObjectExists())
                        {
                            // mw is incremented before formatting, so this collector's first
                            // exported folder gets 1 and the next gets 2. With parentEntryPath set
                            // to Docs, the format string from b.ar.vi() receives Docs and 1.
                            String message = String.Format(b.ar.vi(), parentEntryPath, ++mw);

                            // Passes the row's list id, mq, the owner's ImportWithFolderStructure
                            // setting, the literal 1, the folder, the kept view and a new i built
                            // from the message.
                            if (!mr.ExportListItem(collectResult.GetResultListId(), mq, mr.fz.FolderOptions.ImportWithFolderStructure, 1, persistedViews, listView,
                                new i(message)))
                            {
                                // A false return adds one to the owner's azs and calls its
                                // Lrplb(); a throw goes to the catch below instead.
                                mr.azs += 1;
                                mr.Lrplb();
                            }
                        }
                        else
                        {
                            ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.aza(), b.ar.azb());
                        }
                    }
                    catch (Exception ex)
                    {
                        // On failure, the owner gets -11, the b.ar.bas() code and the exception
                        // message, and resultsPersisted is cleared so the finally block calls
                        // mr.it().
                        resultsPersisted = false;
                        mr.ResultNumber = -11;
                        mr.ec = b.ar.bas();
                        mr.ResultRemarks = ex.Message;

                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.aza(), ex.Message);
                    }
                    finally
                    {
                        // The folder is disposed whether or not the export threw, and mr.it() runs
                        // after that disposal.
                        if (persistedViews != null)
                        {
                            persistedViews.Dispose();
                            persistedViews = null;
                        }

                        if (!resultsPersisted)
                        {
                            mr.it();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions from the bookkeeping or ZYKeJ are logged here and not rethrown.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.azc(), ex.Message);
                }
            }

            public void OnEndCollect(ListItemCollectState listItemState)
            {

            }
            #endregion
        }

        private partial class l : ISearchRequest, IUrlRequest, IResultCollector, IExportRequest
        {            
            #region Internal constructor
            /// <summary>
            /// Search request. It stores the URL, query and service type for its properties and
            /// chooses, once at construction, where hits go: the buffering sink m when the owner's
            /// SearchRuleSettings.EnableSearchBuffering is set, otherwise DirectSearchSink.
            /// </summary>
            internal l(ListExporter collectorObject, String url, ISearchQuery searchQuery, SearchServiceType searchServiceType)
            {                
                mz = collectorObject;
                webUrl = url;                
                my = searchQuery;
                Cpxj9 = searchServiceType;

                if (collectorObject.fz.SearchRuleSettings.EnableSearchBuffering)
                {
                    na = new m(collectorObject);
                }
                else
                {
                    na = new DirectSearchSink(collectorObject);
                }
            }
            #endregion

            #region ISearchRequest Members

            public ISearchQuery SearchQuery
            {
                get { return my; }
            }

            public SearchServiceType SearchServiceType
            {
                get { return Cpxj9; }
            }
            #endregion

            #region IResultCollector interface members
            /// <summary>
            /// Forwards each hit to the sink chosen at construction as title (from BYp5WZ()), path,
            /// and the created and modified values converted with ToString().
            /// </summary>
            public void OnCollect(__nac89c6f4c3baaaebcfa10cd7 result)
            {
                // The cast is outside the try, so a result of another type throws to the caller
                // rather than being logged.
                SearchResultParameters collectResult = (SearchResultParameters)result;

                
                try
                {
                    // While the owner's azy is true, hits are dispatched. Otherwise ZYKeJ is
                    // called on the owner's ih.RequestManager, not on currentWeb as in the list
                    // collectors, and the hit is dropped.
                    if (mz.azy)
                    {
                        na.DispatchSearchResult(collectResult.BYp5WZ(), 
                            collectResult.Path(),
                            collectResult.Created().ToString(), 
                            collectResult.Modified().ToString()
                            );
                    }
                    else
                    {
                        mz.ih.RequestManager.ZYKeJ(RequestType.__n05ec997538dcba9f72c06f58);
                        return;
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions from the sink or from ZYKeJ are logged and not rethrown.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ayz(), b.ar.wa(), ex.Message);
                }                                                                                
            }
            
            public String Url
            {
                get { return webUrl; }
            }
            #endregion
        }

        internal partial class m : ISearchResultDispatcher
        {
            #region Internal constructor
            /// <summary>
            /// Buffering sink: keeps the Rows collection of the owner's ga, so each hit becomes a
            /// row there instead of being handled at once.
            /// </summary>
            internal m(ListExporter collectorInstance)
            {
                IZSXLZ = collectorInstance.ga.Rows;
            }
            #endregion

            #region ISearchResultDispatcher Implementation

            public void DispatchSearchResult(String title, String path, String createdDate, String modifiedDate)
            {
                // Values are added by position as title, path, created and modified, so ga's
                // columns must follow that order.
                IZSXLZ.Add(new object[] { title, path, createdDate, modifiedDate });
            }            
            #endregion
        }

        internal partial class DirectSearchSink : ISearchResultDispatcher
        {
            #region Internal constructor
            /// <summary>
            /// Direct sink: keeps the owner and hands each hit back to it at once.
            /// </summary>
            internal DirectSearchSink(ListExporter collectorInstance)
            {                
                nb = collectorInstance;
            }
            #endregion

            #region ISearchResultDispatcher Implementation

            public void DispatchSearchResult(String title, String path, String createdDate, String modifiedDate)
            {
                // For each hit, the owner's jg receives the path first; feycZZ then receives all
                // four values.
                nb.jg(path);
                nb.feycZZ(title, path, createdDate, modifiedDate);
            }
            #endregion
        }

        private partial class n : IListViewRequest, IListItemCollector, IUrlRequest, IResultCollector, IExportRequest
        {
            #region Internal constructor
            /// <summary>
            /// Same query building as class j, but the view object is kept in listView and read from
            /// there.
            /// </summary>
            internal n(ListExporter collector, string url, string relativeUrl, 
                string viewFilesBasePath, Guid listGuid, ListViewInfo viewInformation, double remainingFilesCount)
            {
                // ne is the owning exporter. Like j, n collects items, but its OnCollect fetches
                // each one as a DocumentRecord with GetFile and exports it through ne.jv.
                ne = collector;
                
                webUrl = url;
                nc = relativeUrl;
                nd = viewFilesBasePath;
                                
                _listGuid = listGuid;
                
                nh = remainingFilesCount;
                slfJ7 = remainingFilesCount;
                ng = ne.azs;

                currentWeb = ne.currentWeb;
                currentList = ne.currentList;
                
                String CAML = ne.clImz;

                ni = new ItemRequestQuery();
                if (viewInformation != null)
                {
                    viewGuid = viewInformation.GetObjectId();
                    listView = viewInformation;
                }

                StringBuilder fieldRefBuilder = new StringBuilder();

                foreach (RemoteListField field in currentList.GetListFields())
                {
                    fieldRefBuilder.Append(b.ar.uw() + FilterQuoter.Quotes(field.GetInternalName()) + b.ar.ux());
                }

                // As in j, the field text is set before the query text, and a list with no fields
                // passes an empty string.
                ni.p2oXJZ(fieldRefBuilder.ToString());

                if (currentWeb.GetObjectVersion().GetServerFamily() == SPVersionFamily.spVersion2007)
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {                        
                        if (String.IsNullOrEmpty(CAML))
                        {
                            ni.SetQueryText(b.ar.uy());
                        }
                        else
                        {
                            ni.SetQueryText(b.ar.uy() + CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            ni.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
                            ni.SetViewFieldsXml(listView.GetViewFieldsXml());
                        }
                        else
                        {
                            // On the 2007 family, the merged text gets the same b.ar.uy() prefix
                            // that j uses.
                            ni.SetQueryText(b.ar.uy() + CAMLMergeClauses(listView.GetCamlQuery().GetCamlQuery(), CAML));
                            ni.SetViewFieldsXml(listView.GetViewFieldsXml());
                        }
                    }

                }
                else
                {
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            // Example for a non-2007 server with no view and empty CAML: if the
                            // list has a field matching b.ar.uz(), the query text is b.ar.vh(),
                            // and the b.ar.vb() field is not checked.
                            if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.uz()) != null)
                            {
                                ni.SetQueryText(b.ar.vh());
                            }
                            else
                            {
                                if (currentList.GetListFields().GetByInternalNameOrTitle(b.ar.vb()) != null)
                                {
                                    ni.SetQueryText(b.ar.vc());
                                }
                                else
                                {
                                    ni.SetQueryText(String.Empty);
                                }
                            }
                        }
                        else
                        {
                            ni.SetQueryText(CAML);
                        }
                    }
                    else
                    {
                        if (String.IsNullOrEmpty(CAML))
                        {
                            ni.SetQueryText(listView.GetCamlQuery().GetCamlQuery());
                            ni.SetViewFieldsXml(listView.GetViewFieldsXml());
                        }
                        else
                        {
                            ni.SetQueryText(CAMLMergeClauses(listView.GetCamlQuery().GetCamlQuery(), CAML));
                            ni.SetViewFieldsXml(listView.GetViewFieldsXml());
                        }
                    }
                }
                                                                              
            }
            #endregion

            #region private method
            /// <summary>
            /// Parses like j's version; a failed parse writes the whole query text to the error
            /// log.
            /// </summary>
            private XmlNode GetCAMLQueryNode(String CAMLQueryText)
            {
                XmlNode returnNode = null;

                try
                {
                    XmlDocument CAMLDocument = new XmlDocument();
                    CAMLDocument.XmlResolver = null;

                    CAMLDocument.LoadXml(CAMLQueryText);

                    if (String.Equals(CAMLDocument.DocumentElement.Name,
                        b.ar.uq(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        XmlNode queryNode = CAMLDocument.FirstChild;

                        if (queryNode != null)
                        {
                            returnNode = queryNode.FirstChild;
                        }
                    }
                                        
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.uu(), b.ar.uv(), CAMLQueryText, ex.Message);
                }

                return returnNode;
            }

            /// <summary>
            /// A merge happens only when both texts parse to a qualifying node; otherwise the CAML
            /// text is returned alone.
            /// </summary>
            private String CAMLMergeClauses(String internalViewQueryText, String CAMLQueryText)
            {
                XmlNode internalViewQueryNode = null;
                XmlNode CAMLQueryNode = null;

                try
                {
                    internalViewQueryNode = GetCAMLQueryNode(internalViewQueryText);

                    if (internalViewQueryNode != null)
                    {
                        CAMLQueryNode = GetCAMLQueryNode(CAMLQueryText);                        
                    }

                    if (CAMLQueryNode != null)
                    {
                        XmlDocument joinedCAML = new XmlDocument();

                        XmlElement CAMLQueryElement = joinedCAML.CreateElement(b.ar.uq());
                        XmlElement queryElement = joinedCAML.CreateElement(b.ar.ur());

                        XmlNode importedInternalViewQueryNode = joinedCAML.ImportNode(internalViewQueryNode, true);
                        XmlNode importedCAMLQueryNode = joinedCAML.ImportNode(CAMLQueryNode, true);

                        joinedCAML.AppendChild(CAMLQueryElement);
                        CAMLQueryElement.AppendChild(queryElement);
                        queryElement.AppendChild(importedInternalViewQueryNode);
                        queryElement.AppendChild(importedCAMLQueryNode);

                        return CAMLQueryElement.OuterXml;

                    }
                    else
                    {
                        return CAMLQueryText;
                    }                        
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ut(), ex.Message);
                }

                return CAMLQueryText;
                
            }

            #endregion

            #region IListItemCollector interface members
            public Boolean CollectFolderOnly
            {
                get { return false; }
            }

            /// <summary>
            /// Resetting nf makes the next row refresh the owner's azs and azr.
            /// </summary>
            public void OnPrepareCollect()
            {
                nf = 0;
            }
            

            public String RelativeUrl
            {
                get { return nc; }
            }

            public Guid ViewGuid
            {
                get { return viewGuid; }
            }

            public ItemRequestQuery ViewQuery
            {
                get { return ni; }
            }


            public RequestResultType CollectResultType
            {
                get { return RequestResultType.DataTable; }
            }

            public Guid ListGuid
            {
                get { return _listGuid; }
            }
            #endregion

            #region IUrlRequest interface members
            public String Url
            {
                get { return webUrl; }
            }
            #endregion

            #region IResultCollector interface members
            /// <summary>
            /// Like j's OnCollect, except that the item is fetched with currentList.GetFile, must
            /// also report ObjectExists(), and is exported by ne.jv under nd with the literal 1 and
            /// ViewGuid.
            /// </summary>
            public void OnCollect(__nac89c6f4c3baaaebcfa10cd7 serverResult)
            {
                ListItemResult collectResult = (ListItemResult)serverResult;
                Boolean resultsPersisted = true;

                try
                {
                    if (nf == 0)
                    {
                        ne.azs = 0;
                        ne.azr = serverResult.__nf39aa3e85a3b7f8f08a00fcd();
                        ne.azs = nf++;
                    }
                    
                    // While the owner's azy is false, each row calls ZYKeJ with NAVISION_GET_LIST
                    // and is not exported.
                    if (!ne.azy)
                    {
                        ne.currentWeb.RequestManager.ZYKeJ(RequestType.NAVISION_GET_LIST);
                        return;
                    }
                    if (collectResult.IsFolderResult())
                    {
                        return;
                    }

                    String viewFilesPath = Path.Combine(nd, collectResult.GetResultPath());

                    DocumentRecord persistedViews = null;

                    try
                    {
                        // A null record, or one whose ObjectExists() is false, is logged and
                        // skipped without setting any error.
                        persistedViews = currentList.GetFile(collectResult.yOvfbZ());

                        if (persistedViews != null && persistedViews.ObjectExists())
                        {
                            ne.jv(nd, collectResult.GetResultPath(), 1, persistedViews, ViewGuid);                            
                        }
                        else
                        {
                            ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ayw(), b.ar.ayx());
                        }
                    }
                    catch (Exception ex)
                    {
                        // On failure, the owner gets -11, the b.ar.afn() code and the message; the
                        // finally block disposes the record, then calls ne.it().
                        resultsPersisted = false;                        
                        ne.ResultNumber = -11;
                        ne.ec = b.ar.afn();
                        ne.ResultRemarks = ex.Message;

                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ayw(), ex.Message);
                    }
                    finally
                    {
                        if (persistedViews != null)
                        {
                            persistedViews.Dispose();
                            persistedViews = null;
                        }

                        if (!resultsPersisted)
                        {
                            ne.it();
                        }                        
                    }                    
                    
                    // Writes a progress entry every 100 on ne.handledItemCount, including at 0.
                    if (ne.handledItemCount % 100 == 0)
                    {
                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ayw(), b.ar.µ() + ne.handledItemCount.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions outside the inner try are logged and not rethrown.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ayy(), ex.Message);                    
                }
                                             
            }

            /// <summary>
            /// Nothing happens when collection ends; nf is reset only by OnPrepareCollect.
            /// </summary>
            public void OnEndCollect(ListItemCollectState listItemState)
            {
                
            }

            public int bab
            {
                get { return K9P64Z; }
            }
            #endregion
        }                
    }
}
