// Stand-in for SharePoint's client library (CSOM): workflow associations (Workflow) and workflow services
// (WorkflowServices). Definitions, subscriptions, instances and associations are kept in the store:
// web JSON "WorkflowDefinitions", "WorkflowSubscriptions", "WorkflowInstances", "WorkflowAssociations";
// list and content type JSON "WorkflowAssociations"; templates in _site.json "WorkflowTemplates".
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    /// <summary>A JSON array in the store and how to save it.</summary>
    internal sealed class StoreArray
    {
        private readonly Func<Tuple<JArray, Action>> _open;
        internal StoreArray(Func<Tuple<JArray, Action>> open) { _open = open; }
        internal JArray Open(out Action save) { var t = _open(); save = t.Item2; return t.Item1; }

        internal static StoreArray OfWeb(Web web, string key)
        {
            return new StoreArray(() => { var w = web.Store(); return Tuple.Create((JArray)(w.Json[key] ?? (w.Json[key] = new JArray())), (Action)w.Save); });
        }

        internal static StoreArray OfList(List list, string key)
        {
            return new StoreArray(() => { var l = list.Store(); return Tuple.Create((JArray)(l.Json[key] ?? (l.Json[key] = new JArray())), (Action)l.Save); });
        }
    }

    /// <summary>A client object kept as one JSON object in a store array.</summary>
    public abstract class StoredObject : ClientObject
    {
        internal StoreArray Array;
        internal Func<JObject, bool> Match;

        internal StoredObject(ClientRuntimeContext ctx) : base(ctx) { }

        internal JObject Find(out Action save)
        {
            var arr = Array.Open(out save);
            var j = arr.OfType<JObject>().FirstOrDefault(Match);
            if (j == null) throw ServerException.Argument(GetType().Name + " does not exist.");
            return j;
        }

        internal override void Refresh()
        {
            Action save;
            var j = Find(out save);
            Fill(j);
        }

        internal void Fill(JObject j)
        {
            var values = new Dictionary<string, object>();
            foreach (var p in j.Properties()) values[p.Name] = Unwrap(p.Value);
            SetLoaded(values);
            var id = (string)j["Id"];
            if (id != null) Match = x => (string)x["Id"] == id;
        }

        private static object Unwrap(JToken t)
        {
            if (t is JValue) return ((JValue)t).Value;
            if (t is JObject) return ((JObject)t).Properties().ToDictionary(p => p.Name, p => (string)p.Value);
            if (t is JArray) return ((JArray)t).Select(x => (string)x).ToList();
            return t.ToString();
        }

        internal void SaveValues(IEnumerable<string> keys)
        {
            Action save;
            var j = Find(out save);
            foreach (var k in keys)
            {
                object v;
                if (!Values.TryGetValue(k, out v)) continue;
                j[k] = v == null ? JValue.CreateNull() : JToken.FromObject(v);
            }
            save();
            Dirty.Clear();
        }

        protected Guid GetGuid(string name) { var s = Get<object>(name); Guid g; return s != null && Guid.TryParse(s.ToString(), out g) ? g : Guid.Empty; }
    }
}

namespace Microsoft.SharePoint.Client.Workflow
{
    public class WorkflowTemplate : StoredObject
    {
        internal WorkflowTemplate(ClientRuntimeContext ctx) : base(ctx) { }
        public Guid Id { get { return GetGuid("Id"); } }
        public string Name { get { return Get<string>("Name"); } }
        public string Description { get { return Get<string>("Description"); } }
        public bool AllowManual { get { return Get<bool>("AllowManual"); } }
        public bool AutoStartChange { get { return Get<bool>("AutoStartChange"); } }
        public bool AutoStartCreate { get { return Get<bool>("AutoStartCreate"); } }
        public Guid BaseId { get { return GetGuid("Id"); } }
        public bool IsDeclarative { get { return Get<bool>("IsDeclarative"); } }
        public string AssociationUrl { get { return Get<string>("AssociationUrl"); } }
        public bool PermissionsManual { get { return Get<bool>("PermissionsManual"); } }
    }

    public class WorkflowTemplateCollection : ClientObjectCollection<WorkflowTemplate>
    {
        private readonly Web _web;
        internal WorkflowTemplateCollection(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }

        internal static JArray Templates(StoreSite site)
        {
            var t = (JArray)site.Json["WorkflowTemplates"];
            if (t == null)
            {
                t = new JArray();
                foreach (var n in new[] { new[] { "c6964bff-bf8d-41ac-ad5e-b61ec111731a", "Approval - SharePoint 2010" }, new[] { "46c389a4-6e18-476c-aa17-289b0c79fb8f", "Collect Feedback - SharePoint 2010" }, new[] { "2f213931-3b93-4f81-b021-3022434a3114", "Collect Signatures - SharePoint 2010" }, new[] { "c6964bff-bf8d-41ac-ad5e-b61ec111731c", "Three-state" } })
                    t.Add(new JObject { ["Id"] = n[0], ["Name"] = n[1], ["Description"] = n[1], ["AllowManual"] = true, ["AutoStartChange"] = false, ["AutoStartCreate"] = false, ["IsDeclarative"] = false });
                site.Json["WorkflowTemplates"] = t;
                site.Save();
            }
            return t;
        }

        private StoreArray Array()
        {
            return new StoreArray(() => { var s = _web.Store().Site; return Tuple.Create(Templates(s), (Action)s.Save); });
        }

        protected override IEnumerable<WorkflowTemplate> Fetch()
        {
            Action save;
            var arr = Array();
            return arr.Open(out save).OfType<JObject>().Select(j => { var t = new WorkflowTemplate(Context) { Array = arr }; t.Fill(j); return t; }).ToList();
        }

        public WorkflowTemplate GetByName(string name)
        {
            return new WorkflowTemplate(Context) { Array = Array(), Match = j => string.Equals((string)j["Name"], name, StringComparison.OrdinalIgnoreCase) };
        }

        public WorkflowTemplate GetById(Guid id) { return new WorkflowTemplate(Context) { Array = Array(), Match = j => Guid.Parse((string)j["Id"]) == id }; }
    }

    public class WorkflowAssociationCreationInformation
    {
        public string Name { get; set; }
        public WorkflowTemplate Template { get; set; }
        public List HistoryList { get; set; }
        public List TaskList { get; set; }
        public string ContentTypeAssociationHistoryListName { get; set; }
        public string ContentTypeAssociationTaskListName { get; set; }
    }

    public class WorkflowAssociation : StoredObject
    {
        internal WorkflowAssociation(ClientRuntimeContext ctx) : base(ctx) { }
        public Guid Id { get { return GetGuid("Id"); } }
        public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public Guid BaseId { get { return GetGuid("BaseId"); } }
        public bool Enabled { get { return Get<bool>("Enabled"); } set { Set("Enabled", value); } }
        public bool AllowManual { get { return Get<bool>("AllowManual"); } set { Set("AllowManual", value); } }
        public bool AutoStartChange { get { return Get<bool>("AutoStartChange"); } set { Set("AutoStartChange", value); } }
        public bool AutoStartCreate { get { return Get<bool>("AutoStartCreate"); } set { Set("AutoStartCreate", value); } }
        public string AssociationData { get { return Get<string>("AssociationData"); } set { Set("AssociationData", value); } }
        public string HistoryListTitle { get { return Get<string>("HistoryListTitle"); } }
        public string TaskListTitle { get { return Get<string>("TaskListTitle"); } }
        public string InternalName { get { return Get<string>("Name"); } }
        public bool IsDeclarative { get { return Get<bool>("IsDeclarative"); } }
        public Guid ListId { get { return GetGuid("ListId"); } }
        public Guid WebId { get { return GetGuid("WebId"); } }
        public DateTime Created { get { return Get<DateTime>("Created"); } }
        public DateTime Modified { get { return Get<DateTime>("Modified"); } }
        public string InstantiationUrl { get { return Get<string>("InstantiationUrl"); } }

        public void Update() { var keys = Dirty.ToList(); Context.Enqueue(() => { Values["Modified"] = DateTime.UtcNow; keys.Add("Modified"); SaveValues(keys); }); }

        public void DeleteObject()
        {
            Context.Enqueue(() => { Action save; var j = Find(out save); j.Remove(); save(); });
        }
    }

    public class WorkflowAssociationCollection : ClientObjectCollection<WorkflowAssociation>
    {
        private readonly StoreArray _array;
        private readonly Func<Tuple<Guid, Guid>> _ids; // web id, list id
        internal WorkflowAssociationCollection(ClientRuntimeContext ctx, StoreArray array, Func<Tuple<Guid, Guid>> ids) : base(ctx) { _array = array; _ids = ids; }

        protected override IEnumerable<WorkflowAssociation> Fetch()
        {
            Action save;
            return _array.Open(out save).OfType<JObject>().Select(j => { var a = new WorkflowAssociation(Context) { Array = _array }; a.Fill(j); return a; }).ToList();
        }

        public WorkflowAssociation GetById(Guid associationId) { return new WorkflowAssociation(Context) { Array = _array, Match = j => Guid.Parse((string)j["Id"]) == associationId }; }
        public WorkflowAssociation GetByName(string name) { return new WorkflowAssociation(Context) { Array = _array, Match = j => string.Equals((string)j["Name"], name, StringComparison.OrdinalIgnoreCase) }; }

        public WorkflowAssociation Add(WorkflowAssociationCreationInformation parameters)
        {
            var id = Guid.NewGuid().ToString();
            var assoc = new WorkflowAssociation(Context) { Array = _array, Match = j => (string)j["Id"] == id };
            Context.Enqueue(() =>
            {
                Action saveT;
                var template = parameters.Template;
                var tj = template.Find(out saveT);
                string history = parameters.ContentTypeAssociationHistoryListName ?? (parameters.HistoryList != null ? parameters.HistoryList.Store().Title : null);
                string task = parameters.ContentTypeAssociationTaskListName ?? (parameters.TaskList != null ? parameters.TaskList.Store().Title : null);
                Action save;
                var arr = _array.Open(out save);
                if (arr.OfType<JObject>().Any(j => string.Equals((string)j["Name"], parameters.Name, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("A workflow association named \"" + parameters.Name + "\" already exists.");
                var ids = _ids();
                var now = DateTime.UtcNow.ToString("o");
                arr.Add(new JObject
                {
                    ["Id"] = id, ["Name"] = parameters.Name, ["Description"] = (string)tj["Description"], ["BaseId"] = (string)tj["Id"],
                    ["Enabled"] = true, ["AllowManual"] = (bool)(tj["AllowManual"] ?? true), ["AutoStartChange"] = false, ["AutoStartCreate"] = false,
                    ["AssociationData"] = "", ["HistoryListTitle"] = history, ["TaskListTitle"] = task, ["IsDeclarative"] = (bool)(tj["IsDeclarative"] ?? false),
                    ["WebId"] = ids.Item1.ToString(), ["ListId"] = ids.Item2.ToString(), ["Created"] = now, ["Modified"] = now
                });
                save();
            });
            return assoc;
        }

        public void Update() { }
    }
}

namespace Microsoft.SharePoint.Client.WorkflowServices
{
    public enum WorkflowStatus { NotStarted = 0, Started = 1, Suspended = 2, Canceling = 3, Canceled = 4, Terminated = 5, Completed = 6, NotSpecified = 7, Invalid = 8 }

    public class WorkflowServicesManager : ClientObject
    {
        private readonly Web _web;
        public WorkflowServicesManager(ClientRuntimeContext context, Web web) : base(context) { _web = web; }

        internal override void Refresh()
        {
            var w = _web.Store();
            SetLoaded(new Dictionary<string, object> { { "IsConnected", true }, { "AppId", w.Id.ToString() } });
        }

        public bool IsConnected { get { return Get<bool>("IsConnected"); } }
        public string AppId { get { return Get<string>("AppId"); } }

        public WorkflowDeploymentService GetWorkflowDeploymentService() { return new WorkflowDeploymentService(Context, _web); }
        public WorkflowSubscriptionService GetWorkflowSubscriptionService() { return new WorkflowSubscriptionService(Context, _web); }
        public WorkflowInstanceService GetWorkflowInstanceService() { return new WorkflowInstanceService(Context, _web); }
        public InteropService GetWorkflowInteropService() { return new InteropService(Context); }
    }

    public class InteropService : ClientObject
    {
        internal InteropService(ClientRuntimeContext ctx) : base(ctx) { Loaded = true; }
        internal override void Refresh() { }
    }

    public class WorkflowDefinition : StoredObject
    {
        public WorkflowDefinition(ClientRuntimeContext context) : base(context) { Loaded = true; Values["Properties"] = new Dictionary<string, string>(); }

        public Guid Id { get { return GetGuid("Id"); } set { Set("Id", value.ToString()); } }
        public string DisplayName { get { return Get<string>("DisplayName"); } set { Set("DisplayName", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public string Xaml { get { return Get<string>("Xaml"); } set { Set("Xaml", value); } }
        public bool Published { get { return Get<bool>("Published"); } }
        public string RestrictToScope { get { return Get<string>("RestrictToScope"); } set { Set("RestrictToScope", value); } }
        public string RestrictToType { get { return Get<string>("RestrictToType"); } set { Set("RestrictToType", value); } }
        public string FormField { get { return Get<string>("FormField"); } set { Set("FormField", value); } }
        public string AssociationUrl { get { return Get<string>("AssociationUrl"); } set { Set("AssociationUrl", value); } }
        public string InitiationUrl { get { return Get<string>("InitiationUrl"); } set { Set("InitiationUrl", value); } }
        public string DraftVersion { get { return Get<string>("DraftVersion"); } set { Set("DraftVersion", value); } }
        public bool RequiresAssociationForm { get { return Get<bool>("RequiresAssociationForm"); } set { Set("RequiresAssociationForm", value); } }
        public bool RequiresInitiationForm { get { return Get<bool>("RequiresInitiationForm"); } set { Set("RequiresInitiationForm", value); } }
        public IDictionary<string, string> Properties { get { return Get<Dictionary<string, string>>("Properties") ?? new Dictionary<string, string>(); } }
        public void SetProperty(string propertyName, string value) { var p = Get<Dictionary<string, string>>("Properties") ?? new Dictionary<string, string>(); p[propertyName] = value; Set("Properties", p); }
    }

    public class WorkflowDefinitionCollection : ClientObjectCollection<WorkflowDefinition>
    {
        private readonly StoreArray _array; private readonly bool _publishedOnly;
        internal WorkflowDefinitionCollection(ClientRuntimeContext ctx, StoreArray array, bool publishedOnly) : base(ctx) { _array = array; _publishedOnly = publishedOnly; }
        protected override IEnumerable<WorkflowDefinition> Fetch()
        {
            Action save;
            return _array.Open(out save).OfType<JObject>().Where(j => !_publishedOnly || (bool)(j["Published"] ?? false))
                .Select(j => { var d = new WorkflowDefinition(Context) { Array = _array }; d.Fill(j); return d; }).ToList();
        }
    }

    public class WorkflowDeploymentService : ClientObject
    {
        private readonly Web _web;
        internal WorkflowDeploymentService(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        internal override void Refresh() { _web.Store(); Loaded = true; }
        private StoreArray Definitions { get { return StoreArray.OfWeb(_web, "WorkflowDefinitions"); } }

        public WorkflowDefinitionCollection EnumerateDefinitions(bool publishedOnly) { return new WorkflowDefinitionCollection(Context, Definitions, publishedOnly); }

        public WorkflowDefinition GetDefinition(Guid definitionId)
        {
            return new WorkflowDefinition(Context) { Array = Definitions, Match = j => Guid.Parse((string)j["Id"]) == definitionId, Loaded = false };
        }

        public ClientResult<Guid> SaveDefinition(WorkflowDefinition definition)
        {
            var result = new ClientResult<Guid>();
            Context.Enqueue(() =>
            {
                Action save;
                var arr = Definitions.Open(out save);
                var id = definition.Id == Guid.Empty ? Guid.NewGuid() : definition.Id;
                var j = arr.OfType<JObject>().FirstOrDefault(x => Guid.Parse((string)x["Id"]) == id);
                if (j == null) { j = new JObject { ["Id"] = id.ToString(), ["Published"] = false }; arr.Add(j); }
                foreach (var kv in definition.Values) if (kv.Key != "Id" && kv.Key != "Published") j[kv.Key] = kv.Value == null ? JValue.CreateNull() : JToken.FromObject(kv.Value);
                save();
                definition.Array = Definitions;
                definition.Values["Id"] = id.ToString();
                definition.Match = x => Guid.Parse((string)x["Id"]) == id;
                result.Value = id;
            });
            return result;
        }

        public void PublishDefinition(Guid definitionId) { Change(definitionId, j => j["Published"] = true); }
        public void DeprecateDefinition(Guid definitionId) { Change(definitionId, j => j["Published"] = false); }
        public void DeleteDefinition(Guid definitionId) { Change(definitionId, j => j.Remove()); }

        private void Change(Guid id, Action<JObject> change)
        {
            Context.Enqueue(() =>
            {
                Action save;
                var j = Definitions.Open(out save).OfType<JObject>().FirstOrDefault(x => Guid.Parse((string)x["Id"]) == id);
                if (j == null) throw ServerException.Argument("Workflow definition " + id + " does not exist.");
                change(j);
                save();
            });
        }
    }

    public class WorkflowSubscription : StoredObject
    {
        public WorkflowSubscription(ClientRuntimeContext context) : base(context) { Loaded = true; Values["PropertyDefinitions"] = new Dictionary<string, string>(); Values["EventTypes"] = new List<string>(); }
        public Guid Id { get { return GetGuid("Id"); } set { Set("Id", value.ToString()); } }
        public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
        public Guid DefinitionId { get { return GetGuid("DefinitionId"); } set { Set("DefinitionId", value.ToString()); } }
        public Guid EventSourceId { get { return GetGuid("EventSourceId"); } set { Set("EventSourceId", value.ToString()); } }
        public bool Enabled { get { return Get<bool>("Enabled"); } set { Set("Enabled", value); } }
        public string StatusFieldName { get { return Get<string>("StatusFieldName"); } set { Set("StatusFieldName", value); } }
        public bool ManualStartBypassesActivationLimit { get { return Get<bool>("ManualStartBypassesActivationLimit"); } set { Set("ManualStartBypassesActivationLimit", value); } }
        public IList<string> EventTypes { get { return Get<List<string>>("EventTypes") ?? new List<string>(); } set { Set("EventTypes", value == null ? new List<string>() : value.ToList()); } }
        public IDictionary<string, string> PropertyDefinitions { get { return Get<Dictionary<string, string>>("PropertyDefinitions") ?? new Dictionary<string, string>(); } }
        public void SetProperty(string name, string value) { var p = Get<Dictionary<string, string>>("PropertyDefinitions") ?? new Dictionary<string, string>(); p[name] = value; Set("PropertyDefinitions", p); }
        public ClientResult<string> GetExternalVariable(string name) { string v; return new ClientResult<string>(PropertyDefinitions.TryGetValue(name, out v) ? v : null); }
        public void SetExternalVariable(string name, string value) { SetProperty(name, value); }
    }

    public class WorkflowSubscriptionCollection : ClientObjectCollection<WorkflowSubscription>
    {
        private readonly StoreArray _array; private readonly Func<JObject, bool> _filter;
        internal WorkflowSubscriptionCollection(ClientRuntimeContext ctx, StoreArray array, Func<JObject, bool> filter) : base(ctx) { _array = array; _filter = filter; }
        protected override IEnumerable<WorkflowSubscription> Fetch()
        {
            Action save;
            return _array.Open(out save).OfType<JObject>().Where(_filter).Select(j => { var s = new WorkflowSubscription(Context) { Array = _array }; s.Fill(j); return s; }).ToList();
        }
    }

    public class WorkflowSubscriptionService : ClientObject
    {
        private readonly Web _web;
        internal WorkflowSubscriptionService(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        internal override void Refresh() { _web.Store(); Loaded = true; }
        private StoreArray Subscriptions { get { return StoreArray.OfWeb(_web, "WorkflowSubscriptions"); } }

        public WorkflowSubscriptionCollection EnumerateSubscriptions() { return new WorkflowSubscriptionCollection(Context, Subscriptions, j => true); }
        public WorkflowSubscriptionCollection EnumerateSubscriptionsByList(Guid listId) { return new WorkflowSubscriptionCollection(Context, Subscriptions, j => Guid.Parse((string)j["EventSourceId"] ?? Guid.Empty.ToString()) == listId); }
        public WorkflowSubscriptionCollection EnumerateSubscriptionsByEventSource(Guid eventSourceId) { return EnumerateSubscriptionsByList(eventSourceId); }
        public WorkflowSubscriptionCollection EnumerateSubscriptionsByDefinition(Guid definitionId) { return new WorkflowSubscriptionCollection(Context, Subscriptions, j => Guid.Parse((string)j["DefinitionId"] ?? Guid.Empty.ToString()) == definitionId); }

        public WorkflowSubscription GetSubscription(Guid subscriptionId)
        {
            return new WorkflowSubscription(Context) { Array = Subscriptions, Match = j => Guid.Parse((string)j["Id"]) == subscriptionId, Loaded = false };
        }

        public ClientResult<Guid> PublishSubscription(WorkflowSubscription subscription) { return Publish(subscription, null); }
        public ClientResult<Guid> PublishSubscriptionForList(WorkflowSubscription subscription, Guid listId) { return Publish(subscription, listId); }

        private ClientResult<Guid> Publish(WorkflowSubscription subscription, Guid? listId)
        {
            var result = new ClientResult<Guid>();
            Context.Enqueue(() =>
            {
                Action save;
                var defs = StoreArray.OfWeb(_web, "WorkflowDefinitions").Open(out save);
                if (!defs.OfType<JObject>().Any(d => Guid.Parse((string)d["Id"]) == subscription.DefinitionId))
                    throw ServerException.Argument("Workflow definition " + subscription.DefinitionId + " does not exist.");
                var arr = Subscriptions.Open(out save);
                var id = subscription.Id == Guid.Empty ? Guid.NewGuid() : subscription.Id;
                var j = arr.OfType<JObject>().FirstOrDefault(x => Guid.Parse((string)x["Id"]) == id);
                if (j == null) { j = new JObject { ["Id"] = id.ToString() }; arr.Add(j); }
                foreach (var kv in subscription.Values) if (kv.Key != "Id") j[kv.Key] = kv.Value == null ? JValue.CreateNull() : JToken.FromObject(kv.Value);
                if (listId.HasValue) j["EventSourceId"] = listId.Value.ToString();
                save();
                subscription.Array = Subscriptions;
                subscription.Values["Id"] = id.ToString();
                subscription.Match = x => Guid.Parse((string)x["Id"]) == id;
                result.Value = id;
            });
            return result;
        }

        public void DeleteSubscription(Guid subscriptionId)
        {
            Context.Enqueue(() =>
            {
                Action save;
                var arr = Subscriptions.Open(out save);
                var j = arr.OfType<JObject>().FirstOrDefault(x => Guid.Parse((string)x["Id"]) == subscriptionId);
                if (j == null) throw ServerException.Argument("Workflow subscription " + subscriptionId + " does not exist.");
                j.Remove();
                save();
            });
        }
    }

    public class WorkflowInstance : StoredObject
    {
        internal WorkflowInstance(ClientRuntimeContext ctx) : base(ctx) { }
        public Guid Id { get { return GetGuid("Id"); } }
        public Guid WorkflowSubscriptionId { get { return GetGuid("WorkflowSubscriptionId"); } }
        public WorkflowStatus Status { get { return (WorkflowStatus)Enum.Parse(typeof(WorkflowStatus), Get<string>("Status") ?? "Started"); } }
        public string UserStatus { get { return Get<string>("UserStatus"); } set { Set("UserStatus", value); } }
        public DateTime InstanceCreated { get { return Get<DateTime>("InstanceCreated"); } }
        public DateTime LastUpdated { get { return Get<DateTime>("LastUpdated"); } }
        public string FaultInfo { get { return Get<string>("FaultInfo"); } }
        public IDictionary<string, object> Properties { get { var p = Get<Dictionary<string, string>>("Properties"); return p == null ? new Dictionary<string, object>() : p.ToDictionary(k => k.Key, k => (object)k.Value); } }
    }

    public class WorkflowInstanceCollection : ClientObjectCollection<WorkflowInstance>
    {
        private readonly StoreArray _array; private readonly Func<JObject, bool> _filter;
        internal WorkflowInstanceCollection(ClientRuntimeContext ctx, StoreArray array, Func<JObject, bool> filter) : base(ctx) { _array = array; _filter = filter; }
        protected override IEnumerable<WorkflowInstance> Fetch()
        {
            Action save;
            return _array.Open(out save).OfType<JObject>().Where(_filter).Select(j => { var i = new WorkflowInstance(Context) { Array = _array }; i.Fill(j); return i; }).ToList();
        }
    }

    public class WorkflowInstanceService : ClientObject
    {
        private readonly Web _web;
        internal WorkflowInstanceService(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        internal override void Refresh() { _web.Store(); Loaded = true; }
        private StoreArray Instances { get { return StoreArray.OfWeb(_web, "WorkflowInstances"); } }

        public WorkflowInstanceCollection EnumerateInstancesForListItem(Guid listId, int itemId)
        {
            return new WorkflowInstanceCollection(Context, Instances, j => (string)j["ListId"] == listId.ToString() && (int)(j["ItemId"] ?? 0) == itemId);
        }

        public WorkflowInstanceCollection Enumerate(WorkflowSubscription parentSubscription)
        {
            return new WorkflowInstanceCollection(Context, Instances, j => (string)j["WorkflowSubscriptionId"] == parentSubscription.Id.ToString());
        }

        public WorkflowInstanceCollection EnumerateInstancesForSite() { return new WorkflowInstanceCollection(Context, Instances, j => j["ListId"] == null); }

        public ClientResult<int> CountInstances(WorkflowSubscription parentSubscription)
        {
            var r = new ClientResult<int>();
            Context.Enqueue(() => { Action save; r.Value = Instances.Open(out save).OfType<JObject>().Count(j => (string)j["WorkflowSubscriptionId"] == parentSubscription.Id.ToString()); });
            return r;
        }

        public WorkflowInstance GetInstance(Guid instanceId) { return new WorkflowInstance(Context) { Array = Instances, Match = j => (string)j["Id"] == instanceId.ToString() }; }

        public ClientResult<Guid> StartWorkflowOnListItem(WorkflowSubscription subscription, int itemId, IDictionary<string, object> payload)
        {
            return Start(subscription, itemId, payload);
        }

        public ClientResult<Guid> StartWorkflow(WorkflowSubscription subscription, IDictionary<string, object> payload) { return Start(subscription, null, payload); }

        private ClientResult<Guid> Start(WorkflowSubscription subscription, int? itemId, IDictionary<string, object> payload)
        {
            var r = new ClientResult<Guid>();
            Context.Enqueue(() =>
            {
                Action save;
                var arr = Instances.Open(out save);
                var id = Guid.NewGuid();
                var now = DateTime.UtcNow.ToString("o");
                var j = new JObject
                {
                    ["Id"] = id.ToString(), ["WorkflowSubscriptionId"] = subscription.Id.ToString(), ["Status"] = "Started", ["UserStatus"] = "",
                    ["InstanceCreated"] = now, ["LastUpdated"] = now, ["FaultInfo"] = "",
                    ["Properties"] = new JObject((payload ?? new Dictionary<string, object>()).Select(kv => new JProperty(kv.Key, Convert.ToString(kv.Value))))
                };
                if (itemId.HasValue) { j["ListId"] = subscription.EventSourceId.ToString(); j["ItemId"] = itemId.Value; }
                arr.Add(j);
                save();
                r.Value = id;
            });
            return r;
        }

        public void CancelWorkflow(WorkflowInstance instance) { SetStatus(instance, "Canceled"); }
        public void TerminateWorkflow(WorkflowInstance instance) { SetStatus(instance, "Terminated"); }
        public void SuspendWorkflow(WorkflowInstance instance) { SetStatus(instance, "Suspended"); }
        public void ResumeWorkflow(WorkflowInstance instance) { SetStatus(instance, "Started"); }

        private void SetStatus(WorkflowInstance instance, string status)
        {
            Context.Enqueue(() =>
            {
                Action save;
                var j = Instances.Open(out save).OfType<JObject>().FirstOrDefault(x => (string)x["Id"] == instance.Id.ToString());
                if (j == null) throw ServerException.Argument("Workflow instance does not exist.");
                j["Status"] = status; j["LastUpdated"] = DateTime.UtcNow.ToString("o");
                save();
            });
        }
    }
}
