// Missing helper of the list exporter's Access metadata writer (DatabaseFiles.AccessDatabase): creates an empty
// Access database through the ADOX catalog COM object, with the connection string the writer opens it with.
// Jet/ACE and COM are Windows-only: under Mono the catalog is not registered and creation fails (README).
using System;
using System.Reflection;

namespace DatabaseFiles
{
    internal static class AccessDatabase
    {
        /// <summary>Creates the database file; a failure is an ApplicationException around its cause.</summary>
        internal static void Create(string fileName)
        {
            try
            {
                Type catalogType = Type.GetTypeFromProgID("ADOX.Catalog");
                if (catalogType == null) throw new NotSupportedException("ADOX.Catalog");
                object catalog = Activator.CreateInstance(catalogType);
                string connection = ListExport.StringTable.ConnectionStringPrefix() + CryptoHelper.FilterFormatter.Format(fileName);
                catalogType.InvokeMember("Create", BindingFlags.InvokeMethod, null, catalog, new object[] { connection });
            }
            catch (Exception ex)
            {
                throw new ApplicationException(fileName, ex is TargetInvocationException && ex.InnerException != null ? ex.InnerException : ex);
            }
        }
    }
}
