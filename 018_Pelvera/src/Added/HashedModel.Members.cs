// The hashed names TaskRunnerCore_CoUpU (content type, approval status and folder metadata steps) reads the run's list,
// its folders, files, items, fields, content types and web by, joined onto the one model (IXPlicaList over 032's
// SPList; 032's SPFolder, SPFile, SPListItem, SPField, SPContentType, SPWeb, SPVersion). Missing from the first commit:
// CoUpU was written over another version's hashed item model; the same names stand in RemoteObjectModel and in 013's and
// 014's model with these meanings (URL, ID, title, version, internal name, content type ID and name).
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting
{
    internal static class HashedModelMembers
    {
        extension(IXPlicaList list)
        {
            /// <summary>The list's content type of that name (null when the list has none by that name).</summary>
            public SPContentType __n1d8bd7d07fbeb69987a04b90(string name) => list.List.ContentTypes[name];

            /// <summary>Adds the (source) content type to the list; the text of what failed, else empty.</summary>
            public string __n21273521aa95c44c159546a3(SPContentType contentType, ref string rightName)
                => list.List.ContentTypes.AddRange(new List<SPContentType> { contentType }) ?? string.Empty;

            /// <summary>Reloads the list's content types on their next read (after one was added).</summary>
            public void __n0bbd361442aae25a93022d76() => list.List.ResetContentTypes();

            public System.Guid __n75d6f53eed260574c386292f() => list.GetId();
            public string BYp5WZ() => list.GetTitle();
            /// <summary>True where the list's items need approval (new items start as drafts).</summary>
            public bool __n1c5b1d8e326d96069b1abf1a() => list.IsContentApprovalEnabled();
        }

        extension(SPContentType contentType)
        {
            public string xRXJGZ => contentType.ID;
            public string __ne4a280d20f0fb19bff4121a7 => contentType.Name;
        }

        extension(__n9571a7e38acef1757c493517.__nd840af5e531319a76129f339 field)
        {
            /// <summary>The value as the field stores it and as its request text (032's SPField.GetCompiledValue); returns
            /// the warning text, else empty.</summary>
            public string BAdatZ(string value, ref string compiledValue, ref string compiledText, bool unused)
                => ((SPField)field).GetCompiledValue(value, ref compiledValue, ref compiledText);
        }

        extension(SPFolder folder)
        {
            public string __na125081a0ea7a5c88b26f709() => folder.AbsoluteUrl;
            public SPWeb __nd8854e557838932bfe799d76() => folder.ParentWeb;
            public int __n75d6f53eed260574c386292f() => folder.ID;
            public string __n0dbb4f2970696647f5a04bd4(string internalName, string text) => folder.SetMetadataValue(internalName, text);

            /// <summary>Saves the folder's metadata values.</summary>
            public bool D9k1V()
            {
                string errorMessage = string.Empty;
                return folder.UpdateMetadata(ref errorMessage);
            }
        }

        extension(SPFile file)
        {
            public string __n0dbb4f2970696647f5a04bd4(string internalName, string text) => file.SetMetadataValue(internalName, text);
        }

        extension(SPListItem item)
        {
            public string __n0dbb4f2970696647f5a04bd4(string internalName, string text) => item.SetMetadataValue(internalName, text);
        }

        extension(SPWeb web)
        {
            public string __na125081a0ea7a5c88b26f709() => web.Url;
            public SPVersion __nb51a80b70327edd44be69cbd() => web.Version;
        }

        extension(SPVersion version)
        {
            public SPVersionFamily __n1c94c7bc37d47bde89cffede() => version.Family;
        }
    }
}
