using System;
using System.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Pelvera.DMS;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Controller;
using static Pelvera.Dockit.Importing.ProcessManagement.TaskValidator;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Represents the locations marked as favorite, by the users.
    /// </summary>
    public class DockitFavorites
    {
        private DataTable m_DataTable;

        internal DockitFavorites()
        {
            // The path is the primary key, so adding the same location twice throws; each row gets
            // an automatic order index.
            m_DataTable = new DataTable(Res.COL_FAVORITE_LOCATION);

            m_DataTable.Columns.Add(new DataColumn(Res.COL_ORDER_INDEX, typeof(double), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_FAVORITE_SHORTCUT_PATH, typeof(string), "", MappingType.Attribute));

            m_DataTable.Columns[Res.COL_ORDER_INDEX].AutoIncrement = true;
            m_DataTable.PrimaryKey = new DataColumn[] { m_DataTable.Columns[Res.COL_FAVORITE_SHORTCUT_PATH] };
        }
        /// <summary>Gets a DataTable of locations marked as favorites.
        /// </summary>
        /// <returns>DataTable of the favorite locations.</returns>
        public DataTable FavoritesTable
        {
            get
            {
                return m_DataTable;
            }
        }
        /// <summary>Adds the specified location to Favorites.
        /// </summary>
        /// <param name="FavoritesLocations">The path of a location to add to Favorites.</param>
        public void Add(String FavoritesLocations)
        {
            DataRow row = m_DataTable.NewRow();

            row[Res.COL_FAVORITE_SHORTCUT_PATH] = FavoritesLocations;
            m_DataTable.Rows.Add(row);
        }
        /// <summary>Removes all marked Favorites.
        /// </summary>
        public void Clear()
        {
            m_DataTable.Clear();
        }
        /// <summary>Gets the collection of Favorite paths.
        /// </summary>
        /// <returns>A collection of Favorite paths.</returns>
        public ReadOnlyCollection<string> FavoritesLocation()
        {
            List<string> Favorites = new List<string>();

            // Favorites come back in row order; deleted rows are not expected because Clear
            // removes them outright.
            foreach (DataRow row in m_DataTable.Rows)
            {
                Favorites.Add(row[Res.COL_FAVORITE_SHORTCUT_PATH].ToString());
            }
            return Favorites.AsReadOnly();
        }
        /// <summary>Saves the collection of Favorite paths.
        /// </summary>
        public void Save()
        {
            // Only commits row states in memory; nothing is written to disk here.
            m_DataTable.AcceptChanges();
        }
    }
}
