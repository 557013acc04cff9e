// What the runner's file steps do to a file of the target library beyond uploading it, missing from the first commit
// and written from their callers: the field values collected for the file read back and written to its list item
// (TaskRunner.FileImportProcess FileUpdateProcess, DropOffLibraryImportProcess), its version after the import, a video's embed code,
// source and video set (TaskRunner.FileImportProcess FileImportProcess, CaptureVideoSet), removing a routed file from the drop-off
// library, and the upload under the drop-off step's names (TaskRunner.FileOperations DropOffLibraryFileImportProcess), over
// SharePoint's client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class RemoteFile
    {
        /// <summary>The video content type's field that holds the player's embed code of a video kept elsewhere.</summary>
        private const string VideoEmbedCodeField = "VideoSetEmbedCode";

        /// <summary>The video content type's field that holds the address of a video kept elsewhere.</summary>
        private const string VideoSourceField = "VideoSetExternalLink";

        /// <summary>The embed code of a video that is not uploaded but played from elsewhere (the value staged for the
        /// file, else the one its list item holds); empty for any other file.</summary>
        public string GetVirualVideoEmbedCode()
        {
            return StagedOrItemValue(VideoEmbedCodeField);
        }

        /// <summary>The address a video that is played from elsewhere comes from (staged, else the item's).</summary>
        public string VirtualVideoSource => StagedOrItemValue(VideoSourceField);

        private string StagedOrItemValue(string fieldName)
        {
            string value;
            if (_stagedValues.TryGetValue(fieldName, out value))
                return value ?? string.Empty;
            if (!Exists)
                return string.Empty;
            SP.ListItem item = File.ListItemAllFields;
            ClientContext.Load(item);
            ClientContext.ExecuteQuery();
            object itemValue;
            return item.FieldValues.TryGetValue(fieldName, out itemValue) ? ToFieldText(itemValue) ?? string.Empty : string.Empty;
        }

        /// <summary>The server-relative URL of the file's video set: the folder beside it named as the file without its
        /// extension ("/Docs/clip.mp4": "/Docs/clip").</summary>
        public string VideoSetUrl
        {
            get
            {
                int dot = _serverRelativeUrl.LastIndexOf('.');
                return dot > _serverRelativeUrl.LastIndexOf('/') ? _serverRelativeUrl.Substring(0, dot) : _serverRelativeUrl;
            }
        }

        /// <summary>Whether the file has a video set in the library (an earlier import made it), whose version is taken
        /// before new content goes up.</summary>
        public bool HasVideoSetting()
        {
            return new RemoteFolder(List, VideoSetUrl).IsFolderAvailable();
        }

        /// <summary>Uploads a video, replacing the file, with the values staged for it; checked in unless kept checked
        /// out. The renditions of a video are made by the server after the upload.</summary>
        public bool UploadAndConvertFile(Stream content, bool keepCheckedOut)
        {
            return Upload(content, true, keepCheckedOut, string.Empty);
        }

        /// <summary>Writes the values staged for an uploaded video to its list item.</summary>
        public bool UpdateVideoListItem()
        {
            return RebuildItemFromCollectedData();
        }

        /// <summary>The file's field values that can be written back: those staged for it, over the values of its list
        /// item's editable fields, as text in the form the fields take (dates round-trip, lookups and users "id;#value",
        /// several choices ";#"-joined).</summary>
        public NameValueCollection GetDefaultMetadataList()
        {
            var values = new NameValueCollection(StringComparer.OrdinalIgnoreCase);
            if (Exists)
            {
                SP.ListItem item = File.ListItemAllFields;
                ClientContext.Load(item);
                ClientContext.ExecuteQuery();
                Dictionary<string, object> itemValues = item.FieldValues;
                if (List.Fields.Count > 0)
                {
                    foreach (SP.Field field in List.ClientList.Fields)
                    {
                        object value;
                        if (field.ReadOnlyField || field.Hidden || NotCopiedFields.Contains(field.InternalName)
                            || !itemValues.TryGetValue(field.InternalName, out value))
                            continue;
                        string text = ToFieldText(value);
                        if (text != null)
                            values[field.InternalName] = text;
                    }
                }
            }
            foreach (KeyValuePair<string, string> pair in _stagedValues)
                values[pair.Key] = pair.Value;
            return values;
        }

        /// <summary>The file's name and content type stay the target's own when values are copied onto it.</summary>
        private static readonly string[] NotCopiedFields = { "FileLeafRef", "ContentType", "ContentTypeId" };

        /// <summary>A field value as the text the field takes back; null for a value that has no such text (a managed
        /// metadata term).</summary>
        private static string ToFieldText(object value)
        {
            if (value == null)
                return null;
            if (value is string)
                return (string)value;
            if (value is DateTime)
                return ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
            var lookup = value as SP.FieldLookupValue;
            if (lookup != null)
                return lookup.LookupId.ToString(CultureInfo.InvariantCulture) + ";#" + lookup.LookupValue;
            var url = value as SP.FieldUrlValue;
            if (url != null)
                return url.Url + ", " + url.Description;
            if (value is SP.FieldLookupValue[])
                return string.Join(";#", ((SP.FieldLookupValue[])value).Select(v => v.LookupId.ToString(CultureInfo.InvariantCulture) + ";#" + v.LookupValue));
            if (value is string[])
                return string.Join(";#", (string[])value);
            if (value is bool || value is int || value is long || value is double || value is decimal)
                return Convert.ToString(value, CultureInfo.InvariantCulture);
            return null;
        }

        /// <summary>Writes the values staged for the file (SetMetaDataIgnore) to its list item, dates in their staged
        /// kind; false when the file is missing.</summary>
        public bool RebuildItemFromCollectedData()
        {
            if (!Exists)
                return false;
            if (_stagedValues.Count == 0)
                return true;
            WriteStagedValues(false, true);
            return true;
        }

        /// <summary>Gives the file the field values (a routed file takes the dropped file's) that its library has fields
        /// for: written now when the file is there, else with its upload.</summary>
        public bool UpdateListItem(NameValueCollection values)
        {
            var fieldNames = new HashSet<string>(List.Fields.Select(f => f.InternalName), StringComparer.OrdinalIgnoreCase);
            foreach (string key in values.AllKeys)
            {
                if (fieldNames.Contains(key))
                    SetMetaDataIgnore(key, values[key]);
            }
            return !Exists || RebuildItemFromCollectedData();
        }

        /// <summary>The file's version label after the import.</summary>
        public string GetVersionAvailable()
        {
            return GetVersion();
        }

        /// <summary>Removes a dropped file from the drop-off library once it stands in its final folder.</summary>
        public bool MoveOrDeleteFile()
        {
            return Delete();
        }

        /// <summary>Uploads a routed file's content (the drop-off step on a 2007 or 2010 server).</summary>
        /// <param name="errorMessage">Unused: a failure is thrown.</param>
        /// <param name="overwrite">Whether a file already there is replaced.</param>
        /// <param name="streamUploading">Whether the content is streamed rather than buffered (the client library
        /// sends it in one request either way).</param>
        public bool ImportDocumentLibraryFile(Stream content, string errorMessage, bool overwrite, bool streamUploading)
        {
            return Upload(content, overwrite, false, string.Empty);
        }

        /// <summary>Uploads a routed file's content (the drop-off step on a 2013 or later server), as UploadFile.</summary>
        public bool ImportDocumentLibraryFile(Stream content, bool keepCheckedOut, bool isModifiedByUpdate, bool overwrite, string errorMessage)
        {
            return Upload(content, overwrite, keepCheckedOut, string.Empty);
        }
    }
}
