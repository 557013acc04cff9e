/*
 * Loads a table of feature records from a configuration file chosen by SharePoint version family,
 * and looks up feature display names in that table. The constructor picks the file path.
 * PrepareSiteFeature then fills the table from that file through the static FileInfoFetcher, and
 * only after that can TryGeFeatureDisplayname find rows; before it, the table is a new empty
 * DataTable. FeatureInfo is a separate plain holder for a feature id, a site flag and a dependency
 * list. Errors are written to the error log instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.IO;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using System.Data;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Common;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Holds the details of a feature.
    /// </summary>
    internal class  FeatureInfo
    {
        #region Public Properties        

        private string _Id=string.Empty;
        private bool _isSite;
        /// <summary>
        /// Null until a caller assigns a list; the class does not create one.
        /// </summary>
        private List<string> _dependencies;
        public bool IsSite {
            get { return _isSite; }
            set { _isSite = value; }
        }
        public List<string> Dependencies
        {
            get { return _dependencies; }
            set { _dependencies = value; }
        }
        public string Id
        {
            get { return _Id; }
            set { _Id = value; }
        }
        #endregion
 

    }

    /// <summary>
    /// Reader for read the Features  from the Datatable.
    /// </summary>
    internal class SPFeatureReader
    {
        private const int FirstVersionFamily = 1;
        private const int SecondVersionFamily = 2;
        private const int ThirdVersionFamily = 3;

        #region Private Proprties
        /// <summary>
        /// Stays null if the family is below 1, because no branch in SetFamilyInfo matches it.
        /// </summary>
        string _FeaturePath;
        private int _rowIndex;
        private DataTable _table;
        private SPVersionFamily SPFamilyInfo;
        private double RecordCount1;
        private int _recordCount;

        private DataTable Content
        {
            get { return _table; }
        }
        private DataColumnCollection Columns
        {
            get { return _table.Columns; }
        }
        private int RecordCount
        {
            get { return _recordCount; }
        }
        #endregion

        public SPFeatureReader(SPVersionFamily spFamily)
        {
            SetFamilyInfo(spFamily);
            _table = new DataTable();
        }

        #region Procedures
        /// <summary>
        /// Sets the feature file path for the given SharePoint version family.
        /// </summary>
        private void SetFamilyInfo(SPVersionFamily SPfamily)
        {
            try
            {
                // Families 1, 2 and 3 each map to their own file. Any value above 3, for example
                // 4, passes these checks and uses the latest file in the separate check below.
                if ((int)SPfamily == FirstVersionFamily)
                {
                    _FeaturePath = Path.Combine(TaskManager.ConfigFolderPath, Constants.FeaturesFileFamily1);
                }
                else if ((int)SPfamily == SecondVersionFamily)
                {
                    _FeaturePath = Path.Combine(TaskManager.ConfigFolderPath, Constants.FeaturesFileFamily2);
                }
                else if ((int)SPfamily == ThirdVersionFamily)
                {
                    _FeaturePath = Path.Combine(TaskManager.ConfigFolderPath, Constants.FeaturesFileFamily3);
                }
                if ((int)SPfamily > ThirdVersionFamily)
                {
                    _FeaturePath = Path.Combine(TaskManager.ConfigFolderPath, Constants.FeaturesFileLatest);
                }
            }
            catch (Exception excep)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.FeatureReaderLogTitle, Constants.SetFamilyInfoError, excep.Message, SPfamily);
            }
        }
        #endregion

        #region Public Procedure
        /// <summary>
        /// Loads all the features from the feature file into the table.
        /// </summary>
        public bool PrepareSiteFeature()
        {
            try
            {
                // Its return value is not examined. It is called to set up FileInfoFetcher's
                // shared state, which the count and page reads below depend on.
                FileInfoFetcher.IsValidMetadataTable(_FeaturePath, "", true);
                RecordCount1 = FileInfoFetcher.TotalReordCount;
                // Convert.ToInt32 on a double rounds to the nearest integer, with ties to even, so
                // 12.5 becomes 12.
                _recordCount = Convert.ToInt32(RecordCount1);
                // Nothing here assigns _rowIndex, so reading starts at row 0. The page size equals
                // the full record count, so the whole file comes back as one page.
                FileInfoFetcher.ReadMetadataFileAsPage(_rowIndex, _recordCount);
                _table = FileInfoFetcher.ExtractedMetadataTable();
            }
            catch (Exception excep)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.FeatureReaderLogTitle, Constants.PrepareSiteFeatureError, excep.Message);
            }
            // Returns true whether the load succeeded or failed; a failure only shows in the log
            // and in an unchanged table.
            return true;
        }

        /// <summary>
        /// Gets the display name of a feature, or the feature id when none is found.
        /// </summary>
        public string TryGeFeatureDisplayname(string FeatureId)
        {
            string displayName = string.Empty;
            try
            {
                // When the filter matches several rows, only the first is used.
                DataRow featureRow = _table.Select(string.Format(Constants.FeatureIdFilter, StringFormat.Quotes(FeatureId))).FirstOrDefault();
                if (featureRow != null && featureRow[Constants.FeatureDisplayNameColumn] != DBNull.Value)
                {
                    displayName = featureRow[Constants.FeatureDisplayNameColumn].ToString();
                }
            }
            catch (Exception excep)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.FeatureReaderLogTitle, Constants.FeatureDisplayNameError, excep.Message, displayName);
            }
            // Falls back to the id when no row matched, the column was DBNull or empty, or the
            // lookup threw. For example, an unknown id is returned unchanged.
            if (string.IsNullOrEmpty(displayName))
            {
                displayName = FeatureId;
            }
            return displayName;
        }
        #endregion

    }
}
