/*
 * Keeps a DataSet of function-mapping tables, one per column name, read from and written to
 * function.XML in a template folder under the config path. Only the templateName constructor
 * creates the DataSet, so every other member except PropertyTable needs that constructor.
 * LoadTable or CopyTable picks the current table, which PropertyTable exposes. Edits are then kept
 * with AcceptDataSet, rolled back with ClearTable, and written with Save.
 */
using System;
using System.Data;
using System.Xml;
using System.Text;
using System.IO;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.DocKIT
{
	/// <summary>
	/// Summary description for FunctionsMapping.
	/// </summary>
	public class FunctionsMapping
	{
		DataSet m_FunctionsDataset;
		DataTable m_ProfilesTable;
		/// <summary>
		/// This is either a table inside the DataSet or, after CopyTable, a detached copy.
		/// </summary>
		DataTable m_MappingTable;

		public FunctionsMapping(string templateName)
		{
			LoadProfiles(templateName);
		}

		public FunctionsMapping()
		{
		}

		~FunctionsMapping()
		{
			if(m_FunctionsDataset != null)
				m_FunctionsDataset.Dispose();
			m_FunctionsDataset = null;
		}

		public DataTable PropertyTable
		{
			get
			{
				return m_MappingTable;
			}
		}


		public DataSet FunctionDataSet()
		{
			return m_FunctionsDataset;
		}

		public void Save(string templateName)
		{
			try
			{
				// A failure here is only logged, and the file is still written.
				m_FunctionsDataset.AcceptChanges();
			}
			catch(Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMapping", "Save", ex.Message);
			}

			// The template subfolder is created here, along with any missing parent folders.
			if(!Directory.Exists(TaskManager.ConfigFolderPath + "\\ColumnMappingTemplates\\" + templateName))
			{
				Directory.CreateDirectory(TaskManager.ConfigFolderPath + "\\ColumnMappingTemplates\\" + templateName);
			}
					
			XmlTextWriter xmlwriter = null;
			try
			{
				// The file is written as UTF-16 and replaces any earlier function.XML.
				xmlwriter = new XmlTextWriter(TaskManager.ConfigFolderPath + "\\ColumnMappingTemplates\\" + templateName + "\\function.XML",Encoding.Unicode);
				m_FunctionsDataset.WriteXml(xmlwriter);
			}
			catch(Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMapping", "Save", ex.Message);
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

		/// <summary>
		/// An unknown name does nothing. PropertyTable can still hold a table that was removed.
		/// </summary>
		public void Delete(string columnName)
		{
			if(m_FunctionsDataset.Tables.Contains(columnName))
			{
				m_FunctionsDataset.Tables.Remove(columnName);
				m_FunctionsDataset.AcceptChanges();
			}
		}

		public bool IsTableExists(string columnName)
		{
			return m_FunctionsDataset.Tables.Contains(columnName);
		}

		private void LoadProfiles(string templateName)
		{
			// With no file the DataSet starts empty, and LoadTable creates tables on demand.
			m_FunctionsDataset = new DataSet("Profiles");
			if(File.Exists(TaskManager.ConfigFolderPath + "\\ColumnMappingTemplates\\" + templateName + "\\function.XML"))
			{
				m_FunctionsDataset.ReadXml(TaskManager.ConfigFolderPath + "\\ColumnMappingTemplates\\" + templateName + "\\function.XML");
			}
		}

		public void LoadTable(string columnName)
		{
			if(m_FunctionsDataset.Tables.Contains(columnName))
			{
				m_MappingTable = m_FunctionsDataset.Tables[columnName];
			}
			else
			{
				// Pending edits are committed first, so a later ClearTable cannot roll them back.
				m_FunctionsDataset.AcceptChanges();
				m_MappingTable = m_FunctionsDataset.Tables.Add(columnName);
				m_MappingTable.Columns.Add(new DataColumn("ID", typeof(int),"", MappingType.Attribute));
				m_MappingTable.Columns.Add(new DataColumn("Function Name", typeof(string),"", MappingType.Attribute));
				m_MappingTable.Columns.Add(new DataColumn("Parameter1", typeof(string),"", MappingType.Attribute));
			}
			// Tables read from older files that lack Parameter2 to Parameter5 gain those columns
			// here.
			if(!m_MappingTable.Columns.Contains("Parameter2"))
				m_MappingTable.Columns.Add(new DataColumn("Parameter2", typeof(string), "", MappingType.Attribute));

			if(!m_MappingTable.Columns.Contains("Parameter3"))
				m_MappingTable.Columns.Add(new DataColumn("Parameter3", typeof(string), "", MappingType.Attribute));

			if(!m_MappingTable.Columns.Contains("Parameter4"))
				m_MappingTable.Columns.Add(new DataColumn("Parameter4", typeof(string), "", MappingType.Attribute));

			if(!m_MappingTable.Columns.Contains("Parameter5"))
				m_MappingTable.Columns.Add(new DataColumn("Parameter5", typeof(string), "", MappingType.Attribute));

			// Setting ID as the key fails if the table already holds duplicate or null IDs.
			m_MappingTable.PrimaryKey = new DataColumn [] {m_MappingTable.Columns["ID"]};
			m_MappingTable.AcceptChanges();
		}

		public void CopyTable(string ExistingColumnName)
		{
			if(m_FunctionsDataset.Tables.Contains(ExistingColumnName))
			{
				// The copy is not part of the DataSet, so Save and Delete ignore it. Edits to it
				// leave the source table unchanged.
				m_MappingTable = m_FunctionsDataset.Tables[ExistingColumnName].Copy();
			}
		}

		public void ClearTable()
		{
			// Row edits are returned to the state of the last AcceptChanges, first in the current
			// table and then across the DataSet.
			m_MappingTable.RejectChanges();
			m_FunctionsDataset.RejectChanges();
		}

		public void AcceptDataSet()
		{
			m_FunctionsDataset.AcceptChanges();
		}

		public void ClearDataSet()
		{
			// Reset removes every table, but m_MappingTable still refers to its old table.
			m_FunctionsDataset.Reset();
		}
	}
}
