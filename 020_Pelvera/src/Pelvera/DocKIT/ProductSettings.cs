using System;
using System.Windows.Forms;
using System.Data;
using System.Xml;
using System.Text;
using System.IO;
using Pelvera.Windows.Management;

namespace Pelvera.DocKIT
{
	/// <summary>
	/// Summary description for ProductSettings.
	/// </summary>
	public class ProductSettings : Pelvera.DocKIT.SingleRowTable
	{
		/// <summary>
		/// Holds the "Options" table created in the constructor and saved to ProductSettings.XML in
		/// the config folder.
		/// </summary>
		DataSet _productSettingsSet;

		public ProductSettings()
		{
			// The Options table and its attribute column are declared before ReadXml, so the
			// file's rows are read into this table.
			this._productSettingsSet = new DataSet("ProductSettings");
			base.m_DataTable = new DataTable("Options");
			base.m_DataTable.Columns.Add(new DataColumn("JetTextDelimiter", typeof(string),"", MappingType.Attribute));
			this._productSettingsSet.Tables.Add(base.m_DataTable);
			if(File.Exists(TaskManager.ConfigFolderPath + "\\ProductSettings.XML"))
				this._productSettingsSet.ReadXml(TaskManager.ConfigFolderPath + "\\ProductSettings.XML");
			// Loaded rows are committed, so they count as unchanged until the next edit.
			this._productSettingsSet.AcceptChanges();
		}

		/// <summary>
		/// This property reads the same registry value as Product.JetTextDelimiter, not the
		/// JetTextDelimiter column of the Options table. Errors are logged under "Product".
		/// </summary>
		public string JetTextDelimiter
		{
			get
			{
				string delimeter = ",";
				Microsoft.Win32.RegistryKey rk = null;
				try
				{
					string registryPath = "SOFTWARE\\Microsoft\\Jet\\4.0\\Engines\\Text";
					rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(registryPath);
					string delimeterString = rk.GetValue("Format").ToString();
					if(string.Equals(delimeterString, "CSVDelimited", StringComparison.InvariantCultureIgnoreCase))
						delimeter = ",";
					else if(string.Equals(delimeterString, "TabDelimited", StringComparison.InvariantCultureIgnoreCase))
						delimeter = "\t";
					else if(delimeterString.Length > 10)
					{
						delimeter = delimeterString.Substring(10, 1);
					}
				}
				catch(Exception ex)
				{
					delimeter = ",";
					Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "JetTextDelimiter", ex.Message);
				}
				finally
				{
					if(rk != null)
					{
						rk.Close();
						rk = null;
					}
				}
				return delimeter;
			}
		}
		/// <summary>
		/// Changes are committed before writing. Write errors are logged, not thrown, and the
		/// writer is always flushed and closed.
		/// </summary>
		public void Save()
		{
			this._productSettingsSet.AcceptChanges();

			if(!Directory.Exists(TaskManager.ConfigFolderPath))
			{
				Directory.CreateDirectory(TaskManager.ConfigFolderPath);
			}
			XmlTextWriter xmlwriter = null;
			try
			{
				// The file is written as UTF-16 and replaces the earlier ProductSettings.XML.
				xmlwriter = new XmlTextWriter(TaskManager.ConfigFolderPath + "\\ProductSettings.XML",Encoding.Unicode);
				this._productSettingsSet.WriteXml(xmlwriter);
			}
			catch(Exception ex)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "Save", ex.Message);
			}
			finally
			{
				if(xmlwriter != null)
				{
					xmlwriter.Flush();
					xmlwriter.Close();
					xmlwriter = null;
				}
			}
		}
	}
}
