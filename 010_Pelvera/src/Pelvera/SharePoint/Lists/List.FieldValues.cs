// What the runner's metadata steps ask of the target library beyond List.cs (missing from the first commit), written
// from those callers: the folders' default column values (TaskRunner.FieldValueAssignment AssignMetadataValues and
// AssignExternalMetadataValues: a column a folder gives a default counts as filled), how many terms a label lookup
// returns (TaskRunner.TaxonomyAndContentType SetMetadataValueForTaxonomy) and how values reach the library (TaskRunner.FieldsAndBusinessData
// SetMetadataValueForBDC: GetApiMode), through SharePoint's client library (in this build the stand-in in
// stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using System.Xml.Linq;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class List
    {
        /// <summary>The file of the library's folders' default column values (column default value settings).</summary>
        private const string LocationBasedDefaultsFile = "/Forms/client_LocationBasedDefaults.html";

        /// <summary>The most terms a lookup of a label returns.</summary>
        private const int TermResultCollectionSize = 100;

        /// <summary>The library's folders' default column values, read once: folder server-relative URL → column
        /// internal name → value.</summary>
        private Dictionary<string, Dictionary<string, string>> _folderDefaults;

        public int GetTermResultCollectionSize()
        {
            return TermResultCollectionSize;
        }

        /// <summary>How the library's items are written: through the client object model, so values go as they stand
        /// (1 would be the RPC form of internal names).</summary>
        public int GetApiMode()
        {
            return (int)SPRequestManager.RequestProtocol.ClientObjectModel;
        }

        /// <summary>The default column values that apply in <paramref name="folder"/> (its own and those it inherits from
        /// the folders above it up to the library's root), by column internal name.</summary>
        public Dictionary<string, string> GetAllDefaultFoldersMetadataValue(RemoteFolder folder)
        {
            var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (folder == null)
                return values;
            if (_folderDefaults == null)
                _folderDefaults = ReadFolderDefaults();
            string folderUrl = folder.ServerRelativeUrl.TrimEnd('/');
            // The nearer folder's value wins: the defaults are applied from the library's root down.
            foreach (KeyValuePair<string, Dictionary<string, string>> defaults in _folderDefaults.OrderBy(d => d.Key.Length))
            {
                if (string.Equals(folderUrl, defaults.Key, StringComparison.OrdinalIgnoreCase)
                    || folderUrl.StartsWith(defaults.Key + "/", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (KeyValuePair<string, string> value in defaults.Value)
                        values[value.Key] = value.Value;
                }
            }
            return values;
        }

        private Dictionary<string, Dictionary<string, string>> ReadFolderDefaults()
        {
            var folders = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
            SP.File file = ClientContext.Web.GetFileByServerRelativeUrl(RootFolderServerRelativeUrl + LocationBasedDefaultsFile);
            SP.ClientResult<Stream> content = file.OpenBinaryStream();
            try
            {
                ClientContext.ExecuteQuery();
            }
            catch (SP.ServerException)
            {
                // No folder of the library gives default values.
                return folders;
            }
            XElement defaults = XElement.Load(content.Value);
            foreach (XElement location in defaults.Elements().Where(e => e.Name.LocalName == "a"))
            {
                string url = HttpUtility.UrlDecode((string)location.Attribute("href") ?? string.Empty).TrimEnd('/');
                Dictionary<string, string> values;
                if (!folders.TryGetValue(url, out values))
                    folders.Add(url, values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase));
                foreach (XElement value in location.Elements().Where(e => e.Name.LocalName == "DefaultValue"))
                    values[(string)value.Attribute("FieldName") ?? string.Empty] = value.Value;
            }
            return folders;
        }
    }
}
