/*
 * Builds an XML document from a list of column definitions and writes it to a file. The
 * constructor fixes the target path and keeps the list. ExportAll must run before SaveDocument,
 * because it loads the root element from a resource and appends one imported node per definition.
 * ExportAll, AppendItem and SaveDocument log their errors instead of throwing, so a failed step
 * raises no exception for the caller.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using Properties = Pelvera.SPListX.Exporting.Properties;

namespace ListExport
{
    class XmlExporter
    {
        string ExportLocation;
        XmlDocument ArcObj;
        internal XmlExporter(List<ColumnDefinition> Value, string ExportFile, string ExportPath)
        {
            ExportLocation = String.Empty;
            ArcObj = new XmlDocument();
            _left = Value;
            // The path comes from a resource pattern. The second argument is the folder, after
            // AddSlashtoPath, with the extension resource appended to it.
            ExportLocation = String.Format(Properties.Resources.ArcEngineFileCheckFile, ExportFile, ExportWriterBase.AddSlashtoPath(ExportPath) + Properties.Resources.ArcEngineFileExtension);
        }
        public void ExportAll()
        {
            try
            {
                // With an empty list no root is loaded, and the document stays empty.
                if (_left.Count > 0)
                {
                    ArcObj.LoadXml(Properties.Resources.ArcEngineRootNode);
                    _left.ForEach(AppendItem);
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ArcEngineFileSaveFileCaption, Properties.Resources.ArcEngineFileProcessingData, ex.Message);
            }
        }
        private void AppendItem(ColumnDefinition item)
        {
            try
            {
                // ImportNode copies the node and its whole subtree into ArcObj, because
                // AppendChild accepts only nodes owned by this document.
                XmlNode newChild = ArcObj.ImportNode(item.GetExportNode(), true);
                ArcObj.DocumentElement.AppendChild(newChild);
            }
            catch (Exception ex)
            {
                // Failures are logged per item and ForEach moves on, so one bad definition does
                // not stop the rest.
                Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ArcEngineFileSaveFileCaption, Properties.Resources.ArcEngineFileProcessingNull, ex.Message);
            }
        }
        /// <summary>
        /// Returns null when the helper throws, after logging, so a caller has to check the result.
        /// </summary>
        private System.IO.StreamWriter CreateFile(string Filename, bool CheckForFile)
        {
            System.IO.StreamWriter writer = null;
            try
            {
                writer = FileSystemHelpers.FileHelper.CreateSreamWriter(Filename, CheckForFile, Encoding.UTF8);
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ArcEngineFileSaveFileCaption, Properties.Resources.ArcEngineFileOpenNull, ex.Message);
            }
            return writer;
        }

        public void SaveDocument()
        {
            try
            {
                System.IO.FileStream FileToStream = null;
                // A new file is written by path. An existing file is opened with FileMode.Create,
                // which truncates it, so the saved document replaces the old contents.
                if (!FileSystemHelpers.FileHelper.FileExists(ExportLocation))
                {
                    ArcObj.Save(ExportLocation);
                }
                else
                {
                    FileToStream = FileSystemHelpers.FileHelper.OpenFileStream(ExportLocation, FileMode.Create);
                    ArcObj.Save(FileToStream);
                    if (FileToStream != null)
                    {
                        FileToStream.Close();
                        FileToStream.Dispose();
                        FileToStream = null;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ArcEngineFileSaveFileCaption, Properties.Resources.ArcEngineFileSavePath, new object[] { ex.Message, ExportLocation });
            }
        }

        private List<ColumnDefinition> _left;


    }
}
