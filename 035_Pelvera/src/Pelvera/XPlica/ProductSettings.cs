/*
 * Keeps product options in a one-table DataSet stored as ProductSettings.XML in
 * TaskManagerBase.ConfigFolderPath, and derives a text-file delimiter from a machine registry
 * value. The constructor builds the Options table, loads the file if present and accepts changes.
 * Save accepts changes again and writes the whole DataSet back.
 */
using System;
using System.Text;
using System.Data;
using Pelvera.XPlica;
using System.Xml;
using Microsoft.Win32;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    public class ProductSettings : SingleRowTable
    {
        private DataSet _productSettingsSet;

        public ProductSettings()
        {
            _productSettingsSet = new DataSet("ProductSettings");
            // m_DataTable comes from SingleRowTable. It is added to the DataSet before ReadXml, so
            // the loaded Options data fills this table and its attribute column.
            this.m_DataTable = new DataTable("Options");

            this.m_DataTable.Columns.Add(new DataColumn("JetTextDelimiter", typeof(String), "", MappingType.Attribute));

            _productSettingsSet.Tables.Add(this.m_DataTable);

            // ReadXml is outside any try block, so a malformed file makes the constructor throw.
            if (System.IO.File.Exists(TaskManagerBase.ConfigFolderPath + @"\ProductSettings.XML"))
                _productSettingsSet.ReadXml(TaskManagerBase.ConfigFolderPath + @"\ProductSettings.XML");


            _productSettingsSet.AcceptChanges();
        }

        #region MS Access Section

        /// <summary>
        /// Reads the Format value under the HKEY_LOCAL_MACHINE key on every call and does not use
        /// the stored column. CSVDelimited gives a comma and TabDelimited gives a tab. Any other
        /// value longer than 10 characters gives its character at index 10, so Delimited(;) gives
        /// ;. A missing key or value, a shorter value, or an error gives a comma. Errors are also
        /// logged, and an opened key is closed in finally.
        /// </summary>
        public string JetTextDelimiter
        {
            get
            {
                string jetTextDelimiter = ",";


                Microsoft.Win32.RegistryKey key = null;

                try
                {
                    key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Jet\4.0\Engines\Text");

                    // Get the registry value.
                    string value = key == null ? "" : key.GetValue("Format") == null ? "" : key.GetValue("Format").ToString();

                    if (value != null)
                    {
                        if (string.Equals(value, "CSVDelimited", StringComparison.InvariantCultureIgnoreCase))
                            jetTextDelimiter = ",";
                        else if (string.Equals(value, "TabDelimited", StringComparison.InvariantCultureIgnoreCase))
                            jetTextDelimiter = "\t";
                        else if (value.Length > 10)
                            jetTextDelimiter = value.Substring(10, 1);
                    }
                    else
                        jetTextDelimiter = ",";
                }
                catch (Exception ex)
                {
                    jetTextDelimiter = ",";
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "JetTextDelimiter", ex.Message);
                }
                finally
                {
                    if (key != null)
                    {
                        key.Close();
                        key = null;
                    }
                }
                return jetTextDelimiter;
            }
        }
        #endregion

        public void Save()
        {
            _productSettingsSet.AcceptChanges();

            // Directory creation is outside the try, so a failure here propagates to the caller,
            // while write errors are only logged.
            if (!System.IO.Directory.Exists(TaskManagerBase.ConfigFolderPath))
                System.IO.Directory.CreateDirectory(TaskManagerBase.ConfigFolderPath);

            XmlTextWriter tempXmlWriter = null;

            try
            {
                // Written as UTF-16 (Encoding.Unicode). The writer is flushed and closed in
                // finally, even after a failed write.
                tempXmlWriter = new XmlTextWriter(TaskManagerBase.ConfigFolderPath + @"\ProductSettings.XML", Encoding.Unicode);
                _productSettingsSet.WriteXml(tempXmlWriter);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "Save", ex.Message);
            }
            finally
            {
                if (tempXmlWriter != null)
                {
                    tempXmlWriter.Flush();
                    tempXmlWriter.Close();
                    tempXmlWriter = null;
                }
            }
        }
    }
}
