/*
 * Finds the rows of a metadata DataTable whose PATH column equals a source path, trying the path
 * as given, then its UNC form, then each mapped drive path, and stops at the first form that
 * matches.
 */
using System;
using System.Data;
using Pelvera.Windows.Application.Text;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public class Validator
    {
        private TaskSettings m_tasksettings;
        private TaskRunner _taskrunner;
        public Validator(TaskSettings m_tasksettings)
        {
            this.m_tasksettings = m_tasksettings;
        }
        public DataRow[] GetMetadataRows(string absoluteSourcePath,DataTable _metadataTable)
        {
            // Stays null if the table is null or the first Select throws; an empty array means no
            // form of the path matched.
            DataRow[] _metadataRows = null;
          
            // A new TaskRunner is built from the stored settings on every call and kept in
            // _taskrunner.
            _taskrunner = new TaskRunner(m_tasksettings);
            try
            {

                if (_metadataTable != null)
                {
                    _metadataRows = _metadataTable.Select(string.Format("PATH = {0}", StringFormat.Quotes(absoluteSourcePath)));

                    if (_metadataRows != null && _metadataRows.Length == 0)
                    {

                        string _unc = _taskrunner.GetUncRemotePathForDrive(absoluteSourcePath);

                        if (!string.IsNullOrEmpty(_unc))
                        {
                            _metadataRows = _metadataTable.Select(string.Format("PATH = {0}", StringFormat.Quotes(_unc)));
                        }
                        if (_metadataRows != null && _metadataRows.Length == 0)
                        {
                            // Reached when neither the path nor its UNC form matched; the drive
                            // lookup is given the original path, and if no drive path matches, the
                            // last empty result is returned.
                            string[] _drivePaths = _taskrunner.GetMappedDrivePathsForUncRemotePath(absoluteSourcePath);
                            foreach (string _drive in _drivePaths)
                            {
                                _metadataRows = _metadataTable.Select(string.Format("PATH = {0}", StringFormat.Quotes(_drive)));
                                if (_metadataRows != null && _metadataRows.Length != 0)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
            }
// ReSharper disable EmptyGeneralCatchClause
            catch (Exception)
// ReSharper restore EmptyGeneralCatchClause
            {
            }
            return _metadataRows;


        }
      
    }

}
