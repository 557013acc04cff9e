// The export database's row reads under the names the item and folder rules call them by (missing from the first
// commit): each reads the query's rows into records, as ReadEntities does, and gives their count.
using System;
using System.Data.SQLite;
using System.Threading.Tasks;

namespace ExportTasks
{
    internal sealed partial class SqliteWriter
    {
        internal Task<int> AddToDatasetExportRules<TEntity>(SQLiteCommand command, Action<TEntity> onEntity) where TEntity : class, IDataEntity, new() => ReadEntities(command, onEntity);

        internal Task<int> ReadRowsAsync<TEntity>(SQLiteCommand command, Action<TEntity> onEntity) where TEntity : class, IDataEntity, new() => ReadEntities(command, onEntity);
    }
}
