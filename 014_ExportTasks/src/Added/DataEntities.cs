// The row contract of the export database (missing from the first commit): SqliteWriter reads rows into
// IDataEntity objects, and the records of App.Sharepoint.Export declare the same contract as DatabaseEntity.
using System.Data.Common;

namespace ExportTasks
{
    internal interface IDataEntity
    {
        void ReadEntity(DbDataReader reader);
    }

    internal interface DatabaseEntity : IDataEntity
    {
    }
}
