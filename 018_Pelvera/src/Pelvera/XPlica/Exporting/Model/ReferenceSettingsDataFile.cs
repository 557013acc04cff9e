/*
 * Keeps a one-table DataSet of entries keyed by a source list URL, each holding a numeric id, a
 * reference string and an int item type, and stores it as XML at FileName. The constructor builds
 * the schema, and only when the task type equals br.tc() does the URL column become the primary
 * key. Add and Remove look rows up with Rows.Find, which throws MissingPrimaryKeyException without
 * that key. Read loads the file at most once per instance, and Save writes only for that same task
 * type, so FileName must be set before either is called.
 */
using System;
using System.Text;
using System.Data;
using System.Xml;
using System.IO;
using System.Windows.Forms;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.Model
{
    public class ReferenceSettingsDataFile
    {
        string _fileName;
        string _taskType = null;
        DataTable _dataTable = null;
        DataSet _dataSet = null;
        /// <summary>
        /// Becomes true only after a file is actually loaded, so a missing file lets a later Read
        /// try again.
        /// </summary>
        bool _isDataRead;

        internal ReferenceSettingsDataFile(String taskType)
        {
            _taskType = taskType;
            _isDataRead = false;

            _dataSet = new DataSet(br.vs());
            _dataTable = new DataTable(br.vt());

            // Column order is id, URL, reference, item type; the last three map to XML attributes.
            _dataTable.Columns.Add(new DataColumn(br.vo(), typeof(double), "", MappingType.Hidden));
            _dataTable.Columns.Add(new DataColumn(br.vp(), typeof(string), "", MappingType.Attribute));
            _dataTable.Columns.Add(new DataColumn(br.vq(), typeof(string), "", MappingType.Attribute));
            _dataTable.Columns.Add(new DataColumn(br.vr(), typeof(int), "", MappingType.Attribute));
            // Other task types get no primary key, so Add and Remove cannot be used on them.
            if (_taskType == br.tc())
            {
                _dataTable.Columns[br.vo()].AutoIncrement = true;// column Id is incremental
                _dataTable.PrimaryKey = new DataColumn[] { _dataTable.Columns[br.vp()] };
            }

            this._dataSet.Tables.Add(_dataTable);
        }

        /// <summary>
        /// Add only for the Reference Settings Table (both Import & Export)
        /// </summary>       
        /// <param name="sourceListURL"></param>
        /// <param name="sourceReference"></param>
        /// <param name="itemType"></param>
        public Boolean Add(String sourceListURL, String sourceReference, int itemType)
        {
            // A URL that is already present is not added again, and the method returns false.
            DataRow dr = _dataTable.Rows.Find(sourceListURL);
            //last Id Calculation
            double id = _dataTable.Rows.Count;
            if (id == 0)
            {
                id = 1;
            }
            else
            {
                DataRow lastDataRow = this._dataTable.Rows[this._dataTable.Rows.Count - 1];
                // A deleted row only keeps its Original version, and reading Default from it would
                // throw DeletedRowInaccessibleException.
                if (lastDataRow.RowState == DataRowState.Deleted)
                {
                    id = Convert.ToDouble(lastDataRow[br.vo(), DataRowVersion.Original]) + 1;
                }
                else
                {
                    id = Convert.ToDouble(lastDataRow[br.vo(), DataRowVersion.Default]) + 1;
                }
            }
            //new out line Settings Entry
            if (dr == null)
            {
                dr = this._dataTable.NewRow();
                dr[br.vo()] = id;
                dr[br.vp()] = sourceListURL;
                dr[br.vq()] = sourceReference;
                dr[br.vr()] = itemType;
                _dataTable.Rows.Add(dr);
                return (true);
            }
            return (false);
        }

        /// <summary>
        /// Remove
        /// </summary>
        /// <param name="sourceListURL"></param>
        public void Remove(String sourceListURL)
        {
            // Delete only marks the row, which stays in Rows until changes are accepted; this is
            // why Add may meet a deleted last row.
            DataRow dr = _dataTable.Rows.Find(sourceListURL);
            if (dr != null)
                dr.Delete();
        }

        /// <summary>
        /// Clear
        /// </summary>
        public void Clear()
        {
            this._dataTable.Clear();
        }

        /// <summary>
        /// Read
        /// </summary>
        public Boolean Read()
        {
            // Whenever it returns, the result is true, even if no file was found; errors from
            // ReadXml propagate to the caller.
            if (_isDataRead)
            {
                return (true);
            }
            // load the file if it exists
            if (File.Exists(this._fileName))
            {
                //ID Content will be incremented 
                _dataTable.Columns[br.vo()].AutoIncrement = true;

                this._dataSet.ReadXml(this._fileName);
                // Fetches the table again so that _dataTable points at the one the DataSet holds
                // after loading.
                this._dataTable = this._dataSet.Tables[0];
                //ID Content will not be incremented after load a .xml file ex) Content.xml !!
                _dataTable.Columns[br.vo()].AutoIncrement = false;
                _isDataRead = true;
            }
            return (true);
        }

        /// <summary>
        /// Save
        /// </summary>
        public void Save()
        {
            try
            {
                // For other task types Save silently does nothing.
                if (_taskType != br.tc())
                {
                    return;
                }
                XmlTextWriter dataFileWriter = null;
                try
                {
                    // Overwrites any existing file and writes UTF-16 text.
                    dataFileWriter = new XmlTextWriter(this._fileName, Encoding.Unicode);
                    this._dataSet.WriteXml(dataFileWriter);
                }
                catch (Exception e)
                {
                    // Write errors are logged, not rethrown, so the caller cannot tell that saving
                    // failed.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(br.vm(), br.vn(), e.Message);
                }
                finally
                {
                    // Flush and Close run even after a failed write, so the file handle is
                    // released.
                    if (dataFileWriter != null)
                    {
                        dataFileWriter.Flush();
                        dataFileWriter.Close();
                        dataFileWriter = null;
                    }
                }
            }
            catch (Exception e)
            {
                // Catches failures from the finally block, such as Flush or Close, and logs them
                // under a different first argument.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ta(), br.vn(), e.Message);
            }
        }

        /// <summary>
        /// File Name
        /// </summary>
        public string FileName
        {
            get
            {
                return _fileName;
            }
            // If this is left unset, File.Exists(null) is false and Read loads nothing.
            set
            {
                _fileName = value;
            }
        }

        /// <summary>
        /// Content Table
        /// </summary>
        public DataTable ContentTable
        {
            get
            {
                return (this._dataTable);
            }
            // This replaces only the reference; the DataSet keeps its own table, so Save still
            // writes the DataSet's table, not the one assigned here.
            set
            {
                this._dataTable = value;
            }
        }
    }
}
