// Stand-in for the Business Data Catalog that the services call: SharePoint 2007's
// Microsoft.Office.Server.ApplicationRegistry and SharePoint 2010's Microsoft.BusinessData / Microsoft.SharePoint.BusinessData.
// The catalog is an engine of the SharePoint server with its external systems; this stand-in holds no external systems
// (empty dictionaries), so lookups find nothing. EntityInstanceIdEncoder turns identifier values into a text key and back.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Microsoft.SharePoint;
using System.Text;

namespace Microsoft.Office.Server.ApplicationRegistry.Infrastructure
{
    /// <summary>Encodes identifier values as "__bk" followed by, for each value, its length and its UTF-16 code units in hex.</summary>
    public static class EntityInstanceIdEncoder
    {
        public static string EncodeEntityInstanceId(object[] identifierValues)
        {
            var sb = new StringBuilder("__bk");
            foreach (var v in identifierValues ?? new object[0])
            {
                var s = Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
                sb.Append(s.Length.ToString("x4"));
                foreach (var c in s) sb.Append(((int)c).ToString("x4"));
            }
            return sb.ToString();
        }

        public static object[] DecodeEntityInstanceId(string encodedId)
        {
            if (encodedId == null || !encodedId.StartsWith("__bk", StringComparison.Ordinal)) throw new ArgumentException("The identifier is not an encoded entity instance id.");
            var result = new List<object>();
            int i = 4;
            while (i + 4 <= encodedId.Length)
            {
                int len = int.Parse(encodedId.Substring(i, 4), NumberStyles.HexNumber); i += 4;
                var sb = new StringBuilder();
                for (int k = 0; k < len; k++, i += 4) sb.Append((char)int.Parse(encodedId.Substring(i, 4), NumberStyles.HexNumber));
                result.Add(sb.ToString());
            }
            return result.ToArray();
        }
    }
}

namespace Microsoft.Office.Server.ApplicationRegistry.MetadataModel
{
    using Microsoft.Office.Server.ApplicationRegistry.Runtime;

    public static class ApplicationRegistry
    {
        public static NamedLobSystemInstanceDictionary GetLobSystemInstances() { return new NamedLobSystemInstanceDictionary(); }
    }

    public class NamedLobSystemInstanceDictionary : Dictionary<string, LobSystemInstance> { }
    public class NamedEntityDictionary : Dictionary<string, Entity> { }

    public class LobSystemInstance
    {
        public string Name { get; set; }
        public NamedEntityDictionary GetEntities() { return new NamedEntityDictionary(); }
    }

    public enum IdentifierType { String, Int32, Guid }

    public class Identifier
    {
        public string Name { get; set; }
        public IdentifierType IdentifierType { get; set; }
    }

    public class IdentifierCollection : List<Identifier> { }

    public class Field { public string Name { get; set; } }
    public class FieldCollection : List<Field> { }
    public class View { public FieldCollection Fields { get { return new FieldCollection(); } } }

    public class Entity
    {
        public string Name { get; set; }
        public FilterCollection GetFinderFilters() { return new FilterCollection(); }
        public IEntityInstance FindSpecific(object[] identifierValues, LobSystemInstance lobSystemInstance) { return null; }
        public View GetSpecificFinderView() { return new View(); }
        public IdentifierCollection GetIdentifiers() { return new IdentifierCollection(); }
        public int GetIdentifierCount() { return 0; }
    }
}

namespace Microsoft.Office.Server.ApplicationRegistry.Runtime
{
    using Microsoft.Office.Server.ApplicationRegistry.MetadataModel;

    public abstract class FilterBase { public string Name { get; set; } }
    public class FilterCollection : List<FilterBase> { }

    public interface IEntityInstance
    {
        object this[string fieldName] { get; }
        Entity Entity { get; }
        object GetFormatted(Field field);
    }
}

namespace Microsoft.BusinessData.Infrastructure
{
    public static class EntityInstanceIdEncoder
    {
        public static string EncodeEntityInstanceId(object[] identifierValues) { return Microsoft.Office.Server.ApplicationRegistry.Infrastructure.EntityInstanceIdEncoder.EncodeEntityInstanceId(identifierValues); }
        public static object[] DecodeEntityInstanceId(string encodedId) { return Microsoft.Office.Server.ApplicationRegistry.Infrastructure.EntityInstanceIdEncoder.DecodeEntityInstanceId(encodedId); }
    }
}

namespace Microsoft.BusinessData.MetadataModel.Collections
{
    using Microsoft.BusinessData.MetadataModel;
    public interface INamedLobSystemDictionary : IDictionary<string, ILobSystem> { }
    public interface INamedLobSystemInstanceDictionary : IDictionary<string, ILobSystemInstance> { }
    public interface INamedEntityDictionary : IDictionary<string, IEntity> { }
    public interface INamedEntityDictionaryDictionary : IDictionary<string, INamedEntityDictionary> { }
    public interface IIdentifierCollection : IList<IIdentifier> { }
    public interface IEntityEnumerator : IEnumerable<IEntity> { }
    public interface INamedMethodInstanceDictionary : IDictionary<string, IMethodInstance> { }

    internal class NamedDictionary<T> : Dictionary<string, T>, INamedLobSystemDictionary, INamedLobSystemInstanceDictionary, INamedEntityDictionary, INamedEntityDictionaryDictionary, INamedMethodInstanceDictionary
    {
        ICollection<string> IDictionary<string, ILobSystem>.Keys { get { return new List<string>(); } }
        ICollection<ILobSystem> IDictionary<string, ILobSystem>.Values { get { return new List<ILobSystem>(); } }
        ILobSystem IDictionary<string, ILobSystem>.this[string key] { get { throw new KeyNotFoundException(key); } set { } }
        void IDictionary<string, ILobSystem>.Add(string key, ILobSystem value) { }
        bool IDictionary<string, ILobSystem>.TryGetValue(string key, out ILobSystem value) { value = null; return false; }
        void ICollection<KeyValuePair<string, ILobSystem>>.Add(KeyValuePair<string, ILobSystem> item) { }
        bool ICollection<KeyValuePair<string, ILobSystem>>.Contains(KeyValuePair<string, ILobSystem> item) { return false; }
        void ICollection<KeyValuePair<string, ILobSystem>>.CopyTo(KeyValuePair<string, ILobSystem>[] array, int arrayIndex) { }
        bool ICollection<KeyValuePair<string, ILobSystem>>.Remove(KeyValuePair<string, ILobSystem> item) { return false; }
        bool ICollection<KeyValuePair<string, ILobSystem>>.IsReadOnly { get { return true; } }
        IEnumerator<KeyValuePair<string, ILobSystem>> IEnumerable<KeyValuePair<string, ILobSystem>>.GetEnumerator() { return Enumerable.Empty<KeyValuePair<string, ILobSystem>>().GetEnumerator(); }

        ICollection<string> IDictionary<string, ILobSystemInstance>.Keys { get { return new List<string>(); } }
        ICollection<ILobSystemInstance> IDictionary<string, ILobSystemInstance>.Values { get { return new List<ILobSystemInstance>(); } }
        ILobSystemInstance IDictionary<string, ILobSystemInstance>.this[string key] { get { throw new KeyNotFoundException(key); } set { } }
        void IDictionary<string, ILobSystemInstance>.Add(string key, ILobSystemInstance value) { }
        bool IDictionary<string, ILobSystemInstance>.TryGetValue(string key, out ILobSystemInstance value) { value = null; return false; }
        void ICollection<KeyValuePair<string, ILobSystemInstance>>.Add(KeyValuePair<string, ILobSystemInstance> item) { }
        bool ICollection<KeyValuePair<string, ILobSystemInstance>>.Contains(KeyValuePair<string, ILobSystemInstance> item) { return false; }
        void ICollection<KeyValuePair<string, ILobSystemInstance>>.CopyTo(KeyValuePair<string, ILobSystemInstance>[] array, int arrayIndex) { }
        bool ICollection<KeyValuePair<string, ILobSystemInstance>>.Remove(KeyValuePair<string, ILobSystemInstance> item) { return false; }
        bool ICollection<KeyValuePair<string, ILobSystemInstance>>.IsReadOnly { get { return true; } }
        IEnumerator<KeyValuePair<string, ILobSystemInstance>> IEnumerable<KeyValuePair<string, ILobSystemInstance>>.GetEnumerator() { return Enumerable.Empty<KeyValuePair<string, ILobSystemInstance>>().GetEnumerator(); }

        ICollection<string> IDictionary<string, IEntity>.Keys { get { return new List<string>(); } }
        ICollection<IEntity> IDictionary<string, IEntity>.Values { get { return new List<IEntity>(); } }
        IEntity IDictionary<string, IEntity>.this[string key] { get { throw new KeyNotFoundException(key); } set { } }
        void IDictionary<string, IEntity>.Add(string key, IEntity value) { }
        bool IDictionary<string, IEntity>.TryGetValue(string key, out IEntity value) { value = null; return false; }
        void ICollection<KeyValuePair<string, IEntity>>.Add(KeyValuePair<string, IEntity> item) { }
        bool ICollection<KeyValuePair<string, IEntity>>.Contains(KeyValuePair<string, IEntity> item) { return false; }
        void ICollection<KeyValuePair<string, IEntity>>.CopyTo(KeyValuePair<string, IEntity>[] array, int arrayIndex) { }
        bool ICollection<KeyValuePair<string, IEntity>>.Remove(KeyValuePair<string, IEntity> item) { return false; }
        bool ICollection<KeyValuePair<string, IEntity>>.IsReadOnly { get { return true; } }
        IEnumerator<KeyValuePair<string, IEntity>> IEnumerable<KeyValuePair<string, IEntity>>.GetEnumerator() { return Enumerable.Empty<KeyValuePair<string, IEntity>>().GetEnumerator(); }

        ICollection<string> IDictionary<string, INamedEntityDictionary>.Keys { get { return new List<string>(); } }
        ICollection<INamedEntityDictionary> IDictionary<string, INamedEntityDictionary>.Values { get { return new List<INamedEntityDictionary>(); } }
        INamedEntityDictionary IDictionary<string, INamedEntityDictionary>.this[string key] { get { throw new KeyNotFoundException(key); } set { } }
        void IDictionary<string, INamedEntityDictionary>.Add(string key, INamedEntityDictionary value) { }
        bool IDictionary<string, INamedEntityDictionary>.TryGetValue(string key, out INamedEntityDictionary value) { value = null; return false; }
        void ICollection<KeyValuePair<string, INamedEntityDictionary>>.Add(KeyValuePair<string, INamedEntityDictionary> item) { }
        bool ICollection<KeyValuePair<string, INamedEntityDictionary>>.Contains(KeyValuePair<string, INamedEntityDictionary> item) { return false; }
        void ICollection<KeyValuePair<string, INamedEntityDictionary>>.CopyTo(KeyValuePair<string, INamedEntityDictionary>[] array, int arrayIndex) { }
        bool ICollection<KeyValuePair<string, INamedEntityDictionary>>.Remove(KeyValuePair<string, INamedEntityDictionary> item) { return false; }
        bool ICollection<KeyValuePair<string, INamedEntityDictionary>>.IsReadOnly { get { return true; } }
        IEnumerator<KeyValuePair<string, INamedEntityDictionary>> IEnumerable<KeyValuePair<string, INamedEntityDictionary>>.GetEnumerator() { return Enumerable.Empty<KeyValuePair<string, INamedEntityDictionary>>().GetEnumerator(); }

        ICollection<string> IDictionary<string, IMethodInstance>.Keys { get { return new List<string>(); } }
        ICollection<IMethodInstance> IDictionary<string, IMethodInstance>.Values { get { return new List<IMethodInstance>(); } }
        IMethodInstance IDictionary<string, IMethodInstance>.this[string key] { get { throw new KeyNotFoundException(key); } set { } }
        void IDictionary<string, IMethodInstance>.Add(string key, IMethodInstance value) { }
        bool IDictionary<string, IMethodInstance>.TryGetValue(string key, out IMethodInstance value) { value = null; return false; }
        void ICollection<KeyValuePair<string, IMethodInstance>>.Add(KeyValuePair<string, IMethodInstance> item) { }
        bool ICollection<KeyValuePair<string, IMethodInstance>>.Contains(KeyValuePair<string, IMethodInstance> item) { return false; }
        void ICollection<KeyValuePair<string, IMethodInstance>>.CopyTo(KeyValuePair<string, IMethodInstance>[] array, int arrayIndex) { }
        bool ICollection<KeyValuePair<string, IMethodInstance>>.Remove(KeyValuePair<string, IMethodInstance> item) { return false; }
        bool ICollection<KeyValuePair<string, IMethodInstance>>.IsReadOnly { get { return true; } }
        IEnumerator<KeyValuePair<string, IMethodInstance>> IEnumerable<KeyValuePair<string, IMethodInstance>>.GetEnumerator() { return Enumerable.Empty<KeyValuePair<string, IMethodInstance>>().GetEnumerator(); }
    }

    internal static class Empty
    {
        internal static NamedDictionary<object> Dictionary() { return new NamedDictionary<object>(); }
    }
}

namespace Microsoft.BusinessData.MetadataModel
{
    using Microsoft.BusinessData.MetadataModel.Collections;
    using Microsoft.BusinessData.Runtime;

    public enum MethodInstanceType { Finder, SpecificFinder, IdEnumerator }

    public interface IMetadataObject { string Name { get; } }
    public interface IMethodInstance : IMetadataObject { }
    public interface IIdentifier : IMetadataObject { Type IdentifierType { get; } }
    public interface IField : IMetadataObject { }
    public interface IView { IEnumerable<IField> Fields { get; } }
    public interface ILobSystem : IMetadataObject { INamedLobSystemInstanceDictionary GetLobSystemInstances(); string GetDefaultDisplayName(); }
    public interface ILobSystemInstance : IMetadataObject { INamedEntityDictionaryDictionary GetEntities(); }
    public interface IDataClass : IMetadataObject { INamedMethodInstanceDictionary GetMethodInstances(MethodInstanceType type); }
    public interface IEntity : IDataClass
    {
        string Namespace { get; }
        IFilterCollection GetDefaultFinderFilters();
        IEntityInstance FindSpecific(Identity identity, ILobSystemInstance lobSystemInstance);
        IView GetSpecificFinderView(string specificFinderName);
        IView GetFinderView(string finderName);
        IIdentifierCollection GetIdentifiers();
        int GetIdentifierCount();
        ILobSystem GetLobSystem();
    }
    public interface IMetadataCatalog
    {
        INamedLobSystemDictionary GetLobSystems(string wildcardName);
        IEnumerable<IEntity> GetEntities(string wildcardName);
    }
}

namespace Microsoft.BusinessData.Runtime
{
    using Microsoft.BusinessData.MetadataModel;

    public interface IFilter { string Name { get; } }
    public interface IFilterCollection : IList<IFilter> { }
    public interface IEntityInstance
    {
        object this[string fieldName] { get; }
        IEntity Entity { get; }
        object GetFormatted(IField field);
        Identity GetIdentity();
    }

    public class Identity
    {
        public Identity(object[] identifierValues) { IdentifierValues = identifierValues; }
        public Identity(object identifierValue) { IdentifierValues = new[] { identifierValue }; }
        public object[] IdentifierValues { get; private set; }
    }
}

namespace Microsoft.SharePoint.BusinessData.Runtime
{
    public abstract class FilterBase : Microsoft.BusinessData.Runtime.IFilter { public string Name { get; set; } }
}

namespace Microsoft.SharePoint.BusinessData.Infrastructure { internal static class Placeholder { } }

namespace Microsoft.SharePoint.BusinessData.MetadataModel
{
    using Microsoft.BusinessData.MetadataModel;
    using Microsoft.BusinessData.MetadataModel.Collections;

    /// <summary>The farm's BDC catalog: no external systems in the stand-in.</summary>
    public class DatabaseBackedMetadataCatalog : IMetadataCatalog
    {
        public INamedLobSystemDictionary GetLobSystems(string wildcardName) { return Empty.Dictionary(); }
        public IEnumerable<IEntity> GetEntities(string wildcardName) { return new IEntity[0]; }
    }
}

namespace Microsoft.SharePoint.BusinessData.SharedService
{
    using Microsoft.SharePoint.BusinessData.MetadataModel;

    public class BdcService
    {
        public DatabaseBackedMetadataCatalog GetDatabaseBackedMetadataCatalog(SPServiceContext serviceContext) { return new DatabaseBackedMetadataCatalog(); }
    }
}
