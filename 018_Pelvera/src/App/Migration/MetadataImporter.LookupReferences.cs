/*
 * Rewrites the list, content type and document references inside a workflow's stored XML documents
 * so they point at their mapped counterparts, then uploads the rewritten files back to the same
 * list. ExportWorkflowDocument drives the flow. It loads the association document and runs
 * RewriteLookupReferences on it, which hands each selected node set to RewriteLookupAttributes. It
 * then uploads that document, may normalize and re-upload the history document, and finally
 * patches the workflow document through RewriteSingleReferences. Documents are read through
 * OpenDocumentStream and written from MemoryStreams built by ToStream. Source-side lookups go
 * through ConnectionSettings, mapped-side lookups through ItemLookup, with QIpLJ tried when
 * ItemLookup returns null.
 */
using System;
using System.Xml;
using System.IO;
using System.Collections.Generic;

using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using RemoteSiteModel;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Patch Wso Workflow

        /// <summary>
        /// Patches three areas of the workflow document in place: the node selected by clj, the
        /// node selected by clx and the children of the node selected by clz. Each area is skipped
        /// when its node is absent. The caller passes the object versions of the association and
        /// history documents as the first two strings. nwAssoBase64Xml is written only when the clj
        /// node carries a cln attribute. Any exception ends the whole patch, so areas not yet
        /// reached stay untouched, and the error is logged with the workflow names.
        /// </summary>
        private void RewriteSingleReferences(string prevBase64Xml, string newBase64Xml, WorkflowDetails SourceWfDetails, RemoteSiteModel.ExportRequest targetRequest, string srcWfFullName, ref XmlDocument xd, ref string nwAssoBase64Xml)
        {
            try
            {
                // No namespaces are registered on this manager, so the XPath expressions below are
                // resolved without prefix bindings.
                XmlNamespaceManager nsmgr = new XmlNamespaceManager(xd.NameTable);

                // associationList and mappedList1 are filled by the id lookup and may be refilled
                // by the name fallback. hisList carries the history source list into the field
                // loop at the end and stays null when the history node has no bsm attribute.
                DocumentSetRef associationList = null;
                DocumentSetRef mappedList1 = null;
                DocumentSetRef mappedList2 = null;
                DocumentSetRef hisList = null;

                if (xd.SelectSingleNode(Strings.clj(), nsmgr) != null)
                {
                    XmlNode AssociationNode = xd.SelectSingleNode(Strings.clj(), nsmgr);
                    // The clk attribute must exist on this node; if it is absent the dereference
                    // throws and the outer catch skips every later step.
                    AssociationNode.Attributes[Strings.clk()].Value = string.Concat(Strings.cll(), prevBase64Xml);
                    if (AssociationNode.Attributes[Strings.clm()] != null)
                    {
                        AssociationNode.Attributes[Strings.clm()].Value = string.Concat(Strings.cll(), newBase64Xml);
                    }
                    if (AssociationNode.Attributes[Strings.cln()] != null)
                    {
                        // nwAssoBase64Xml keeps the caller's value (string.Empty from
                        // ExportWorkflowDocument) when cln is absent.
                        nwAssoBase64Xml = AssociationNode.Attributes[Strings.cln()].Value;
                    }
                    if (AssociationNode.Attributes[Strings.clo()] != null)
                    {
                        // The source list is resolved by the id stored in the attribute, and its
                        // BYp5WZ value is the key used to find the mapped list in ItemLookup.
                        associationList = ConnectionSettings.GetListById(AssociationNode.Attributes[Strings.clo()].Value);

                        mappedList1 = ItemLookup.__n998eff0a2a508766b4abd925(associationList.BYp5WZ());

                        if (mappedList1 != null)
                        {
                            // A mapped reference is stored as the upper-cased object id wrapped
                            // between bqm and bqn, the same form used for the history node
                            // attributes.
                            AssociationNode.Attributes[Strings.clo()].Value =
                                string.Concat(Strings.bqm(), mappedList1.GetObjectId().ToString().ToUpper(), Strings.bqn());
                        }
                        else
                        {
                            // When no mapping is found, the attribute keeps its source id and
                            // mappedList1 stays null, which lets the clr block below retry by
                            // name.
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clp(), new object[] { Strings.clo(), string.Concat(associationList.BYp5WZ(), Strings.clq()) });
                        }
                    }

                    if (AssociationNode.Attributes[Strings.clr()] != null)
                    {
                        // The name fallback runs only when the id path did not produce a mapped
                        // list, either because clo was absent or because its lookup returned null.
                        if (associationList == null || mappedList1 == null)
                        {
                            string prevAssoName = AssociationNode.Attributes[Strings.clr()].Value;
                            if (prevAssoName.StartsWith(Strings.cls(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Only the text after the last clt survives. If clt sits at index
                                // 7, Substring(8) keeps the rest; if clt is absent, LastIndexOf
                                // gives -1 and Substring(0) keeps the whole value.
                                prevAssoName = prevAssoName.Substring(prevAssoName.LastIndexOf(Strings.clt()) + 1);
                            }
                            associationList = ConnectionSettings.__n998eff0a2a508766b4abd925(prevAssoName);
                            mappedList1 = ItemLookup.__n998eff0a2a508766b4abd925(associationList.BYp5WZ());
                        }
                    }

                    // Built with the same cla suffix that ExportWorkflowDocument uses to name the
                    // association document, so the ids below refer to that document's copy in the
                    // mapped list.
                    string associationTypeName = string.Concat(srcWfFullName, Strings.cla());
                    if (mappedList1 != null && AssociationNode.Attributes[Strings.clu()] != null)
                    {
                        // The path follows the layout root folder, workflow name, file name,
                        // joined with bme, as used for every document in ExportWorkflowDocument.
                        string assoLibDocLoc1 = string.Concat(mappedList1.GetRootFolder(), Strings.bme(), srcWfFullName);

                        DocumentFile assoXpcDoc1 = mappedList1.r0cFN(associationTypeName, string.Concat(assoLibDocLoc1, Strings.bme(), associationTypeName));

                        // Stored as the raw object id, without the bqm/bqn wrapping or
                        // upper-casing applied to list references.
                        AssociationNode.Attributes[Strings.clu()].Value = assoXpcDoc1.GetObjectId().ToString();
                    }

                    if (mappedList1 != null && AssociationNode.Attributes[Strings.clv()] != null)
                    {
                        string assoLibDocLoc2 = string.Concat(mappedList1.GetRootFolder(), Strings.bme(), srcWfFullName);
                        // The second document is the association document name with clw appended,
                        // at the same folder location.
                        DocumentFile assoXpcDoc2 = mappedList1.r0cFN(string.Concat(associationTypeName, Strings.clw()), string.Concat(assoLibDocLoc2, Strings.bme(), associationTypeName, Strings.clw()));
                        AssociationNode.Attributes[Strings.clv()].Value = assoXpcDoc2.GetObjectId().ToString();
                    }
                }

                // The history node carries up to three list references: cly, bsm and bsk, each
                // handled independently.
                if (xd.SelectSingleNode(Strings.clx(), nsmgr) != null)
                {
                    XmlNode historyNode = xd.SelectSingleNode(Strings.clx(), nsmgr);

                    if (historyNode.Attributes[Strings.cly()] != null)
                    {
                        // Unlike bsm and bsk, an unmapped cly list is left unchanged, with no
                        // QIpLJ attempt and nothing logged.
                        DocumentSetRef refList = ConnectionSettings.GetListById(historyNode.Attributes[Strings.cly()].Value);
                        DocumentSetRef mappedRefList = ItemLookup.__n998eff0a2a508766b4abd925(refList.BYp5WZ());
                        if (mappedRefList != null)
                        {
                            historyNode.Attributes[Strings.cly()].Value =
                                string.Concat(Strings.bqm(), mappedRefList.GetObjectId().ToString().ToUpper(), Strings.bqn());
                        }
                    }

                    if (historyNode.Attributes[Strings.bsm()] != null)
                    {
                        // hisList is kept even when mapping fails, because the field loop below
                        // needs the source history list to resolve content types.
                        hisList = ConnectionSettings.GetListById(historyNode.Attributes[Strings.bsm()].Value);
                        mappedList2 = ItemLookup.__n998eff0a2a508766b4abd925(hisList.BYp5WZ());

                        if (mappedList2 != null)
                        {
                            historyNode.Attributes[Strings.bsm()].Value =
                                string.Concat(Strings.bqm(), mappedList2.GetObjectId().ToString().ToUpper(), Strings.bqn());
                        }
                        else
                        {
                            // Second attempt through QIpLJ with the target request. Only when this
                            // also returns null is the reference logged and left as the source id.
                            mappedList2 = QIpLJ(targetRequest, hisList);
                            if (mappedList2 != null)
                            {
                                historyNode.Attributes[Strings.bsm()].Value =
                                    string.Concat(Strings.bqm(), mappedList2.GetObjectId().ToString().ToUpper(), Strings.bqn());
                            }
                            else
                            {
                                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clp(), new object[] { Strings.bsm(), string.Concat(Strings.bsl(), hisList.BYp5WZ()) });
                            }
                        }
                    }

                    if (historyNode.Attributes[Strings.bsk()] != null)
                    {
                        DocumentSetRef taskList = ConnectionSettings.GetListById(historyNode.Attributes[Strings.bsk()].Value);
                        DocumentSetRef mappedTaskList = ItemLookup.__n998eff0a2a508766b4abd925(taskList.BYp5WZ());

                        if (mappedTaskList != null)
                        {
                            historyNode.Attributes[Strings.bsk()].Value =
                                string.Concat(Strings.bqm(), mappedTaskList.GetObjectId().ToString().ToUpper(), Strings.bqn());
                        }
                        else
                        {
                            mappedTaskList = QIpLJ(targetRequest, taskList);
                            if (mappedTaskList != null)
                            {
                                historyNode.Attributes[Strings.bsk()].Value =
                                    string.Concat(Strings.bqm(), mappedTaskList.GetObjectId().ToString().ToUpper(), Strings.bqn());
                            }
                            else
                            {
                                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clp(), new object[] { Strings.bsk(), string.Concat(Strings.bsl(), taskList.BYp5WZ()) });
                            }
                        }
                    }
                }

                if (xd.SelectSingleNode(Strings.clz(), nsmgr) != null)
                {
                    XmlNode fieldsNode = xd.SelectSingleNode(Strings.clz(), nsmgr);

                    // Each child of the fields node is matched by its bep attribute against the
                    // mapped content types, and its cma attribute receives the result.
                    foreach (XmlNode node in fieldsNode)
                    {
                        ContentTypeNode _mappedNode = null;

                        if (node.Attributes[Strings.bep()] != null)
                        {
                            _mappedNode = ItemLookup.GetContentTypes().GetByInternalNameOrTitle(node.Attributes[Strings.bep()].Value);
                        }

                        if (_mappedNode != null)
                        {
                            // The cma attribute must exist on a node whose content type was found;
                            // it receives the mapped content type id.
                            node.Attributes[Strings.cma()].Value = _mappedNode.Id.ToString();
                        }
                        else if (hisList != null)
                        {
                            // Fallback: resolve the content type in the source history list, then
                            // ask the mapped content types for a replacement string keyed by its
                            // ANwih value. The node is left as is when that string is null or
                            // empty.
                            ContentTypeNode _srcNode = hisList.GetContentTypes().GetByInternalNameOrTitle(node.Attributes[Strings.bep()].Value);
                            string _prevListPath = ItemLookup.GetContentTypes().__n2ecfd0ecc76e720b98bf77ec(_srcNode.ANwih());
                            if (!string.IsNullOrEmpty(_prevListPath))
                            {
                                node.Attributes[Strings.cma()].Value = _prevListPath;
                            }
                        }
                    }
                }
            }
            catch (Exception ex) { Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clp(), new object[] { SourceWfDetails.Name, srcWfFullName, ex.Message }); }
        }

        #endregion

        #region Export Wso Workflow

        /// <summary>
        /// Rewrites and re-uploads the association, history and workflow documents of one workflow,
        /// in that order, then records the export unless skipExportRecord is set. It returns false
        /// when the association or workflow document is absent, or when the association, history or
        /// workflow document cannot be opened. Otherwise it returns true, including after an
        /// exception has been caught and logged. A false return can leave earlier documents already
        /// uploaded.
        /// </summary>
        private bool ExportWorkflowDocument(DocumentSetRef ControlFlowList, RemoteSiteModel.ExportRequest sourceRequest, RemoteSiteModel.ExportRequest targetRequest, WorkflowDetails SourceWfDetails, string SrcWfName, ref List<WorkflowDetails> exportedWfs, bool skipExportRecord = false)
        {
            try
            {
                XmlDocument srcAssoXmlDoc = new XmlDocument();

                // The three document names are SrcWfName plus a suffix (cla, cld, clf), each
                // stored under root folder/SrcWfName.
                string assoDocLoc = string.Concat(SrcWfName, Strings.cla());
                string assoLibDocLoc = string.Concat(ControlFlowList.GetRootFolder(), Strings.bme(), SrcWfName);
                DocumentFile assoXpcDoc = ControlFlowList.r0cFN(assoDocLoc, string.Concat(assoLibDocLoc, Strings.bme(), assoDocLoc));

                // The association document is required; nothing has been uploaded yet when this
                // check fails.
                if (!assoXpcDoc.ObjectExists())
                {
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clb(), new object[] { Strings.clc(), SourceWfDetails.Name, SrcWfName });

                    return false;
                }

                Stream _xmlStream = OpenDocumentStream(assoXpcDoc, ControlFlowList);

                if (_xmlStream == null)
                {
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clb(), new object[] { SourceWfDetails.Name, SrcWfName });

                    return false;
                }

                srcAssoXmlDoc.Load(_xmlStream);

                // Rewrites list and content type references in place through the ref parameter
                // before the document is serialized for upload.
                RewriteLookupReferences(SourceWfDetails, sourceRequest, targetRequest, ControlFlowList, SrcWfName, ref srcAssoXmlDoc);

                Stream assoUploadstream = ToStream(srcAssoXmlDoc.OuterXml);

                try
                {
                    // The upload stream is disposed in finally whether or not the upload throws,
                    // and ResetStatus follows only a completed upload.
                    assoXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(assoUploadstream, "", false, true);
                }
                finally
                {
                    if (assoUploadstream != null) { assoUploadstream.Dispose(); }
                }

                assoXpcDoc.ResetStatus();

                // Captured now because the same XmlDocument is reloaded with the history and then
                // the workflow document below; this is the only copy of the rewritten association
                // XML.
                string srcAssoListXmlOLD = srcAssoXmlDoc.OuterXml;

                string hisDocLoc = string.Concat(SrcWfName, Strings.cld());
                string hisLibDocLoc = string.Concat(ControlFlowList.GetRootFolder(), Strings.bme(), SrcWfName);

                DocumentFile hisXpcDoc = ControlFlowList.r0cFN(hisDocLoc, string.Concat(hisLibDocLoc, Strings.bme(), hisDocLoc));

                // Stays null when there is no history document and is then passed as null when the
                // export record is built.
                string srcHistListXml = null;

                // The history document is optional, but an existing one that cannot be opened
                // fails the whole export.
                if (hisXpcDoc.ObjectExists())
                {
                    _xmlStream = OpenDocumentStream(hisXpcDoc, ControlFlowList);

                    if (_xmlStream == null)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.cle(), new object[] { SourceWfDetails.Name, SrcWfName });

                        return false;
                    }

                    srcAssoXmlDoc.Load(_xmlStream);

                    // The history document is normalized and re-uploaded only when moving from an
                    // SPV15 source to a target whose family value is greater. Otherwise its
                    // content is read for the snapshot but not written back.
                    if (ConnectionSettings.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15 &&
                        (int)targetRequest.GetObjectVersion().GetServerFamily() > (int)SPVersionFamily.SPV15)
                    {
                        NormalizeAttributeValues(SourceWfDetails, SrcWfName, ref srcAssoXmlDoc);

                        Stream _xmlStream1 = ToStream(srcAssoXmlDoc.OuterXml);

                        try
                        {
                            hisXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(_xmlStream1, "", false, true);
                        }
                        finally
                        {
                            if (_xmlStream1 != null) { _xmlStream1.Dispose(); }
                        }

                        hisXpcDoc.ResetStatus();
                    }

                    // Snapshot of the history XML, normalized or not, taken before the document
                    // object is reused for the workflow file.
                    srcHistListXml = srcAssoXmlDoc.OuterXml;
                }

                string wfDocumentLocation = string.Concat(SrcWfName, Strings.clf());
                string wfLibDocumentLocation = string.Concat(ControlFlowList.GetRootFolder(), Strings.bme(), SrcWfName);

                DocumentFile wfXpcDoc = ControlFlowList.r0cFN(wfDocumentLocation, string.Concat(wfLibDocumentLocation, Strings.bme(), wfDocumentLocation));
                if (!wfXpcDoc.ObjectExists())
                {
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clg(), new object[] { Strings.clc(), SourceWfDetails.Name, SrcWfName });

                    return false;
                }
                _xmlStream = OpenDocumentStream(wfXpcDoc, ControlFlowList);

                if (_xmlStream == null)
                {
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clg(), new object[] { SourceWfDetails.Name, SrcWfName });

                    return false;
                }

                // Loading replaces the history content held by srcAssoXmlDoc with the workflow
                // document.
                srcAssoXmlDoc.Load(_xmlStream);

                // Passed by ref so RewriteSingleReferences can fill it from the cln attribute.
                string nwAssoList = string.Empty;

                // The version strings are read after the association upload and ResetStatus, so
                // they reflect the re-uploaded association document.
                RewriteSingleReferences(assoXpcDoc.GetObjectVersion().ToString(), hisXpcDoc.GetObjectVersion().ToString(), SourceWfDetails, targetRequest, SrcWfName, ref srcAssoXmlDoc, ref nwAssoList);

                Stream _wfUploadStream = ToStream(srcAssoXmlDoc.OuterXml);

                try
                {
                    // The upload overload depends on the control flow list's web: SPV15 uses the
                    // four-argument form, while any other family passes SInaxZ and false for the
                    // last flag.
                    if (ControlFlowList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15)
                    {
                        wfXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(_wfUploadStream, "", false, true);
                    }
                    else
                    {
                        wfXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(_wfUploadStream, SInaxZ, "", false, false);
                    }
                }
                finally
                {
                    if (_wfUploadStream != null) { _wfUploadStream.Dispose(); }
                }

                wfXpcDoc.ResetStatus();

                string srcWfXml = srcAssoXmlDoc.OuterXml;

                // The auxiliary configuration file is processed only for an SPV15 source; its
                // boolean result does not affect this method's result.
                if (sourceRequest.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15)
                {
                    SaveAuxiliaryFile(ControlFlowList, sourceRequest, SourceWfDetails, SrcWfName);
                }

                // With skipExportRecord set, the documents are still rewritten and uploaded, but
                // the workflow is not added to exportedWfs and no remark is produced.
                if (!skipExportRecord)
                {
                    // Location of the workflow document built from ItemLookup's
                    // __nd2c32921d11dcda04a1047d7 value, the workflow folder and the workflow
                    // document name.
                    string assoXmlLoc1 = string.Concat(ItemLookup.__nd2c32921d11dcda04a1047d7(), Strings.bme(), SrcWfName, Strings.bme(), wfDocumentLocation);
                    // Combines the three XML snapshots (association, workflow, history or null),
                    // the location and the uploaded workflow document's version.
                    string srcAssoListXml = ItemLookup.__nfe4e4e4e8dcc487210b2c31b(srcAssoListXmlOLD, srcWfXml, srcHistListXml, assoXmlLoc1, wfXpcDoc.GetObjectVersion().ToString());

                    // The workflow is added to exportedWfs whether or not the combined result
                    // below is empty.
                    exportedWfs.Add(SourceWfDetails);

                    if (!string.IsNullOrEmpty(srcAssoListXml))
                    {
                        // ed and ResultRemarks are assigned before oJu9V runs, and the same result
                        // is then written to the log.
                        ed = string.Concat(Strings.bpq(), SourceWfDetails.Name, Strings.bpr());
                        ResultRemarks = srcAssoListXml;
                        oJu9V();
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clh(), new object[] { Strings.cli(), SourceWfDetails.Name, srcAssoListXml });
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.clh(), new object[] { SourceWfDetails.Name, SrcWfName, ex.Message });
            }
            // Reached after a caught exception as well, so callers see true for failures other
            // than the explicit false returns above.
            return true;
        }


        /// <summary>
        /// Rewrites the optional configuration document named SrcWfName plus ckx through st and
        /// uploads it back with the same version-dependent overload as the workflow document. It
        /// returns false only when an existing document cannot be opened, and true when it is
        /// absent, uploaded, or when an exception was caught and logged.
        /// </summary>
        private bool SaveAuxiliaryFile(DocumentSetRef ControlFlowList, RemoteSiteModel.ExportRequest sourceRequest, WorkflowDetails SourceWfDetails, string SrcWfName)
        {
            try
            {
                string wfConfigDocLoc = string.Concat(SrcWfName, Strings.ckx());
                string wfConfitLibDocLoc = string.Concat(ControlFlowList.GetRootFolder(), Strings.bme(), SrcWfName);

                DocumentFile wfConfigXpcDoc = ControlFlowList.r0cFN(wfConfigDocLoc, string.Concat(wfConfitLibDocLoc, Strings.bme(), wfConfigDocLoc));
                if (wfConfigXpcDoc.ObjectExists())
                {
                    Stream _xmlStream = OpenDocumentStream(wfConfigXpcDoc, ControlFlowList);

                    if (_xmlStream == null)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.cky(), new object[] { SourceWfDetails.Name, SrcWfName });

                        return false;
                    }

                    // The upload uses the stream returned by st, not _xmlStream itself, and that
                    // returned stream is disposed in finally.
                    Stream wfConfigUploadStream = st(SourceWfDetails, SrcWfName, _xmlStream);
                    try
                    {
                        if (ControlFlowList.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15)
                        {
                            wfConfigXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(wfConfigUploadStream, "", false, true);
                        }
                        else
                        {
                            wfConfigXpcDoc.__nb0cdefc3efcaff5c5eeb0b35(wfConfigUploadStream, SInaxZ, "", false, false);
                        }
                    }
                    finally
                    {
                        if (wfConfigUploadStream != null) { wfConfigUploadStream.Dispose(); }
                    }
                    wfConfigXpcDoc.ResetStatus();
                }
            }
            catch (Exception ex) { Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.ckz(), new object[] { SourceWfDetails.Name, SrcWfName, ex.Message }); }

            return true;
        }

        /// <summary>
        /// Writes the string with a StreamWriter, which encodes as UTF-8 by default. Flush pushes
        /// the buffered characters into the MemoryStream, and resetting Position makes the caller
        /// read from the start. The writer is not disposed because disposing it would close the
        /// MemoryStream returned here.
        /// </summary>
        private static Stream ToStream(string myString)
        {
            MemoryStream myStream = new MemoryStream();
            StreamWriter myStreamWriter = new StreamWriter(myStream);
            myStreamWriter.Write(myString);
            myStreamWriter.Flush();
            myStream.Position = 0;
            return myStream;
        }

        /// <summary>
        /// Opens a document for reading, choosing the call by the control flow list's web server
        /// family. It returns null when an exception is caught and logged, or when the older-family
        /// branch declines to read. Every caller treats null as an unreadable document.
        /// </summary>
        private Stream OpenDocumentStream(DocumentFile xpFile, DocumentSetRef ControlFlowList)
        {
            Stream strm = null;
            try
            {
                // Families numerically greater than SPV15 use the parameterless read; SPV15 and
                // lower use the SOAP read below.
                if ((int)ControlFlowList.GetWeb().GetObjectVersion().GetServerFamily() > (int)SPVersionFamily.SPV15)
                {
                    strm = xpFile.__n0f3305955420f1db4e7d83b2();
                }
                else
                {
                    bool isfileSizeLargerthan80k = true;
                    bool lbIsWfConfigFile = false;

                    // For example, with gnRTuZ true the flag is always false and the SOAP read
                    // runs. With gnRTuZ false and ve(size) greater than dvw, the flag is true, no
                    // read happens and null is returned.
                    lbIsWfConfigFile = ve(xpFile.GetObjectSize()) > dvw && !gnRTuZ;

                    isfileSizeLargerthan80k = !lbIsWfConfigFile;

                    if (isfileSizeLargerthan80k)
                    {
                        strm = xpFile.__n0f3305955420f1db4e7d83b2(Strings.ү(), ApplicationProtocolLayerType.SOAP);
                    }

                }
            }
            catch (Exception ex) { Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.ckw(), ex.Message); }
            return strm;
        }

        /// <summary>
        /// Rewrites list and content type references in the association document. The namespace
        /// bindings for the cjr, cjt and cjv prefixes depend on the source server family, while cki
        /// is bound the same way in both cases. Three node sets are selected and each is rewritten
        /// with its own log message. For an SPV15 source going to a newer target, a text
        /// replacement runs over the whole document. Errors are logged with the workflow names and
        /// leave any edits already made in place.
        /// </summary>
        private void RewriteLookupReferences(WorkflowDetails SourceWfDetails, RemoteSiteModel.ExportRequest sourceRequest, RemoteSiteModel.ExportRequest targetRequest, DocumentSetRef ControlFlowList, String SrcWfName, ref XmlDocument xd)
        {
            try
            {
                // The task list is resolved by title; when it is null, RewriteLookupAttributes
                // skips its content type branch.
                DocumentSetRef taskList = ConnectionSettings.__n998eff0a2a508766b4abd925(SourceWfDetails.TaskListTitle);
                XmlNamespaceManager nsmgr = new XmlNamespaceManager(xd.NameTable);

                if (ConnectionSettings.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15)
                {
                    nsmgr.AddNamespace(Strings.cjr(), Strings.cjw());
                    nsmgr.AddNamespace(Strings.cjt(), Strings.ckd());
                    nsmgr.AddNamespace(Strings.cjv(), Strings.cke());
                }
                else
                {
                    nsmgr.AddNamespace(Strings.cjr(), Strings.ckf());
                    nsmgr.AddNamespace(Strings.cjt(), Strings.ckg());
                    nsmgr.AddNamespace(Strings.cjv(), Strings.ckh());
                }
                nsmgr.AddNamespace(Strings.cki(), Strings.ckj());

                // The expressions use the prefixes bound above, so those bindings must be added
                // before these selections.
                XmlNodeList listNodes = xd.SelectNodes(Strings.ckk(), nsmgr);
                XmlNodeList mappingNodes = xd.SelectNodes(Strings.ckl(), nsmgr);
                XmlNodeList workflowNodes = xd.SelectNodes(Strings.cjx(), nsmgr);

                RewriteLookupAttributes(mappingNodes, taskList, targetRequest, Strings.ckq());
                RewriteLookupAttributes(workflowNodes, taskList, targetRequest, Strings.ckt());
                RewriteLookupAttributes(listNodes, taskList, targetRequest, Strings.cku());

                if (ConnectionSettings.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPV15 &&
                    (int)targetRequest.GetObjectVersion().GetServerFamily() > (int)SPVersionFamily.SPV15)
                {
                    // Assigning InnerXml reparses the whole document. The cjz to cka replacement
                    // here covers every occurrence in the text, whereas NormalizeAttributeValues
                    // limits it to cjy attributes.
                    xd.InnerXml = xd.InnerXml.Replace(Strings.cjz(), Strings.cka());
                }
            }
            catch (Exception ex) { Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.ckv(), new object[] { SourceWfDetails.Name, SrcWfName, ex.Message }); }
        }

        /// <summary>
        /// Handles two kinds of attribute on each node. An attribute whose name ends with ckm and
        /// whose value lacks ckn is a list reference: cko is stripped and the list is remapped,
        /// with QIpLJ as the second try. An attribute named bbx on a node whose name contains cks
        /// is a content type reference resolved through the task list. Other attributes are left as
        /// they are.
        /// </summary>
        private void RewriteLookupAttributes(XmlNodeList nodes, DocumentSetRef taskList, RemoteSiteModel.ExportRequest targetRequest, string logMessage)
        {
            foreach (XmlNode node in nodes)
            {
                // Only attribute values change inside this loop, never the attribute collection,
                // so enumerating node.Attributes while assigning Value does not invalidate the
                // enumerator.
                foreach (XmlAttribute attr in node.Attributes)
                {
                    // Each attribute has its own try, so one unresolved reference is logged with
                    // the given message and the remaining attributes are still processed.
                    try
                    {
                        if (attr.Name.EndsWith(Strings.ckm()) && !string.IsNullOrEmpty(attr.Value) && !attr.Value.Contains(Strings.ckn()))
                        {
                            string listRef = attr.Value.Replace(Strings.cko(), "");
                            DocumentSetRef srcRefList = ConnectionSettings.GetListById(listRef);
                            DocumentSetRef mappedList = ItemLookup.__n998eff0a2a508766b4abd925(srcRefList.BYp5WZ());
                            if (mappedList != null)
                            {
                                // List references in these nodes are written with the ckp prefix
                                // and bqn suffix, unlike the bqm prefix used in
                                // RewriteSingleReferences.
                                attr.Value = string.Concat(Strings.ckp(), mappedList.GetObjectId().ToString().ToUpper(), Strings.bqn());
                            }
                            else
                            {
                                mappedList = QIpLJ(targetRequest, srcRefList);
                                if (mappedList != null)
                                {
                                    attr.Value = string.Concat(Strings.ckp(), mappedList.GetObjectId().ToString().ToUpper(), Strings.bqn());
                                }
                                else
                                {
                                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), logMessage, new object[] { Strings.ckr(), srcRefList.BYp5WZ() });
                                }
                            }
                        }
                        else if (attr.Name.Equals(Strings.bbx()) && !string.IsNullOrEmpty(attr.Value) && node.Name.Contains(Strings.cks()) && taskList != null)
                        {
                            // The source content type is found in the task list by the attribute
                            // value, then matched in the mapped content types by its
                            // __ne4a280d20f0fb19bff4121a7 value.
                            ContentTypeNode srcNode = taskList.GetContentTypes().__n40286cf408967f614f96c18d(attr.Value);
                            ContentTypeNode mappedNode = ItemLookup.GetContentTypes().GetByInternalNameOrTitle(srcNode.__ne4a280d20f0fb19bff4121a7);
                            if (mappedNode != null)
                            {
                                attr.Value = mappedNode.Id.ToString();
                            }
                            else
                            {
                                // Fallback keyed by the source content type's ANwih value; the
                                // attribute keeps its old value when the result is empty.
                                string prevPath = ItemLookup.GetContentTypes().__n2ecfd0ecc76e720b98bf77ec(srcNode.ANwih());
                                if (!string.IsNullOrEmpty(prevPath))
                                {
                                    attr.Value = prevPath;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), logMessage, new object[] { attr.Value, ex.Message });
                    }
                }
            }
        }

        /// <summary>
        /// Replaces cjz with cka inside every attribute named cjy, compared case-insensitively, on
        /// the nodes selected by cjx. ExportWorkflowDocument calls it only for the history document
        /// when an SPV15 source goes to a newer target. Its namespace bindings are fixed and do not
        /// depend on the server family. A failing attribute is logged and skipped, and a failure in
        /// the selection is logged with the workflow names.
        /// </summary>
        private void NormalizeAttributeValues(WorkflowDetails SourceWfDetails, string SrcWfName, ref XmlDocument xd)
        {
            try
            {
                XmlNamespaceManager nsmgr = new XmlNamespaceManager(xd.NameTable);
                nsmgr.AddNamespace(Strings.cjr(), Strings.cjs());
                nsmgr.AddNamespace(Strings.cjt(), Strings.cju());
                nsmgr.AddNamespace(Strings.cjv(), Strings.cjw());

                XmlNodeList nodes = xd.SelectNodes(Strings.cjx(), nsmgr);
                foreach (XmlNode node in nodes)
                {
                    foreach (XmlAttribute attr in node.Attributes)
                    {
                        try
                        {
                            // Empty values are skipped, so only non-empty cjy attributes are
                            // rewritten.
                            if (string.Equals(attr.Name, Strings.cjy(), StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(attr.Value))
                            {
                                attr.Value = attr.Value.Replace(Strings.cjz(), Strings.cka());
                            }
                        }
                        catch (Exception ex)
                        {
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.ckb(), new object[] { attr.Value, ex.Message });
                        }
                    }
                }
            }
            catch (Exception ex) { Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.ckc(), new object[] { SourceWfDetails.Name, SrcWfName, ex.Message }); }
        }

        #endregion
    }
}
