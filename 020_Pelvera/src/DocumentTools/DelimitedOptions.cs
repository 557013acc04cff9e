using System;
using System.Text;
using System.Data;
using System.IO;
using System.Xml;
using Microsoft.Win32;
using Pelvera.DocKIT;

namespace DocumentTools {
  /// <summary>
  /// Keeps product options in ProductSettings.XML under the settings folder, in a dataset with a
  /// single Options table.
  /// </summary>
  public class DelimitedOptions : SettingsBase {
    private DataSet dataSet;

    public DelimitedOptions() {
      //create the dataset from memory
      dataSet = new DataSet("ProductSettings");
      //add the fields we need to store
      dataTable = new DataTable("Options");
      dataTable.Columns.Add(new DataColumn("JetTextDelimiter", typeof(string), "", MappingType.Attribute));

      //add the tables to the dataset
      dataSet.Tables.Add(dataTable);

      // When the file is missing, the table starts empty and stays without rows until EnsureRow
      // adds one.
      if (File.Exists(AppStorage.SettingsFolder + "\\ProductSettings.XML") == true) {
        dataSet.ReadXml(AppStorage.SettingsFolder + "\\ProductSettings.XML");
      }
      // Marks the loaded rows as unchanged, so later edits count as the only pending changes.
      dataSet.AcceptChanges();
    }

    /// <summary>
    /// Read on every access from the Jet 4.0 text engine's Format registry value, not from the
    /// stored JetTextDelimiter column.
    /// </summary>
    public string JetTextDelimiter {
      get {
        string delimiter = ",";
        RegistryKey key = null;
        try {
          key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Jet\\4.0\\Engines\\Text");
          // A missing key or value throws a null reference here, and the catch falls back to a
          // comma.
          string format = key.GetValue("Format").ToString();

          if (string.Equals(format, "CSVDelimited", StringComparison.InvariantCultureIgnoreCase)) {
            delimiter = ",";
          }
          else if (string.Equals(format, "TabDelimited", StringComparison.InvariantCultureIgnoreCase)) {
            delimiter = "\t";
          }
          else if (format.Length > 10) {
            // Any other format longer than ten characters yields its eleventh character; for
            // "Delimited(;)" that is ';'. Shorter unknown formats keep the comma.
            delimiter = format.Substring(10, 1);
          }
        }
        catch (Exception ex) {
          delimiter = ",";
          Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "JetTextDelimiter", ex.Message);
        }
        finally {
          if (key != null) {
            key.Close();
            key = null;
          }
        }
        return delimiter;
      }
    }

    public void Save() {
      // Accepts pending edits before writing, so the file reflects the current values.
      dataSet.AcceptChanges();

      if (Directory.Exists(AppStorage.SettingsFolder) == false) {
        Directory.CreateDirectory(AppStorage.SettingsFolder);
      }

      if (Directory.Exists(AppStorage.DataFolder) == false) {
        Directory.CreateDirectory(AppStorage.DataFolder);
      }

      XmlTextWriter writer = null;
      try {
        // The file is written in UTF-16 (Encoding.Unicode) and replaces any existing file; write
        // errors are logged, not thrown.
        writer = new XmlTextWriter(AppStorage.SettingsFolder + "\\ProductSettings.XML", System.Text.Encoding.Unicode);
        dataSet.WriteXml(writer);
      }
      catch (Exception ex) {
        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "Save", ex.Message);
      }
      finally {
        if (writer != null) {
          writer.Flush();
          writer.Close();
          writer = null;
        }
      }
    }
  }

  /// <summary>
  /// Base for settings held in one row of dataTable, which the derived class must set before using
  /// the row helpers.
  /// </summary>
  public abstract class SettingsBase {
    protected DataRow dataRow = null;
    protected DataTable dataTable = null;
    protected string displayName = null;

    /// <summary>
    /// Makes sure a row exists by reusing the first table row or adding a new blank one.
    /// </summary>
    protected void EnsureRow() {
      if (HasRow) {
        return;
      }
      dataRow = dataTable.NewRow();
      dataTable.Rows.Add(dataRow);
    }

    /// <summary>
    /// Has the side effect of caching the first table row in dataRow the first time a row is found.
    /// </summary>
    protected bool HasRow {
      get {
        if (dataRow != null) {
          return true;
        }
        if (dataTable.Rows.Count > 0) {
          dataRow = dataTable.Rows[0];
        }
        return !(null == dataRow);
      }
    }
  }
}
