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
        public string GetListDelimiter()
        {
            return CultureInfo.CurrentCulture.TextInfo.ListSeparator;
        }

        public string GetListSeparator()
        {
            return GetListDelimiter();
        }

        public string GetFieldSeparator()
        {
            return GetListDelimiter();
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
        public static string Quotes(string value)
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

        /// <summary>A value for a connection string: quoted where it holds a separator or quote.</summary>
        public static string Format(string value)
        {
            value = value ?? string.Empty;
            return value.IndexOfAny(new[] { ';', '\'', '"' }) >= 0 ? "\"" + value.Replace("\"", "\"\"") + "\"" : value;
        }

        public static string Decode(string value)
        {
            return Unescape(value);
        }

        /// <summary>A value for an XML attribute of a CAML fragment (a view field's name).</summary>
        public static string EncodeValue(string value)
        {
            return System.Security.SecurityElement.Escape(value ?? string.Empty);
        }

        /// <summary>True where the value starts with the prefix (a url that lies under another).</summary>
        public static bool StartsWithOrdinal(string value, string prefix)
        {
            return (value ?? string.Empty).StartsWith(prefix ?? string.Empty, System.StringComparison.Ordinal);
        }
    }
}

namespace ExportHostModel
{
    /// <summary>The product's settings folder and the checks of names the exporter writes to disk.</summary>
    public static class PathValidator
    {
        /// <summary>The list exporter's settings folder (beside its tasks), with a trailing separator.</summary>
        public static string GetSettingsPath()
        {
            return Path.GetDirectoryName(Pelvera.SPListX.TaskBase.TasksRoot) + Path.DirectorySeparatorChar;
        }

        public static string GetSettingsFolder()
        {
            return GetSettingsPath();
        }

        /// <summary>The folder the engine keeps its run tables (items, files, folders) in.</summary>
        public static string GetRunTablesFolder()
        {
            return GetSettingsPath();
        }

        /// <summary>True for a name that holds none of the characters a file name cannot hold.</summary>
        public static bool IsValid(string name)
        {
            return !string.IsNullOrEmpty(name) && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
        }
    }

    /// <summary>Saved sign-in profiles: the program's profile store (Pelvera.DMS.ProfileManagerBase).</summary>
    public static class CredentialProvider
    {
        public static System.Net.ICredentials GetCredentials(string profileName)
        {
            return Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(profileName);
        }

        public static System.Net.ICredentials GetCredential(string profileName)
        {
            return GetCredentials(profileName);
        }

        public static System.Net.ICredentials Decrypt(string profileName)
        {
            return GetCredentials(profileName);
        }
    }
}

namespace ExportHostModel
{
    /// <summary>What the host is told by an export engine (ListExporter declares it; the host calls none of it yet).</summary>
    public interface IExportCallbacks
    {
    }

    /// <summary>The export handler the engine ListExporter creates for its run (none of its members are called).</summary>
    public class ExportEventSource
    {
    }
}
