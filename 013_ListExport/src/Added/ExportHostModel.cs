// Missing host helpers of the list exporter's task model (ExportHostModel): the client settings that the
// items file is written with, and the OLE DB connection string of a classic workbook.
using System;
using System.Globalization;
using System.IO;

namespace ExportHostModel
{
    public class ExportClient
    {
        /// <summary>The column separator of delimited files: the list separator of the current culture.</summary>
        public string __n7ad174279e48c03a8958ff8e()
        {
            return CultureInfo.CurrentCulture.TextInfo.ListSeparator;
        }
    }

    public static class ConnectionBuilder
    {
        /// <summary>
        /// Connection string of a workbook read through OLE DB; a sheet name without the trailing '$' gets it.
        /// </summary>
        public static string GetConnectionString(string fileName, ref string sheetName)
        {
            if (!string.IsNullOrEmpty(sheetName) && !sheetName.EndsWith("$", StringComparison.Ordinal))
            {
                sheetName = sheetName + "$";
            }
            string extension = Path.GetExtension(fileName).ToLowerInvariant();
            if (extension == ".xls")
            {
                return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + fileName + ";Extended Properties=\"Excel 8.0;HDR=Yes;IMEX=1\"";
            }
            return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + fileName + ";Extended Properties=\"Excel 12.0;HDR=Yes;IMEX=1\"";
        }
    }
}

namespace CryptoHelper
{
    /// <summary>Quoting of values inside DataTable filter expressions and messages.</summary>
    public static class FilterFormatter
    {
        /// <summary>The value as a quoted literal.</summary>
        public static string __n96f397fa6b31703baea07a75(string value)
        {
            return "'" + Escape(value) + "'";
        }

        public static string Escape(string value)
        {
            return (value ?? string.Empty).Replace("'", "''");
        }

        public static string Unescape(string value)
        {
            return (value ?? string.Empty).Replace("''", "'");
        }
    }
}
