// What the runner's metadata steps ask of a target library's field beyond ListField.Runner.cs (missing from the first
// commit), written from those callers: the managed-metadata mode and the creation of missing terms (TaskRunner.TaxonomyAndContentType
// SetMetadataValueForTaxonomy, CreateUnavailableTermUsingRom), the choice check (TaskRunner.FieldValueAssignment UpdateChoiceFields),
// an external-data (BusinessData) field's entity, display and identifier columns, related columns and the lookup of
// its entity instances (TaskRunner.TaxonomyAndContentType Resolve, TaskRunner.FieldsAndBusinessData SetMetadataValueForBDC), and the local cache of a lookup
// field over a large list (TaskRunner.FieldsAndBusinessData ValidateFieldsForLocalCaching, PerformLocalCaching), through SharePoint's
// client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Web;
using System.Xml.Linq;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.MetadataModel.Collections;
using SP = Microsoft.SharePoint.Client;
using Taxonomy = Microsoft.SharePoint.Client.Taxonomy;

namespace Pelvera.SharePoint.Lists
{
    public partial class ListField
    {
        /// <summary>The mode SetMetadataValueForTaxonomy sets a managed-metadata field's value in: one term
        /// ("PSTaxonomy_MultiValue": a value with ';' is refused), all the terms of a ';'-separated value
        /// ("PSTaxonomy_AllValues"), or none for other fields.</summary>
        public string GetTaxonomyMode()
        {
            if (TaxonomyField == null)
                return string.Empty;
            return string.Equals(_field.TypeAsString, "TaxonomyFieldTypeMulti", StringComparison.OrdinalIgnoreCase) ? "PSTaxonomy_AllValues" : "PSTaxonomy_MultiValue";
        }

        /// <summary>Creates the '|'-separated term path <paramref name="termsPath"/> in the field's term set under the
        /// term <paramref name="parentTermId"/> (the empty Guid: the term set itself); levels that are there are taken as
        /// they are. Returns the last term of the path, or null for a field without a term set.</summary>
        public TermStore.Term CreateTerms(string parentTermId, string parentTermName, string termsPath)
        {
            Taxonomy.TermSet termSet = GetTermSet();
            if (termSet == null || string.IsNullOrEmpty(termsPath))
                return null;
            SP.ClientRuntimeContext context = _field.Context;
            Guid parentId;
            Taxonomy.TermSetItem parent = Guid.TryParse(parentTermId, out parentId) && parentId != Guid.Empty ? termSet.GetTerm(parentId) : termSet;
            int lcid = _parentList != null && _parentList.Web != null ? _parentList.Web.LcidOfWeb : 1033;
            Taxonomy.Term term = null;
            foreach (string name in termsPath.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries).Select(n => n.Trim()))
            {
                Taxonomy.TermCollection children = parent.Terms;
                context.Load(children);
                context.ExecuteQuery();
                term = children.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase));
                if (term == null)
                {
                    term = parent.CreateTerm(name, lcid, Guid.NewGuid());
                    termSet.TermStore.CommitAll();
                    context.ExecuteQuery();
                }
                parent = term;
            }
            if (term == null)
                return null;
            context.Load(term);
            context.ExecuteQuery();
            return new TermStore.Term(term.Name, term.Id.ToString(), term.PathOfTerm);
        }

        /// <summary>Whether <paramref name="value"/> is one of <paramref name="choices"/> (or blank, which adds no
        /// choice); <paramref name="newValue"/> is the value to add when it is not.</summary>
        public static bool IsMatch(StringCollection choices, string value, ref string newValue)
        {
            newValue = value ?? string.Empty;
            if (string.IsNullOrWhiteSpace(value))
                return true;
            foreach (string choice in choices)
            {
                if (string.Equals(choice == null ? null : choice.Trim(), value.Trim(), StringComparison.OrdinalIgnoreCase))
                    return true;
            }
            return false;
        }

        #region External data (BusinessData) fields

        private string SchemaAttribute(string name)
        {
            XElement schema = XElement.Parse(_field.SchemaXml ?? "<Field />");
            return (string)schema.Attribute(name) ?? string.Empty;
        }

        /// <summary>The namespace of an external-data field's entity.</summary>
        public string GetEntityNamespace()
        {
            return SchemaAttribute("EntityNamespace");
        }

        public string GetEntityName()
        {
            return SchemaAttribute("EntityName");
        }

        public string GetSystemInstance()
        {
            return SchemaAttribute("SystemInstance");
        }

        /// <summary>The entity's column the field shows.</summary>
        public string GetBdcDisplayFieldName()
        {
            return SchemaAttribute("BdcField");
        }

        /// <summary>The hidden column that keeps the identifier of the entity instance the field points at.</summary>
        public string GetBdcFieldInternalName()
        {
            return SchemaAttribute("RelatedField");
        }

        /// <summary>The entity's further columns the field copies into the library's columns: the entity column's
        /// name (URL-encoded, as the schema keeps it) → the library column's internal name.</summary>
        public Dictionary<string, string> GetBdcRelatedFields()
        {
            var related = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string[] entityColumns = SchemaAttribute("SecondaryFieldBdcNames").Split(new[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
            string[] listColumns = SchemaAttribute("SecondaryFieldsWssStaticNames").Split(new[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < entityColumns.Length && i < listColumns.Length; i++)
            {
                if (!related.ContainsKey(entityColumns[i]))
                    related.Add(entityColumns[i], HttpUtility.UrlDecode(listColumns[i]));
            }
            return related;
        }

        private Entity GetEntity()
        {
            return ((SP.ClientContext)_field.Context).Web.GetEntity(GetEntityNamespace(), GetEntityName());
        }

        /// <summary>The instances of the field's entity whose column <paramref name="filter"/> holds
        /// <paramref name="queryValue"/>.</summary>
        public EntityInstanceCollection FindEntityInstances(string filter, string queryValue)
        {
            SP.ClientRuntimeContext context = _field.Context;
            Entity entity = GetEntity();
            LobSystemInstanceCollection instances = entity.GetLobSystem().GetLobSystemInstances();
            context.Load(instances);
            context.ExecuteQuery();
            string systemInstance = GetSystemInstance();
            LobSystemInstance instance = instances.FirstOrDefault(i => string.Equals(i.Name, systemInstance, StringComparison.OrdinalIgnoreCase)) ?? instances.FirstOrDefault();
            FilterCollection filters = entity.GetFilters(null);
            filters.SetFilterValue(filter, 0, queryValue);
            EntityInstanceCollection found = entity.FindFiltered(filters, null, instance);
            context.Load(found);
            context.ExecuteQuery();
            return found;
        }

        /// <summary>The identifier of the entity instance <paramref name="value"/> names ("column:value", or the value
        /// of the field's display column), which the field's hidden identifier column takes; empty when none matches.</summary>
        public string GetBdcCompiledValue(string value)
        {
            if (string.IsNullOrEmpty(value))
                return string.Empty;
            int colon = value.IndexOf(':');
            string filter = colon > 0 ? value.Substring(0, colon) : GetBdcDisplayFieldName();
            string queryValue = colon > 0 ? value.Substring(colon + 1) : value;
            string identifierField = IdentifierFieldName();
            foreach (Microsoft.BusinessData.Runtime.EntityInstance instance in FindEntityInstances(filter, queryValue))
            {
                object identifier = instance[identifierField];
                if (identifier != null)
                    return Convert.ToString(identifier, System.Globalization.CultureInfo.InvariantCulture);
            }
            return string.Empty;
        }

        /// <summary>The entity's identifier column: the schema's, else the entity's "Id".</summary>
        private string IdentifierFieldName()
        {
            string related = SchemaAttribute("RelatedFieldBDCField");
            return string.IsNullOrEmpty(related) ? "Id" : related;
        }

        #endregion

        #region Local cache of a lookup field over a large list

        /// <summary>The number of items above which the server refuses a query on a column without an index.</summary>
        private const int ListViewThreshold = 5000;

        private SP.List LookupTargetList()
        {
            var lookup = _field as SP.FieldLookup;
            Guid listId;
            if (lookup == null || !Guid.TryParse(lookup.LookupList, out listId))
                return null;
            SP.List list = ((SP.ClientContext)_field.Context).Web.Lists.GetById(listId);
            _field.Context.Load(list);
            _field.Context.ExecuteQuery();
            return list;
        }

        /// <summary>Whether the field is a lookup whose values must be read once into a local cache: its list holds
        /// more items than the server queries by a column without an index, and the column it shows has none.</summary>
        public bool GetNeedToPerfromLocalCaching()
        {
            SP.List list = LookupTargetList();
            if (list == null || list.ItemCount <= ListViewThreshold)
                return false;
            SP.Field shown = list.Fields.GetByInternalNameOrTitle(((SP.FieldLookup)_field).LookupField);
            _field.Context.Load(shown);
            _field.Context.ExecuteQuery();
            return !shown.Indexed;
        }

        /// <summary>Reads the lookup list's items once into {folder}\{field id}.xml (each item's ID and the value
        /// the field shows).</summary>
        public void PerformLocalCaching(string folder)
        {
            SP.List list = LookupTargetList();
            if (list == null)
                return;
            string shownField = ((SP.FieldLookup)_field).LookupField;
            SP.ListItemCollection items = list.GetItems(SP.CamlQuery.CreateAllItemsQuery());
            _field.Context.Load(items);
            _field.Context.ExecuteQuery();
            var cache = new XElement("Items", items.Select(item => new XElement("Item",
                new XAttribute("ID", item.Id), new XAttribute("Value", Convert.ToString(item[shownField]) ?? string.Empty))));
            Directory.CreateDirectory(folder);
            cache.Save(Path.Combine(folder, _field.Id.ToString() + ".xml"));
        }

        #endregion
    }
}
