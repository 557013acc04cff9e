// Part of the program's own remote object model as the list updater's UpdateRunner (023) calls it: the
// destination list, its folders and its items, with the members that the runner calls, over SharePoint's
// client library (CSOM; in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>The web that holds a remote list or folder.</summary>
    public partial class RemoteWeb
    {
        private readonly Web _web;

        public RemoteWeb(Web web)
        {
            _web = web;
        }

        /// <summary>The web's server-relative URL without a trailing slash ("" for a host root).</summary>
        public string GetRelativeUrl()
        {
            return (_web.ServerRelativeUrl ?? string.Empty).TrimEnd('/');
        }
    }

    /// <summary>The destination list of an update task.</summary>
    public partial class RemoteList : IDisposable
    {
        private ClientContext _context;
        private List _list;

        /// <summary>Opens the list at listUrl (relative to the site siteUrl, or server-relative) with the credential.</summary>
        public static RemoteList Open(string siteUrl, string listUrl, ICredentials credential)
        {
            ClientContext context = new ClientContext(siteUrl);
            if (credential != null)
                context.Credentials = credential;
            string webUrl = context.Web.ServerRelativeUrl.TrimEnd('/');
            string url = listUrl.Trim().TrimEnd('/');
            if (!url.StartsWith("/"))
                url = webUrl + "/" + url;
            List list = context.Web.GetList(url);
            // Reading the title fails when no list stands at that URL.
            string title = list.Title;
            if (title == null)
                throw new InvalidOperationException(url);
            return new RemoteList(context, list);
        }

        internal RemoteList(ClientContext context, List list)
        {
            _context = context;
            _list = list;
        }

        internal ClientContext Context
        {
            get { return _context; }
        }

        internal List List
        {
            get { return _list; }
        }

        public string GetServerRelativeUrl()
        {
            return _list.RootFolder.ServerRelativeUrl.TrimEnd('/');
        }

        public bool EnableAttachments()
        {
            return _list.EnableAttachments;
        }

        /// <summary>Whether values that a choice field or term set lacks are added to it (the task's fill-in setting).</summary>
        public void SetButtonSettings(FillInFieldAppendType fillInFieldAppend)
        {
            FillInFieldAppend = fillInFieldAppend;
        }

        internal FillInFieldAppendType FillInFieldAppend { get; private set; } = FillInFieldAppendType.UseSharePointDefault;

        /// <summary>A new value is added to the field when the task says so, or, by SharePoint's default, when the field allows fill-in values.</summary>
        internal bool AddsNewValues(bool fieldAllowsFillIn)
        {
            switch (FillInFieldAppend)
            {
                case FillInFieldAppendType.AlwaysAddNewValues:
                    return true;
                case FillInFieldAppendType.DoNotAddNewValues:
                    return false;
                default:
                    return fieldAllowsFillIn;
            }
        }

        public RemoteFolder GetRootFolder()
        {
            return new RemoteFolder(this, GetServerRelativeUrl());
        }

        /// <summary>The folder at the server-relative (or list-relative) path, whether or not it exists.</summary>
        public RemoteFolder GetFolder(string folderPath)
        {
            string path = (folderPath ?? string.Empty).Trim().TrimEnd('/');
            string root = GetServerRelativeUrl();
            // A path below the list's web ("/Lists/Tasks/A", as RemoteFolder.RelativeUrl gives it) gets the
            // web's URL in front; any other path is taken as relative to the list.
            string web = new RemoteWeb(_context.Web).GetRelativeUrl();
            string listBelowWeb = root.Substring(web.Length);
            if (path.Length == 0)
                path = root;
            else if (path.StartsWith(root, StringComparison.OrdinalIgnoreCase))
            {
            }
            else if (web.Length > 0 && (string.Equals(path, listBelowWeb, StringComparison.OrdinalIgnoreCase) || path.StartsWith(listBelowWeb + "/", StringComparison.OrdinalIgnoreCase)))
                path = web + path;
            else
                path = root + "/" + path.TrimStart('/');
            return new RemoteFolder(this, path);
        }

        /// <summary>The folder at the path; oType is Folder when it exists, else None.</summary>
        public RemoteFolder GetFolder(string folderPath, ref RemoteObjectType oType)
        {
            RemoteFolder folder = GetFolder(folderPath);
            oType = folder.ExistsInDestination() ? RemoteObjectType.Folder : RemoteObjectType.None;
            return folder;
        }

        internal IEnumerable<ListItem> GetItemsIn(string folderUrl, bool recursive)
        {
            CamlQuery query = CamlQuery.CreateAllItemsQuery();
            if (recursive)
                query.ViewXml = "<View Scope=\"RecursiveAll\"></View>";
            query.FolderServerRelativeUrl = folderUrl;
            ListItemCollection items = _list.GetItems(query);
            _context.Load(items);
            _context.ExecuteQuery();
            return items.ToList();
        }

        public void Dispose()
        {
            if (_context != null)
            {
                _context.Dispose();
                _context = null;
            }
        }
    }

    /// <summary>A folder of the destination list (the list's root folder included).</summary>
    public partial class RemoteFolder : IDisposable
    {
        private readonly RemoteList _list;
        private readonly string _url;
        private bool? _exists;

        internal RemoteFolder(RemoteList list, string serverRelativeUrl)
        {
            _list = list;
            _url = serverRelativeUrl;
            Metadata = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>The field values that SetMetadata writes to the folder's list item.</summary>
        public Dictionary<string, string> Metadata { get; private set; }

        /// <summary>The folder's path below the list's web, e.g. "/Lists/Tasks/A".</summary>
        public string RelativeUrl
        {
            get
            {
                string web = GetParentWeb().GetRelativeUrl();
                return _url.StartsWith(web, StringComparison.OrdinalIgnoreCase) ? _url.Substring(web.Length) : _url;
            }
        }

        public string GetServerRelativeUrl()
        {
            return _url;
        }

        public RemoteWeb GetParentWeb()
        {
            return new RemoteWeb(_list.Context.Web);
        }

        public bool ExistsInDestination()
        {
            if (!_exists.HasValue)
                _exists = _list.Context.Web.GetFolderByServerRelativeUrl(_url).Exists;
            return _exists.Value;
        }

        /// <summary>Forgets the cached existence so that the next check asks the server again.</summary>
        public void ResetStatus()
        {
            _exists = null;
        }

        /// <summary>Creates the folder in its parent folder; dirParam is the folder item's content kind.</summary>
        public bool CreateInDestination(string dirParam)
        {
            int cut = _url.LastIndexOf('/');
            Folder parent = _list.Context.Web.GetFolderByServerRelativeUrl(_url.Substring(0, cut));
            parent.Folders.Add(_url.Substring(cut + 1));
            _list.Context.ExecuteQuery();
            _exists = true;
            return true;
        }

        /// <summary>A new item in this folder, not yet in the list: SetMetadata creates it.</summary>
        public RemoteItem GetFolderItem()
        {
            return new RemoteItem(_list, _url);
        }

        /// <summary>
        /// The folder's own list item. The list's root folder has none: for it, a new item in the root
        /// folder, which SetMetadata creates.
        /// </summary>
        private RemoteItem GetOwnItem()
        {
            if (string.Equals(_url, _list.GetServerRelativeUrl(), StringComparison.OrdinalIgnoreCase))
                return new RemoteItem(_list, _url);
            ListItem item = _list.GetItemsIn(_url.Substring(0, _url.LastIndexOf('/')), false)
                .FirstOrDefault(i => string.Equals((string)i["FileRef"], _url, StringComparison.OrdinalIgnoreCase));
            return item == null ? new RemoteItem(_list, _url) : new RemoteItem(_list, item);
        }

        /// <summary>
        /// The item in this folder (or below, for a recursive scope) whose ID, file name or title is
        /// the parameter; objType is File for an item or file, Folder for a folder, else left as it is.
        /// </summary>
        public object GetItem(string parameter, ref RemoteObjectType objType, SPViewScope scope)
        {
            string value = (parameter ?? string.Empty).Trim();
            if (value.Length == 0)
                return null;
            bool recursive = scope == SPViewScope.Recursive || scope == SPViewScope.RecursiveAll;
            int id;
            bool isId = int.TryParse(value, out id);
            foreach (ListItem item in _list.GetItemsIn(_url, recursive))
            {
                if ((isId && item.Id == id)
                    || string.Equals(Convert.ToString(item["FileLeafRef"]), value, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(Convert.ToString(item["Title"]), value, StringComparison.OrdinalIgnoreCase))
                {
                    if (item.FileSystemObjectType == FileSystemObjectType.Folder)
                    {
                        objType = RemoteObjectType.Folder;
                        return new RemoteFolder(_list, (string)item["FileRef"]);
                    }
                    objType = RemoteObjectType.File;
                    return new RemoteItem(_list, item);
                }
            }
            return null;
        }

        /// <summary>Writes Metadata to the folder's list item; false with the message when that fails.</summary>
        public bool SetMetadata(ref string exceptionMessage)
        {
            RemoteItem item = GetOwnItem();
            if (item == null)
                return true;
            foreach (KeyValuePair<string, string> value in Metadata)
                item.Metadata[value.Key] = value.Value;
            return item.SetMetadata(ref exceptionMessage);
        }

        public bool Delete()
        {
            _list.Context.Web.GetFolderByServerRelativeUrl(_url).DeleteObject();
            _list.Context.ExecuteQuery();
            _exists = false;
            return true;
        }

        /// <summary>The items and files directly in this folder.</summary>
        public IList<RemoteItem> GetItems()
        {
            return _list.GetItemsIn(_url, false).Where(i => i.FileSystemObjectType != FileSystemObjectType.Folder)
                .Select(i => new RemoteItem(_list, i)).ToList();
        }

        /// <summary>The folders directly in this folder.</summary>
        public IList<RemoteFolder> GetSubFolders()
        {
            return _list.GetItemsIn(_url, false).Where(i => i.FileSystemObjectType == FileSystemObjectType.Folder)
                .Select(i => new RemoteFolder(_list, (string)i["FileRef"])).ToList();
        }

        public void Dispose()
        {
        }
    }

    /// <summary>An item or file of the destination list.</summary>
    public partial class RemoteItem : IDisposable
    {
        private readonly RemoteList _list;
        private ListItem _item;
        private readonly string _newItemFolderUrl;
        private bool? _exists;

        internal RemoteItem(RemoteList list, ListItem item)
        {
            _list = list;
            _item = item;
            Metadata = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>A new item in the folder, not yet in the list: SetMetadata creates it.</summary>
        internal RemoteItem(RemoteList list, string folderUrl)
            : this(list, (ListItem)null)
        {
            _newItemFolderUrl = folderUrl;
        }

        /// <summary>The field values (by internal name or title) that SetMetadata writes.</summary>
        public Dictionary<string, string> Metadata { get; private set; }

        public int Id
        {
            get { return _item == null ? 0 : _item.Id; }
        }

        public string GetServerRelativeUrl()
        {
            return _item == null ? _newItemFolderUrl : Convert.ToString(_item["FileRef"]);
        }

        public bool ExistsInDestination()
        {
            if (_item == null)
                return false;
            if (!_exists.HasValue)
                _exists = _list.List.GetItems(CamlQuery.CreateAllItemsQuery()).Any(i => i.Id == _item.Id);
            return _exists.Value;
        }

        public void ResetStatus()
        {
            _exists = null;
        }

        /// <summary>The ID of the item that the row was matched to.</summary>
        public int CorrespondingSrcItemId()
        {
            return Id;
        }

        public RemoteList GetParent()
        {
            return _list;
        }

        /// <summary>The item's field values by internal name (none for an item not yet in the list).</summary>
        public Dictionary<string, object> GetFieldValues()
        {
            return _item == null ? new Dictionary<string, object>() : _item.FieldValues;
        }

        public RemoteAttachmentCollection GetAttachmentCollection()
        {
            return new RemoteAttachmentCollection(_list, _item);
        }

        /// <summary>Writes Metadata to the item: each name is taken as an internal name, else as a field title.</summary>
        public bool SetMetadata(ref string exceptionMessage)
        {
            try
            {
                FieldCollection fields = _list.List.Fields;
                _list.Context.Load(fields);
                _list.Context.ExecuteQuery();
                foreach (KeyValuePair<string, string> value in Metadata)
                {
                    Field field = fields.FirstOrDefault(f => string.Equals(f.InternalName, value.Key, StringComparison.OrdinalIgnoreCase))
                        ?? fields.FirstOrDefault(f => string.Equals(f.Title, value.Key, StringComparison.OrdinalIgnoreCase));
                    if (field == null)
                    {
                        exceptionMessage = value.Key;
                        return false;
                    }
                    if (_item == null)
                        _item = _list.List.AddItem(new ListItemCreationInformation { FolderUrl = _newItemFolderUrl });
                    TaxonomyField taxonomyField = field as TaxonomyField;
                    if (taxonomyField != null && !string.IsNullOrEmpty(value.Value))
                    {
                        TaxonomyFieldValue term = ResolveTerm(taxonomyField, value.Value.Trim());
                        if (term == null)
                        {
                            exceptionMessage = value.Key + ": " + value.Value;
                            return false;
                        }
                        taxonomyField.SetFieldValueByValue(_item, term);
                        continue;
                    }
                    FieldMultiChoice choiceField = field as FieldMultiChoice;
                    if (choiceField != null && !string.IsNullOrEmpty(value.Value))
                        AddMissingChoices(choiceField, value.Value);
                    _item[field.InternalName] = value.Value;
                }
                _item.Update();
                _list.Context.ExecuteQuery();
                Metadata.Clear();
                return true;
            }
            catch (Exception ex)
            {
                exceptionMessage = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// The term of the field's term set whose label is the value. A label that the term set lacks is added
        /// as a new term where the task's fill-in setting (or an open term set) allows it, else null.
        /// </summary>
        private TaxonomyFieldValue ResolveTerm(TaxonomyField field, string label)
        {
            TermStore store = TaxonomySession.GetTaxonomySession(_list.Context).GetDefaultSiteCollectionTermStore();
            TermSet termSet = store.GetTermSet(field.TermSetId);
            TermCollection terms = termSet.GetTerms(new LabelMatchInformation(_list.Context) { TermLabel = label, StringMatchOption = StringMatchOption.ExactMatch, TrimUnavailable = true });
            _list.Context.Load(terms);
            _list.Context.ExecuteQuery();
            Term term = terms.FirstOrDefault();
            if (term == null)
            {
                if (!_list.AddsNewValues(field.Open))
                    return null;
                term = termSet.CreateTerm(label, 1033, Guid.NewGuid());
                _list.Context.ExecuteQuery();
            }
            return new TaxonomyFieldValue { Label = label, TermGuid = term.Id.ToString() };
        }

        /// <summary>Adds to the choice field the values (";#"-separated for several) that it lacks, where the task's fill-in setting allows it.</summary>
        private void AddMissingChoices(FieldMultiChoice field, string value)
        {
            List<string> choices = new List<string>(field.Choices ?? new string[0]);
            bool added = false;
            foreach (string part in value.Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries))
            {
                string choice = part.Trim();
                if (choice.Length > 0 && !choices.Contains(choice, StringComparer.OrdinalIgnoreCase) && _list.AddsNewValues(field.FillInChoice))
                {
                    choices.Add(choice);
                    added = true;
                }
            }
            if (added)
            {
                field.Choices = choices.ToArray();
                field.Update();
            }
        }

        /// <summary>
        /// Copies the content into the item's folder as a file of that name, replacing one of that name, and
        /// makes the file's list item this item; returns an error message, empty on success.
        /// </summary>
        public string UploadFile(string fileName, Stream content)
        {
            try
            {
                string folderUrl = _item == null ? _newItemFolderUrl : Convert.ToString(_item["FileDirRef"]);
                Folder folder = _list.Context.Web.GetFolderByServerRelativeUrl(folderUrl);
                Microsoft.SharePoint.Client.File file = folder.Files.Add(new FileCreationInformation { Url = fileName, ContentStream = content, Overwrite = true });
                ListItem item = file.ListItemAllFields;
                _list.Context.Load(item);
                _list.Context.ExecuteQuery();
                _item = item;
                _exists = null;
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        public bool Delete()
        {
            _item.DeleteObject();
            _list.Context.ExecuteQuery();
            _exists = false;
            return true;
        }

        public void Dispose()
        {
        }
    }

    /// <summary>The attachments of a list item.</summary>
    public partial class RemoteAttachmentCollection
    {
        private readonly RemoteList _list;
        private readonly ListItem _item;

        internal RemoteAttachmentCollection(RemoteList list, ListItem item)
        {
            _list = list;
            _item = item;
        }

        public ReadOnlyCollection<string> GetAttachments()
        {
            return new ReadOnlyCollection<string>(_item.AttachmentFiles.Select(a => a.FileName).ToList());
        }

        /// <summary>Adds the content as an attachment of that name; returns an error message, empty on success.</summary>
        public string Add(string fileName, Stream content)
        {
            try
            {
                _item.AttachmentFiles.Add(new AttachmentCreationInformation { FileName = fileName, ContentStream = content });
                _list.Context.ExecuteQuery();
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>Deletes the named attachment; returns an error message, empty on success.</summary>
        public string Delete(string fileName)
        {
            Attachment attachment = _item.AttachmentFiles.FirstOrDefault(a => string.Equals(a.FileName, fileName, StringComparison.OrdinalIgnoreCase));
            if (attachment == null)
                return fileName;
            attachment.DeleteObject();
            _list.Context.ExecuteQuery();
            return string.Empty;
        }
    }
}
