/*
 * Collects one XML element per MappingSet describing a job run, its executed mappings and its
 * approvals under a single root, and saves the result to FilePath. InitDocument must be called
 * before AddReport or Save. AddReport can be called repeatedly, and each successful call appends
 * one element. Failures are logged and skipped at three levels: the nested mapping XML, a single
 * mapping or approval, or the whole report. Because of this, partial content can still be saved.
 */
using System;
using System.Xml.Linq;
using Export.Data;

namespace App.Importing
{
    /// <summary>
    /// Writes the execution details of import jobs to an XML file.
    /// </summary>
    internal class PageXmlWriter : IDisposable
    {
        #region Instance Variables
        /// <summary>
        /// Read through FilePath by Save.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Null until InitDocument runs. Before that, AddReport logs a failure for every call and
        /// Save logs its exception.
        /// </summary>
        private XElement _DataTableElement;
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes the root element.
        /// </summary>
        internal void InitDocument()
        {
            // Calling this again discards every report added so far.
            _DataTableElement = new XElement(ImportMessages.ExecutionReportRoot);
        }
        #endregion
        #region Methods
        /// <summary>
        /// Adds the execution details of a mapping set to the document.
        /// </summary>
        internal void AddReport(MappingSet executionLogInfo)
        {
            try
            {
                FileIdentity _execution_DictionaryInformation = executionLogInfo.DictionaryInfo;
                // True until the first approval is added, so only that approval gets
                // FirstAttribute true.
                bool _isInitial = true;
                // Built before any child is added and attached to the root only at the end. An
                // exception outside the per-item handlers therefore leaves the root unchanged.
                XElement _mappingElement = new XElement(ImportMessages.Executioninformation,
                    new XAttribute(ImportMessages.NameColumn, _execution_DictionaryInformation.GetFileName()),
                        new XAttribute(ImportMessages.JobRunNameAttribute, _execution_DictionaryInformation.GetJobRunName()),
                        new XAttribute(ImportMessages.JobRunStartAttribute, _execution_DictionaryInformation.GetJobRunStart()),
                        new XAttribute(ImportMessages.JobRunEndAttribute, _execution_DictionaryInformation.GetJobRunEnd()),
                        new XAttribute(ImportMessages.JobRunDetailAttribute, _execution_DictionaryInformation.GetJobRunDetail()),
                        new XAttribute(ImportMessages.ProjectNameAttribute, executionLogInfo.ProjectName),
                        new XAttribute(ImportMessages.FileNameAttribute, executionLogInfo.FileName));

                foreach (CacheKey executionMapping in executionLogInfo.ExecutionMappings)
                {
                    try
                    {
                        // The mapping's OuterXml is taken from a clone and reparsed below. The
                        // report thus holds its own copy of that XML.
                        string _outerXml = executionMapping.Clone().OuterXml;
                        // Status is always written as true, and the outcome text returned by
                        // GetExecutionStatus goes into Detail.
                        XElement _mappingDetail = new XElement(ImportMessages.ReportMapping,
                            new XAttribute(ImportMessages.NameColumn, executionMapping.GetMappingName()),
                            new XAttribute(ImportMessages.ExecutionTime, executionMapping.GetExecutionTime()),
                            new XAttribute(ImportMessages.Status, true),
                            new XAttribute(ImportMessages.Detail, executionMapping.GetExecutionStatus()));
                        // If the text does not parse as XML, both the error and the text are
                        // logged. The detail element is still added, just without the nested XML.
                        try
                        {
                            XElement _mappingDetails = XElement.Parse(_outerXml);
                            _mappingDetail.Add(_mappingDetails);
                        }
                        catch(Exception ex)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess1, new object[] { ImportMessages.FileAccess4, _outerXml, ex.Message });
                        }
                        _mappingElement.Add(_mappingDetail);
                        
                    }
                    catch (Exception ex)
                    {
                        // A mapping that fails before being added is logged with its name and
                        // skipped, and the remaining mappings are still processed.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess1, new object[] { ImportMessages.FormatString37 + executionMapping.GetMappingName(), ex.Message });
                    }
                }
                foreach (ContentTypeId executionApproval in _execution_DictionaryInformation.GetApprovals())
                {
                    XElement _approvalDetailsInformation;
                    try
                    {
                        _approvalDetailsInformation = new XElement(ImportMessages.ReportApproval,
                                new XAttribute(ImportMessages.NameColumn, executionApproval.DetailsInformation),
                                new XAttribute(ImportMessages.FirstAttribute,_isInitial));
                        _mappingElement.Add(_approvalDetailsInformation);
                        // Cleared only after a successful Add, so an approval that fails does not
                        // use up the first-approval flag.
                        _isInitial = false;
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess1, new object[] { ImportMessages.FormatString38 + executionApproval.DetailsInformation, ex.Message });
                    }
                }
                _DataTableElement.Add(_mappingElement);
            }
            catch (Exception ex)
            {
                // Reaching this handler drops the whole report for this MappingSet.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess1, ex.Message);
            }
        }
        /// <summary>
        /// Saves the document to the file path.
        /// </summary>
        internal void Save()
        {
            try
            {
                // FilePath must be set first. An empty path makes Save throw, and that exception
                // is logged below.
                _DataTableElement.Save(FilePath);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess2, ex.Message);
                // When the tree exists, its full XML text is also logged, so the content survives
                // a failed write. A null tree skips this step.
                if(_DataTableElement!=null)
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.Simple, ImportMessages.FileAccess2, _DataTableElement.ToString());
            }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Gets and sets the FilePath
        /// </summary>
        public string FilePath
        {
            get { return this._filePath; }
            set { this._filePath = value; }
        }
        #endregion
        /// <summary>
        /// Holds no resources, so disposing does nothing.
        /// </summary>
        public void Dispose()
        {

        }
    }
}
