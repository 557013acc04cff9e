/*
 * Collects field metadata, site metadata and attachment lists for one document item through
 * hand-written asynchronous state machines. Each machine keeps its locals in fields and stores a
 * State number and the pending awaiter before it returns from MoveNext, then picks up from that
 * awaiter when it is called again. The metadata lookup fetches property XML for the item's fields
 * in one request. If that request is skipped or returns nothing, it falls back to a filtered
 * request followed by chunks of fields, and fills one shared dictionary either way.
 * ItemListHolder, AttributeMerger and BatchProcessor link a field list, a target XML document and
 * a processed-field list, so chunks can be fetched and their attributes merged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        private sealed partial class DocumentItem : DocumentConnector.CacheBase, DocumentConnector.ICacheSource<System.Xml.XmlNode>
        {
            /// <summary>
            /// Fills a dictionary from FieldDefinition to TextPair for the owning DocumentItem.
            /// Errors inside the work are logged rather than thrown, and the dictionary is returned
            /// with whatever it holds at that point.
            /// </summary>
            internal sealed class DocumentLookupStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// A negative value is a fresh start, since it exceeds 5 when cast to uint. Values
                /// 0 to 5 name the pending await: 0 field list, 1 full property XML, 2 filtered
                /// property XML, 3 chunk property XML, 4 chunk metadata, 5 full metadata. -2 marks
                /// completion.
                /// </summary>
                public int State;

                /// <summary>
                /// Completes the caller's task; AwaitUnsafeOnCompleted on it makes MoveNext run
                /// again once an awaited task finishes.
                /// </summary>
                public AsyncTaskMethodBuilder<Dictionary<FieldDefinition, TextPair>> Builder;

                /// <summary>
                /// Fields to look up; when null on a fresh start it is replaced by the parent
                /// list's FieldsAsync result before any property request.
                /// </summary>
                public IList<FieldDefinition> Items;

                /// <summary>
                /// Supplies Source, the property and metadata calls, ShouldIncludeField and the
                /// serverRelativeUrl used in error messages.
                /// </summary>
                public DocumentConnector.DocumentItem Owner;

                /// <summary>
                /// Receives entries from every LoadMetadataAsync call, from the single full
                /// document or from each chunk, and is returned even after a logged error.
                /// </summary>
                private Dictionary<FieldDefinition, TextPair> Results;

                /// <summary>
                /// Property document that decides the path. It holds the full fetch and, if that is
                /// null, the filtered fetch.
                /// </summary>
                private XmlDocument Document;

                private IList<FieldDefinition> FetchedItems;

                private XmlDocument InitialDocument;

                private XmlDocument FetchedDocument;

                /// <summary>
                /// Holds the names a field must match, through ContainsName, to be part of the
                /// filtered request.
                /// </summary>
                private DocumentConnector.DocumentItem.NameFilter Filter;

                private List<FieldDefinition> FilteredItems;

                private XmlDocument FilteredDocument;

                /// <summary>
                /// Total starts at Items.Count and drops by each successfully handled chunk's size.
                /// LogCount runs after each chunk iteration.
                /// </summary>
                private DocumentConnector.DocumentItem.CallCounterLogger Batch;

                /// <summary>
                /// Every field already placed in a chunk, added during selection before the chunk's
                /// request.
                /// </summary>
                private List<FieldDefinition> Processed;

                /// <summary>
                /// Count of fields in the current chunk accepted by ShouldIncludeField; selection
                /// stops once it exceeds 5.
                /// </summary>
                private int Matched;

                private List<FieldDefinition> Chunk;

                private IEnumerable<FieldDefinition> Remaining;

                private IEnumerator<FieldDefinition> Enumerator;

                private FieldDefinition Current;

                private XmlDocument ChunkDocument;

                private XmlDocument ChunkResult;

                private Exception CaughtError;

                private SoapException SoapFault;

                private Exception LastError;

                /// <summary>
                /// Holds the field-list awaiter while suspended in state 0; reset to default on
                /// resume.
                /// </summary>
                private TaskAwaiter<IList<FieldDefinition>> ItemsAwaiter;

                /// <summary>
                /// Shared by the awaits in states 1, 2 and 3, since only one of them is pending at
                /// a time.
                /// </summary>
                private TaskAwaiter<XmlDocument> DocumentAwaiter;

                /// <summary>
                /// Holds the LoadMetadataAsync awaiter for states 4 and 5.
                /// </summary>
                private TaskAwaiter VoidAwaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    // Local copy of State. It is set to the await number just before returning, so
                    // the finally blocks below can tell a suspension (num >= 0) from a real exit
                    // (num < 0).
                    int num = this.State;
                    Dictionary<FieldDefinition, TextPair> result;
                    try
                    {
                        // True only on a fresh start, so Results is created once and kept across
                        // resumptions.
                        if ((uint)num > 5u)
                        {
                            this.Results = new Dictionary<FieldDefinition, TextPair>();
                        }
                        try
                        {
                            // Runs when resuming from state 0, or on a fresh start when the caller
                            // passed no field list.
                            if (num == 0 || ((uint)num > 5u && this.Items == null))
                            {
                                TaskAwaiter<IList<FieldDefinition>> awaiter;
                                if (num != 0)
                                {
                                    // If the field task has already finished, control falls
                                    // through to GetResult without suspending.
                                    awaiter = this.Owner.Source.ParentList.FieldsAsync.GetAwaiter();
                                    if (!awaiter.IsCompleted)
                                    {
                                        // Suspend: record state 0 and the awaiter, register this
                                        // machine for continuation, and return to the caller.
                                        this.State = num = 0;
                                        this.ItemsAwaiter = awaiter;
                                        DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                        this.Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                        return;
                                    }
                                }
                                else
                                {
                                    // Resume from state 0: take back the saved awaiter and mark
                                    // the machine as running again with -1.
                                    awaiter = this.ItemsAwaiter;
                                    this.ItemsAwaiter = default(TaskAwaiter<IList<FieldDefinition>>);
                                    this.State = num = -1;
                                }
                                // GetResult rethrows a faulted task; the inner catch blocks below
                                // log it and return the still-empty Results.
                                this.FetchedItems = awaiter.GetResult();
                                this.Items = this.FetchedItems;
                                this.FetchedItems = null;
                            }
                            // Full property step. On resume from state 1, only its tail after the
                            // await runs.
                            if (num == 1 || (uint)num > 5u)
                            {
                                // When the parent list reports the lookup threshold condition, no
                                // full request is made and Document stays null, which sends
                                // control to the filtered, chunked path.
                                if (num != 1 && this.Owner.Source.ParentList.IsLookupThresholdCaused)
                                {
                                    this.InitialDocument = null;
                                }
                                else
                                {
                                    TaskAwaiter<XmlDocument> awaiter2;
                                    if (num != 1)
                                    {
                                        // One request for the properties of every field in Items.
                                        awaiter2 = this.Owner.GetPropertiesXmlAsync(this.Items).GetAwaiter();
                                        if (!awaiter2.IsCompleted)
                                        {
                                            this.State = num = 1;
                                            this.DocumentAwaiter = awaiter2;
                                            DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                            this.Builder.AwaitUnsafeOnCompleted(ref awaiter2, ref stateMachine);
                                            return;
                                        }
                                    }
                                    else
                                    {
                                        awaiter2 = this.DocumentAwaiter;
                                        this.DocumentAwaiter = default(TaskAwaiter<XmlDocument>);
                                        this.State = num = -1;
                                    }
                                    this.FetchedDocument = awaiter2.GetResult();
                                    this.InitialDocument = this.FetchedDocument;
                                    this.FetchedDocument = null;
                                }
                                // A null result from the full request also leads to the chunked
                                // path, the same as the threshold case.
                                this.Document = this.InitialDocument;
                                this.InitialDocument = null;
                            }
                            // Single-document path, taken when the full property XML arrived or on
                            // resume from state 5; it skips the filter and chunk logic entirely.
                            if (num == 5 || ((uint)num > 5u && this.Document != null))
                            {
                                TaskAwaiter awaiter6;
                                if (num != 5)
                                {
                                    // LoadXmlDocument runs before LoadMetadataAsync, which then
                                    // fills Results from the same document.
                                    this.Owner.LoadXmlDocument(this.Document);
                                    awaiter6 = this.Owner.LoadMetadataAsync(this.Document, this.Results).GetAwaiter();
                                    if (!awaiter6.IsCompleted)
                                    {
                                        this.State = num = 5;
                                        this.VoidAwaiter = awaiter6;
                                        DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                        this.Builder.AwaitUnsafeOnCompleted(ref awaiter6, ref stateMachine);
                                        return;
                                    }
                                }
                                else
                                {
                                    awaiter6 = this.VoidAwaiter;
                                    this.VoidAwaiter = default(TaskAwaiter);
                                    this.State = num = -1;
                                }
                                awaiter6.GetResult();
                            }
                            else
                            {
                                // Fallback path. Its first part fetches a reduced property
                                // document and is skipped when resuming inside the chunk loop
                                // (states 3 and 4).
                                if (num != 3 && num != 4)
                                {
                                    TaskAwaiter<XmlDocument> awaiter3;
                                    if (num != 2)
                                    {
                                        // Owner.LogSummary runs through LogHost.Execute before the
                                        // filtered request is made.
                                        this.Filter = new DocumentConnector.DocumentItem.NameFilter();
                                        Diagnostics2.LogHost.Execute(new Action(this.Owner.LogSummary));
                                        this.Filter.names = new List<string>
                                        {
                                            Resources.ResourceStrings.dyp(),
                                            Resources.ResourceStrings.epp(),
                                            Resources.ResourceStrings.eoq(),
                                            Resources.ResourceStrings.enl(),
                                            Resources.ResourceStrings.eqg(),
                                            Resources.ResourceStrings.eqh(),
                                            Resources.ResourceStrings.epq(),
                                            Resources.ResourceStrings.epr(),
                                            Resources.ResourceStrings.epu(),
                                            Resources.ResourceStrings.epv(),
                                            Resources.ResourceStrings.eqi(),
                                            Resources.ResourceStrings.eps(),
                                            Resources.ResourceStrings.eqj(),
                                            Resources.ResourceStrings.ept(),
                                            Resources.ResourceStrings.eor()
                                        };
                                        // One more name is added, chosen by whether the source
                                        // list's base type is DocumentLibrary.
                                        if (this.Owner.Source.ListDefinition.BaseType == SPBaseType.DocumentLibrary)
                                        {
                                            this.Filter.names.Add(Resources.ResourceStrings.eos());
                                        }
                                        else
                                        {
                                            this.Filter.names.Add(Resources.ResourceStrings.epw());
                                        }
                                        // ToList evaluates the filter once, so the request
                                        // receives a fixed list.
                                        this.FilteredItems = this.Items.Where(new Func<FieldDefinition, bool>(this.Filter.ContainsName)).ToList<FieldDefinition>();
                                        awaiter3 = this.Owner.GetPropertiesXmlAsync(this.FilteredItems).GetAwaiter();
                                        if (!awaiter3.IsCompleted)
                                        {
                                            this.State = num = 2;
                                            this.DocumentAwaiter = awaiter3;
                                            DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                            this.Builder.AwaitUnsafeOnCompleted(ref awaiter3, ref stateMachine);
                                            return;
                                        }
                                    }
                                    else
                                    {
                                        awaiter3 = this.DocumentAwaiter;
                                        this.DocumentAwaiter = default(TaskAwaiter<XmlDocument>);
                                        this.State = num = -1;
                                    }
                                    // If the filtered request returns null, the chunk loop is
                                    // skipped and Results is returned empty.
                                    this.FilteredDocument = awaiter3.GetResult();
                                    this.Document = this.FilteredDocument;
                                    this.FilteredDocument = null;
                                }
                                // Chunk loop runs when the filtered document exists, or on resume
                                // at state 3 or 4.
                                if (num == 3 || num == 4 || this.Document != null)
                                {
                                    if (num != 3 && num != 4)
                                    {
                                        // Set up once per run; skipped on resume so the counters
                                        // and Processed survive suspensions.
                                        this.Batch = new DocumentConnector.DocumentItem.CallCounterLogger();
                                        // The filtered document is only loaded here; the entries
                                        // in Results come from the per-chunk documents below.
                                        this.Owner.LoadXmlDocument(this.Document);
                                        this.Processed = new List<FieldDefinition>();
                                        this.Batch.Count = 0;
                                        // Total counts duplicates in Items, while the chunk
                                        // selection below never yields a field twice.
                                        this.Batch.Total = this.Items.Count;
                                    }
                                    // Each pass selects, fetches and loads one chunk. The loop
                                    // continues while Total > 0 and Processed holds fewer than the
                                    // distinct fields. With 20 fields all accepted by
                                    // ShouldIncludeField, chunks of 6, 6, 6 and 2 leave Total at
                                    // 14, 8, 2 and 0. With duplicates or a failed chunk, Total
                                    // cannot reach 0, and the Processed test ends the loop.
                                    do
                                    {
                                        try
                                        {
                                            try
                                            {
                                                // Selection is skipped on resume, since Chunk
                                                // already holds the fields awaiting their request.
                                                if (num != 3 && num != 4)
                                                {
                                                    this.Matched = 0;
                                                    this.Chunk = new List<FieldDefinition>();
                                                    // Except yields each remaining field once, in Items
                                                    // order, leaving out duplicates and anything already
                                                    // processed.
                                                    this.Remaining = this.Items.Except(this.Processed);
                                                    this.Enumerator = this.Remaining.GetEnumerator();
                                                    try
                                                    {
                                                        // Fields rejected by ShouldIncludeField still enter
                                                        // the chunk but do not count toward the limit. The
                                                        // sixth accepted field is added and then ends the
                                                        // chunk, so a chunk may be longer than six.
                                                        while (this.Enumerator.MoveNext())
                                                        {
                                                            this.Current = this.Enumerator.Current;
                                                            this.Chunk.Add(this.Current);
                                                            // Added to Processed before any request, so a field
                                                            // is never selected twice, even if its chunk later
                                                            // fails.
                                                            this.Processed.Add(this.Current);
                                                            if (this.Owner.ShouldIncludeField(this.Current))
                                                            {
                                                                this.Matched++;
                                                            }
                                                            if (this.Matched > 5)
                                                            {
                                                                break;
                                                            }
                                                            this.Current = null;
                                                        }
                                                    }
                                                    finally
                                                    {
                                                        // num is -1 whenever selection runs, so the
                                                        // enumerator is disposed after every selection.
                                                        if (num < 0 && this.Enumerator != null)
                                                        {
                                                            this.Enumerator.Dispose();
                                                        }
                                                    }
                                                    this.Enumerator = null;
                                                }
                                                // An empty chunk means no fields remain, so both
                                                // fetch steps are skipped.
                                                if (num == 3 || num == 4 || this.Chunk.Count > 0)
                                                {
                                                    if (num != 4)
                                                    {
                                                        TaskAwaiter<XmlDocument> awaiter4;
                                                        if (num != 3)
                                                        {
                                                            // Property XML for only this chunk's fields.
                                                            awaiter4 = this.Owner.GetPropertiesXmlAsync(this.Chunk).GetAwaiter();
                                                            if (!awaiter4.IsCompleted)
                                                            {
                                                                this.State = num = 3;
                                                                this.DocumentAwaiter = awaiter4;
                                                                DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                                                this.Builder.AwaitUnsafeOnCompleted(ref awaiter4, ref stateMachine);
                                                                return;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            awaiter4 = this.DocumentAwaiter;
                                                            this.DocumentAwaiter = default(TaskAwaiter<XmlDocument>);
                                                            this.State = num = -1;
                                                        }
                                                        this.ChunkResult = awaiter4.GetResult();
                                                        this.ChunkDocument = this.ChunkResult;
                                                        this.ChunkResult = null;
                                                    }
                                                    // A null chunk document skips metadata loading, but
                                                    // the chunk still counts as handled and lowers Total
                                                    // below.
                                                    if (num == 4 || this.ChunkDocument != null)
                                                    {
                                                        TaskAwaiter awaiter5;
                                                        if (num != 4)
                                                        {
                                                            // Chunk metadata goes into the same Results
                                                            // dictionary used by every other chunk.
                                                            awaiter5 = this.Owner.LoadMetadataAsync(this.ChunkDocument, this.Results).GetAwaiter();
                                                            if (!awaiter5.IsCompleted)
                                                            {
                                                                this.State = num = 4;
                                                                this.VoidAwaiter = awaiter5;
                                                                DocumentConnector.DocumentItem.DocumentLookupStateMachine stateMachine = this;
                                                                this.Builder.AwaitUnsafeOnCompleted(ref awaiter5, ref stateMachine);
                                                                return;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            awaiter5 = this.VoidAwaiter;
                                                            this.VoidAwaiter = default(TaskAwaiter);
                                                            this.State = num = -1;
                                                        }
                                                        awaiter5.GetResult();
                                                    }
                                                    // Reached only when the chunk finished without an
                                                    // exception; a failed chunk leaves Total unchanged.
                                                    this.Batch.Total -= this.Chunk.Count;
                                                    this.ChunkDocument = null;
                                                }
                                                this.Chunk = null;
                                                this.Remaining = null;
                                            }
                                            catch (Exception exception)
                                            {
                                                // A failure in one chunk is logged with the item
                                                // URL, or a fallback text, and the message; the loop
                                                // then moves on to the next chunk.
                                                this.CaughtError = exception;
                                                Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.epk(), Resources.ResourceStrings.etg(), new string[]
                                                {
                                                    this.Owner.serverRelativeUrl ?? Resources.ResourceStrings.eue(),
                                                    this.CaughtError.Message
                                                });
                                            }
                                        }
                                        finally
                                        {
                                            // num is 3 or 4 while suspending, so LogCount runs
                                            // once per finished iteration, not on each suspension.
                                            if (num < 0)
                                            {
                                                Diagnostics2.LogHost.Execute(new Action(this.Batch.LogCount));
                                            }
                                        }
                                    }
                                    while (this.Batch.Total > 0 && this.Processed.Count < this.Items.Distinct().Count());
                                    // Loop state is dropped once all chunks are done; Filter and
                                    // FilteredItems are cleared just after.
                                    this.Batch = null;
                                    this.Processed = null;
                                }
                                this.Filter = null;
                                this.FilteredItems = null;
                            }
                            this.Document = null;
                        }
                        catch (SoapException ex)
                        {
                            // SOAP faults from any step are logged with the URL and the fault
                            // detail text, each replaced by a fallback text when null. Results is
                            // still returned.
                            this.SoapFault = ex;
                            Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.epk(), Resources.ResourceStrings.etg(), new string[]
                            {
                                this.Owner.serverRelativeUrl ?? Resources.ResourceStrings.euf(),
                                this.SoapFault?.Detail?.InnerText ?? Resources.ResourceStrings.epn()
                            });
                        }
                        catch (Exception ex2)
                        {
                            // Any other failure is logged with its message alone.
                            this.LastError = ex2;
                            Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.epk(), Resources.ResourceStrings.etg(), new string[]
                            {
                                this.LastError.Message
                            });
                        }
                        // Results is returned as filled so far, including after an error was
                        // logged above.
                        result = this.Results;
                    }
                    catch (Exception exception2)
                    {
                        // Reached only if code outside the inner handlers throws, such as the
                        // error logging itself; the caller's task then faults.
                        this.State = -2;
                        this.Builder.SetException(exception2);
                        return;
                    }
                    // -2 marks completion before SetResult completes the caller's task.
                    this.State = -2;
                    this.Builder.SetResult(result);
                }

                /// <summary>
                /// Left empty; the builder always works with this same instance through the ref
                /// passed to AwaitUnsafeOnCompleted.
                /// </summary>
                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Creates a SiteMetadataLoader for the owner's Source, awaits its MountAsync2, and
            /// returns the loader. On any exception it logs the message and returns null, so a null
            /// result means the mount failed.
            /// </summary>
            internal sealed class AsFolderStateMachine : IAsyncStateMachine
            {
                public int State;

                public AsyncTaskMethodBuilder<SiteMetadataLoader> Builder;

                public DocumentConnector.DocumentItem Owner;

                /// <summary>
                /// Created on a fresh start and kept across the one possible suspension, so it can
                /// be returned afterward.
                /// </summary>
                private SiteMetadataLoader Site;

                private Exception Error;

                private TaskAwaiter Awaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    int num = this.State;
                    SiteMetadataLoader result;
                    try
                    {
                        try
                        {
                            TaskAwaiter awaiter;
                            // State 0 is the only resume point; any other value starts fresh.
                            if (num != 0)
                            {
                                this.Site = new SiteMetadataLoader(this.Owner.Source);
                                awaiter = this.Site.MountAsync2().GetAwaiter();
                                if (!awaiter.IsCompleted)
                                {
                                    this.State = num = 0;
                                    this.Awaiter = awaiter;
                                    DocumentConnector.DocumentItem.AsFolderStateMachine stateMachine = this;
                                    this.Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                    return;
                                }
                            }
                            else
                            {
                                awaiter = this.Awaiter;
                                this.Awaiter = default(TaskAwaiter);
                                this.State = num = -1;
                            }
                            // GetResult rethrows a failed mount, which the catch below turns into
                            // a logged error and a null result.
                            awaiter.GetResult();
                            result = this.Site;
                        }
                        catch (Exception ex)
                        {
                            this.Error = ex;
                            Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.epk(), Resources.ResourceStrings.eud(), new string[]
                            {
                                this.Error.Message
                            });
                            result = null;
                        }
                    }
                    catch (Exception exception)
                    {
                        this.State = -2;
                        this.Builder.SetException(exception);
                        return;
                    }
                    this.State = -2;
                    this.Builder.SetResult(result);
                }

                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Lists the attachments of the owner's item through the Lists SOAP client and wraps
            /// each returned element in a RemoteFile. Items in survey lists get an empty list
            /// without a request. SOAP and other errors are logged, and the attachments gathered so
            /// far are returned.
            /// </summary>
            internal sealed class AttachmentFetchStateMachine : IAsyncStateMachine
            {
                public int State;

                public AsyncTaskMethodBuilder<IList<RemoteFile>> Builder;

                public DocumentConnector.DocumentItem Owner;

                /// <summary>
                /// Created on a fresh start; it is also the value returned when no request is made
                /// or the request fails.
                /// </summary>
                private List<RemoteFile> Attachments;

                /// <summary>
                /// Built from Owner.Client2 cast to ISoapRequestConfigurator and disposed in the
                /// finally below, once the method is no longer suspended.
                /// </summary>
                private Pelvera.SharePoint.Core.ListManagement.Lists ListClient;

                private XmlNode Node;

                private XmlNode NodeResult;

                private IEnumerator NodeEnumerator;

                private XmlElement Element;

                private SoapException SoapFault;

                private Exception Error;

                private TaskAwaiter<XmlNode> NodeAwaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    int num = this.State;
                    IList<RemoteFile> result;
                    try
                    {
                        if (num != 0)
                        {
                            this.Attachments = new List<RemoteFile>();
                        }
                        try
                        {
                            // Survey lists skip the request. On resume from state 0, the base type
                            // is not checked again.
                            if (num == 0 || this.Owner.Source.ParentList.BaseType != SPBaseType.Survey)
                            {
                                if (num != 0)
                                {
                                    this.ListClient = new Pelvera.SharePoint.Core.ListManagement.Lists((ISoapRequestConfigurator)this.Owner.Client2);
                                }
                                try
                                {
                                    TaskAwaiter<XmlNode> awaiter;
                                    if (num != 0)
                                    {
                                        // Service URL is the web URL followed by a fixed resource
                                        // suffix.
                                        this.ListClient.Url = this.Owner.Source.Web.Url + Resources.ResourceStrings.ejj();
                                        // The attachment request is keyed by the parent list Id
                                        // and the item Id.
                                        awaiter = ListsHelper.GetAttachmentCollectionAsync(this.ListClient, this.Owner.Source.ParentList.Id, this.Owner.Source.Id).GetAwaiter();
                                        if (!awaiter.IsCompleted)
                                        {
                                            this.State = num = 0;
                                            this.NodeAwaiter = awaiter;
                                            DocumentConnector.DocumentItem.AttachmentFetchStateMachine stateMachine = this;
                                            this.Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                            return;
                                        }
                                    }
                                    else
                                    {
                                        awaiter = this.NodeAwaiter;
                                        this.NodeAwaiter = default(TaskAwaiter<XmlNode>);
                                        this.State = num = -1;
                                    }
                                    this.NodeResult = awaiter.GetResult();
                                    this.Node = this.NodeResult;
                                    this.NodeResult = null;
                                    // A null node leaves the list empty.
                                    if (this.Node != null)
                                    {
                                        this.NodeEnumerator = this.Node.GetEnumerator();
                                        try
                                        {
                                            while (this.NodeEnumerator.MoveNext())
                                            {
                                                // Each child is cast to XmlElement. A child of
                                                // another node type throws InvalidCastException,
                                                // which the general handler logs, keeping the
                                                // attachments added before it.
                                                this.Element = (XmlElement)this.NodeEnumerator.Current;
                                                this.Attachments.Add(new RemoteFile(this.Owner.Source, this.Element));
                                                this.Element = null;
                                            }
                                        }
                                        finally
                                        {
                                            // num is -1 here, because no await happens inside the
                                            // loop, so the enumerator is disposed whenever it
                                            // implements IDisposable.
                                            if (num < 0)
                                            {
                                                IDisposable disposable = this.NodeEnumerator as IDisposable;
                                                if (disposable != null)
                                                {
                                                    disposable.Dispose();
                                                }
                                            }
                                        }
                                        this.NodeEnumerator = null;
                                    }
                                    this.Node = null;
                                }
                                finally
                                {
                                    // num is 0 only while suspended on the attachment request. The
                                    // client stays open then and is disposed only once the request
                                    // has completed or failed.
                                    if (num < 0 && this.ListClient != null)
                                    {
                                        this.ListClient.Dispose();
                                    }
                                }
                                this.ListClient = null;
                            }
                        }
                        catch (SoapException ex)
                        {
                            this.SoapFault = ex;
                            // The parent list Id is passed as the log entry's Guid; the item name
                            // and fault detail fall back to empty strings.
                            Diagnostics2.LogHost.GetLogger().WriteError(this.Owner.Source.ParentList.Id, Resources.ResourceStrings.epk(), Resources.ResourceStrings.euc(), new string[]
                            {
                                this.Owner.Source.Web.Url,
                                this.Owner.Source.Id,
                                this.Owner.Source.Name ?? string.Empty,
                                this.SoapFault.Detail?.InnerText ?? string.Empty,
                                this.SoapFault.Message
                            });
                        }
                        catch (Exception ex2)
                        {
                            this.Error = ex2;
                            Diagnostics2.LogHost.GetLogger().WriteError(this.Owner.Source.ParentList.Id, Resources.ResourceStrings.epk(), Resources.ResourceStrings.euc(), new string[]
                            {
                                this.Owner.Source.Web.Url,
                                this.Owner.Source.Id,
                                this.Owner.Source.Name ?? string.Empty,
                                this.Error.Message
                            });
                        }
                        // Returned as is; after a failure it holds whatever was added before the
                        // error.
                        result = this.Attachments;
                    }
                    catch (Exception exception)
                    {
                        this.State = -2;
                        this.Builder.SetException(exception);
                        return;
                    }
                    this.State = -2;
                    this.Builder.SetResult(result);
                }

                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Pairs a field list with the DocumentItem whose ShouldIncludeField and
            /// GetPropertiesXmlAsync act on it; BatchProcessor reaches both through
            /// AttributeMerger.ItemsHolder.
            /// </summary>
            internal sealed class ItemListHolder
            {
                public IList<FieldDefinition> Items;

                public DocumentConnector.DocumentItem Owner;
            }

            /// <summary>
            /// Keeps a target XmlDocument that later property documents are merged into, plus the
            /// field list they came from.
            /// </summary>
            internal sealed class AttributeMerger
            {
                public XmlDocument Document;

                public DocumentConnector.DocumentItem.ItemListHolder ItemsHolder;

                /// <summary>
                /// Copies each attribute of e's innermost element (LastChild three levels down)
                /// that Document's matching element lacks. For example, with target attributes a, b
                /// and source b, c, only c is appended and 3 is returned. Both documents need that
                /// depth or a NullReferenceException follows. The signature matches
                /// Func&lt;XmlDocument, int&gt;.
                /// </summary>
                internal int MergeAttributes(XmlDocument e)
                {
                    XmlAttributeCollection attributes = this.Document.LastChild.LastChild.LastChild.Attributes;
                    XmlAttributeCollection attributes2 = e.LastChild.LastChild.LastChild.Attributes;
                    foreach (XmlAttribute xmlAttribute in attributes2.Cast<XmlAttribute>())
                    {
                        // Lookup by qualified Name; an attribute already present keeps its own
                        // value and is not overwritten.
                        bool flag = attributes[xmlAttribute.Name] == null;
                        if (flag)
                        {
                            // The copy is created by Document because an attribute from e belongs
                            // to another document and cannot be appended directly.
                            XmlAttribute xmlAttribute2 = this.Document.CreateAttribute(xmlAttribute.Prefix, xmlAttribute.LocalName, xmlAttribute.NamespaceURI);
                            xmlAttribute2.Value = xmlAttribute.Value;
                            attributes.Append(xmlAttribute2);
                        }
                    }
                    // Returns the attribute count after merging, not the number added.
                    return attributes.Count;
                }
            }

            /// <summary>
            /// Fetches the next chunk of ItemsHolder.Items not yet in Processed and records it as
            /// done; repeated calls walk the fields until a null result.
            /// </summary>
            internal sealed class BatchProcessor
            {
                /// <summary>
                /// Fields already fetched; it grows only after a chunk's request succeeds.
                /// </summary>
                public List<FieldDefinition> Processed;

                public DocumentConnector.DocumentItem.AttributeMerger Merger;

                [AsyncStateMachine(typeof(DocumentConnector.DocumentItem.BatchProcessor.BatchProcessStateMachine))]
                [DebuggerStepThrough]
                internal Task<XmlDocument> ProcessBatchAsync()
                {
                    // The machine starts at State -1; Start runs MoveNext synchronously up to the
                    // first incomplete await, and the builder's Task is returned.
                    DocumentConnector.DocumentItem.BatchProcessor.BatchProcessStateMachine stateMachine = new DocumentConnector.DocumentItem.BatchProcessor.BatchProcessStateMachine();
                    stateMachine.Owner = this;
                    stateMachine.Builder = AsyncTaskMethodBuilder<XmlDocument>.Create();
                    stateMachine.State = -1;
                    AsyncTaskMethodBuilder<XmlDocument> builder = stateMachine.Builder;
                    builder.Start<DocumentConnector.DocumentItem.BatchProcessor.BatchProcessStateMachine>(ref stateMachine);
                    return stateMachine.Builder.Task;
                }

                internal sealed class BatchProcessStateMachine : IAsyncStateMachine
                {
                    public int State;

                    public AsyncTaskMethodBuilder<XmlDocument> Builder;

                    public DocumentConnector.DocumentItem.BatchProcessor Owner;

                    private int Matched;

                    private List<FieldDefinition> Chunk;

                    private IEnumerable<FieldDefinition> Remaining;

                    private IEnumerator<FieldDefinition> Enumerator;

                    private FieldDefinition Current;

                    private XmlDocument Result;

                    private XmlDocument ChunkResult;

                    private TaskAwaiter<XmlDocument> Awaiter;

                    void IAsyncStateMachine.MoveNext()
                    {
                        int num = this.State;
                        XmlDocument result;
                        try
                        {
                            // On a fresh start the chunk is selected; on resume from state 0 the
                            // saved Chunk is reused.
                            if (num != 0)
                            {
                                this.Matched = 0;
                                this.Chunk = new List<FieldDefinition>();
                                // Fields and their DocumentItem are reached through
                                // Merger.ItemsHolder, so Merger must be set before the call.
                                this.Remaining = this.Owner.Merger.ItemsHolder.Items.Except(this.Owner.Processed);
                                this.Enumerator = this.Remaining.GetEnumerator();
                                try
                                {
                                    // Same chunk rule as the metadata lookup: the sixth field
                                    // accepted by ShouldIncludeField ends the chunk, and rejected
                                    // fields still join it. Unlike there, nothing is marked
                                    // processed during selection.
                                    while (this.Enumerator.MoveNext())
                                    {
                                        this.Current = this.Enumerator.Current;
                                        this.Chunk.Add(this.Current);
                                        if (this.Owner.Merger.ItemsHolder.Owner.ShouldIncludeField(this.Current))
                                        {
                                            this.Matched++;
                                        }
                                        if (this.Matched > 5)
                                        {
                                            break;
                                        }
                                        this.Current = null;
                                    }
                                }
                                finally
                                {
                                    if (num < 0 && this.Enumerator != null)
                                    {
                                        this.Enumerator.Dispose();
                                    }
                                }
                                this.Enumerator = null;
                            }
                            // With no remaining fields the result is null, which signals that
                            // every field has been fetched.
                            if (num == 0 || this.Chunk.Count > 0)
                            {
                                TaskAwaiter<XmlDocument> awaiter;
                                if (num != 0)
                                {
                                    awaiter = this.Owner.Merger.ItemsHolder.Owner.GetPropertiesXmlAsync(this.Chunk).GetAwaiter();
                                    if (!awaiter.IsCompleted)
                                    {
                                        this.State = num = 0;
                                        this.Awaiter = awaiter;
                                        DocumentConnector.DocumentItem.BatchProcessor.BatchProcessStateMachine stateMachine = this;
                                        this.Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                        return;
                                    }
                                }
                                else
                                {
                                    awaiter = this.Awaiter;
                                    this.Awaiter = default(TaskAwaiter<XmlDocument>);
                                    this.State = num = -1;
                                }
                                this.ChunkResult = awaiter.GetResult();
                                this.Result = this.ChunkResult;
                                this.ChunkResult = null;
                                // Processed is extended only after GetResult succeeds, so a failed
                                // request leaves the same fields to be picked again on the next
                                // call.
                                this.Owner.Processed.AddRange(this.Chunk);
                                result = this.Result;
                            }
                            else
                            {
                                result = null;
                            }
                        }
                        catch (Exception exception)
                        {
                            // There is no handler here, so any exception faults the returned task
                            // instead of being logged.
                            this.State = -2;
                            this.Builder.SetException(exception);
                            return;
                        }
                        this.State = -2;
                        this.Builder.SetResult(result);
                    }

                    [DebuggerHidden]
                    void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                    {
                    }
                }
            }

            internal sealed partial class GetItemPropertiesXmlStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// Same convention as the other machines: negative on a fresh start, the await
                /// number while suspended, -2 when done.
                /// </summary>
                public int State;

                /// <summary>
                /// Completes a string-valued task for the caller.
                /// </summary>
                public AsyncTaskMethodBuilder<string> Builder;

                /// <summary>
                /// Fields whose property XML is requested.
                /// </summary>
                public IList<FieldDefinition> Items;

                public DocumentConnector.DocumentItem Owner;

                /// <summary>
                /// Shares Items and Owner with the merger and batch helpers through one holder.
                /// </summary>
                private DocumentConnector.DocumentItem.ItemListHolder ItemsHolder;

                private DocumentConnector.DocumentItem.AttributeMerger Merger;

                private IList<FieldDefinition> ItemsCopy;

                private DocumentConnector.DocumentItem.ItemListHolder OtherHolder;

                private XmlDocument Document;

                private DocumentConnector.DocumentItem.AttributeMerger OtherMerger;

                private XmlDocument OtherDocument;

                /// <summary>
                /// Chunk fetcher whose Processed list tracks progress across calls.
                /// </summary>
                private DocumentConnector.DocumentItem.BatchProcessor Batch;

                private int Count;

                /// <summary>
                /// Same signature as BatchProcessor.ProcessBatchAsync.
                /// </summary>
                private Func<Task<XmlDocument>> Fetcher;

                /// <summary>
                /// Same signature as AttributeMerger.MergeAttributes, which returns the merged
                /// attribute count.
                /// </summary>
                private Func<XmlDocument, int> Counter;

                private XmlDocument ResultDocument;

                private DocumentConnector.DocumentItem.AttributeMerger SecondMerger;

                private XmlDocument ThirdDocument;

                private XmlDocument FourthDocument;

                private Exception Error;

                /// <summary>
                /// Pending field-list awaiter while suspended.
                /// </summary>
                private TaskAwaiter<IList<FieldDefinition>> ItemsAwaiter;

                /// <summary>
                /// Pending property-document awaiter while suspended.
                /// </summary>
                private TaskAwaiter<XmlDocument> DocumentAwaiter;
            }
        }
    }
}
