namespace Pelvera.Brivolix
{
    /// <summary>
    /// Node, table and log names of the permissions mapping file (PermissionsMapping); missing from the first
    /// commit. Each name is its own identifier.
    /// </summary>
    public static class Constants
    {
        public const string ColumnDestination = "ColumnDestination";
        public const string ColumnSource = "ColumnSource";
        public const string DatasetNameNode = "DatasetNameNode";
        public const string ExportingApp = "ExportingApp";
        public const string TableElementUserNode = "TableElementUserNode";
        public const string TablePermissionMapping = "TablePermissionMapping";
        public const string WriteToLogCategory = "WriteToLogCategory";
    }
}
