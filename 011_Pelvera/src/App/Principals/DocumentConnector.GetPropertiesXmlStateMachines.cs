/*
 * Builds the properties XML for a document item in two async steps, each written out as an
 * explicit state machine that suspends at every await and resumes through MoveNext.
 * GetPropertiesXmlStateMachine loads the field list if none was given and sends one list-items
 * request through a Lists client. It returns the response as an XmlDocument, or null after logging
 * a failure, and a SOAP fault naming a list-view threshold or backing-storage error sets
 * IsLookupThresholdCaused on the source context. GetItemPropertiesXmlStateMachine calls
 * Owner.GetPropertiesXmlAsync unless that flag is already set. When the flag is set and no
 * document came back, it fetches batches and merges them into one document, then returns that
 * document's OuterXml. The small classes below hold captured values for logging delegates and for
 * predicates that match field titles and column indexes.
 */
using System.Web.Services.Protocols;
using System.Xml;
using App.Helpers;
using Diagnostics2;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        private sealed partial class DocumentItem : DocumentConnector.CacheBase, DocumentConnector.ICacheSource<System.Xml.XmlNode>
        {
            internal sealed partial class GetItemPropertiesXmlStateMachine : System.Runtime.CompilerServices.IAsyncStateMachine
            {
                /// <summary>
                /// Step numbers for the jump loop in MoveNext. They start at 10 so they never
                /// collide with the resume states 0 to 3 that State holds while the method is
                /// suspended.
                /// </summary>
                private const int StepItemsLoaded = 10;
                private const int StepLoadProperties = 11;
                private const int StepPropertiesLoaded = 12;
                private const int StepApplyDocument = 13;
                private const int StepFirstBatchLoaded = 14;
                private const int StepNextBatch = 15;
                private const int StepBatchLoaded = 16;

                /// <inheritdoc />
                void System.Runtime.CompilerServices.IAsyncStateMachine.MoveNext()
                {
                    // State is set to -1 after each resume and to -2 on completion. Values 0 to 3
                    // mean a resume after the matching await suspended.
                    int num = this.State;
                    string result = null;
                    try
                    {
                        // The unsigned cast turns negative states into large values, so -1
                        // (4294967295 as uint) and any value above 3 take this branch. The holder
                        // is built only on a fresh start and is reused after each resume.
                        if ((uint)num > 3U)
                        {
                            // The holder takes the caller's Items and Owner as they are; a null
                            // Items makes the default step fetch the field list before anything
                            // else.
                            this.ItemsHolder = new DocumentConnector.DocumentItem.ItemListHolder();
                            this.ItemsHolder.Items = this.Items;
                            this.ItemsHolder.Owner = this.Owner;
                        }
                        try
                        {
                            System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>> awaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>>);
                            System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument> awaiter2 = default(System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>);
                            DocumentConnector.DocumentItem.GetItemPropertiesXmlStateMachine other;
                            // step starts at the saved state, so a resume lands on cases 0 to 3
                            // and a fresh start falls through to default. Each case sets the next
                            // step and breaks, and finished ends the loop once result is set.
                            int step = num;
                            bool finished = false;
                            while (!finished)
                            {
                                switch (step)
                                {
                                    // Resuming after the field-list await: the parked awaiter
                                    // moves back to a local, its field is reset to default, and
                                    // State returns to -1 before the result is read. Cases 1 to 3
                                    // do the same for the document awaits that suspended at steps
                                    // 11, 13 and 15.
                                    case 0:
                                        awaiter = this.ItemsAwaiter;
                                        this.ItemsAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>>);
                                        this.State = num = -1;
                                        step = StepItemsLoaded;
                                        break;
                                    case 1:
                                        awaiter2 = this.DocumentAwaiter;
                                        this.DocumentAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>);
                                        this.State = num = -1;
                                        step = StepPropertiesLoaded;
                                        break;
                                    case 2:
                                        awaiter2 = this.DocumentAwaiter;
                                        this.DocumentAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>);
                                        this.State = num = -1;
                                        step = StepFirstBatchLoaded;
                                        break;
                                    case 3:
                                        awaiter2 = this.DocumentAwaiter;
                                        this.DocumentAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>);
                                        this.State = num = -1;
                                        step = StepBatchLoaded;
                                        break;
                                    // Stores the fetched field list on Merger.ItemsHolder, which
                                    // is the same object as this.ItemsHolder, so later steps and
                                    // the batch processor see the list. The temporaries are
                                    // cleared so the machine keeps no extra references between
                                    // suspensions.
                                    case StepItemsLoaded:
                                        this.ItemsCopy = awaiter.GetResult();
                                        this.OtherHolder = this.Merger.ItemsHolder;
                                        this.OtherHolder.Items = this.ItemsCopy;
                                        this.ItemsCopy = null;
                                        this.OtherHolder = null;
                                        step = StepLoadProperties;
                                        break;
                                    case StepLoadProperties:
                                        // Once the threshold flag is set on the source context,
                                        // the full properties request is skipped and Document
                                        // stays null, which sends StepApplyDocument into the batch
                                        // path. GetPropertiesXmlStateMachine below sets this flag
                                        // when a SOAP fault reports a list-view threshold or
                                        // backing-storage error.
                                        if (this.Owner.Source.Context.IsLookupThresholdCaused)
                                        {
                                            this.Document = null;
                                            step = StepApplyDocument;
                                            break;
                                        }
                                        // The same suspension pattern is used at every await here.
                                        // If the awaiter is not complete, the machine records the
                                        // resume state, parks the awaiter in a field, registers
                                        // itself as the continuation with the builder and returns;
                                        // the builder later calls MoveNext, which enters the
                                        // matching case 0 to 3. An awaiter that is already
                                        // complete continues straight to the next step.
                                        awaiter2 = this.Owner.GetPropertiesXmlAsync(this.Merger.ItemsHolder.Items).GetAwaiter();
                                        if (!awaiter2.IsCompleted)
                                        {
                                            this.State = num = 1;
                                            this.DocumentAwaiter = awaiter2;
                                            other = this;
                                            this.Builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>, DocumentConnector.DocumentItem.GetItemPropertiesXmlStateMachine>(ref awaiter2, ref other);
                                            return;
                                        }
                                        step = StepPropertiesLoaded;
                                        break;
                                    case StepPropertiesLoaded:
                                        // The returned document may be null; it is kept as is and
                                        // decides the branch taken in StepApplyDocument.
                                        this.OtherDocument = awaiter2.GetResult();
                                        this.Document = this.OtherDocument;
                                        this.OtherDocument = null;
                                        step = StepApplyDocument;
                                        break;
                                    // Hands the document, possibly null, to the merger. The direct
                                    // return is taken when a document exists or the threshold flag
                                    // is clear, so only a null document together with a set flag
                                    // reaches batching. For example, flag set and Document null
                                    // goes to batches, while flag set and a document present
                                    // returns that document's OuterXml.
                                    case StepApplyDocument:
                                        this.OtherMerger = this.Merger;
                                        this.OtherMerger.Document = this.Document;
                                        this.Document = null;
                                        this.OtherMerger = null;
                                        if (this.Merger.Document != null || !this.Owner.Source.Context.IsLookupThresholdCaused)
                                        {
                                            result = this.Merger.Document.OuterXml;
                                            finished = true;
                                            break;
                                        }
                                        // Batch path: Count captures the field count once, before
                                        // any batch runs, and Processed starts empty. Fetcher and
                                        // Counter bind ProcessBatchAsync and MergeAttributes, and
                                        // each later round calls them through these stored
                                        // delegates.
                                        this.Batch = new DocumentConnector.DocumentItem.BatchProcessor();
                                        this.Batch.Merger = this.Merger;
                                        this.Count = this.Batch.Merger.ItemsHolder.Items.Count;
                                        this.Batch.Processed = new System.Collections.Generic.List<FieldDefinition>();
                                        this.Fetcher = new System.Func<System.Threading.Tasks.Task<System.Xml.XmlDocument>>(this.Batch.ProcessBatchAsync);
                                        this.Counter = new System.Func<System.Xml.XmlDocument, int>(this.Batch.Merger.MergeAttributes);
                                        awaiter2 = this.Fetcher().GetAwaiter();
                                        if (!awaiter2.IsCompleted)
                                        {
                                            this.State = num = 2;
                                            this.DocumentAwaiter = awaiter2;
                                            other = this;
                                            this.Builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>, DocumentConnector.DocumentItem.GetItemPropertiesXmlStateMachine>(ref awaiter2, ref other);
                                            return;
                                        }
                                        step = StepFirstBatchLoaded;
                                        break;
                                    // The first batch becomes the merger's Document as it is,
                                    // without MergeAttributes; only later batches are merged into
                                    // it at StepBatchLoaded.
                                    case StepFirstBatchLoaded:
                                        this.ResultDocument = awaiter2.GetResult();
                                        this.SecondMerger = this.Batch.Merger;
                                        this.SecondMerger.Document = this.ResultDocument;
                                        this.ResultDocument = null;
                                        this.SecondMerger = null;
                                        step = StepNextBatch;
                                        break;
                                    // Requests the next batch; this step repeats until the test at
                                    // StepBatchLoaded stops the loop.
                                    case StepNextBatch:
                                        awaiter2 = this.Fetcher().GetAwaiter();
                                        if (!awaiter2.IsCompleted)
                                        {
                                            this.State = num = 3;
                                            this.DocumentAwaiter = awaiter2;
                                            other = this;
                                            this.Builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlDocument>, DocumentConnector.DocumentItem.GetItemPropertiesXmlStateMachine>(ref awaiter2, ref other);
                                            return;
                                        }
                                        step = StepBatchLoaded;
                                        break;
                                    // Each non-null batch is merged through Counter, whose int
                                    // return value is ignored, and another round follows while
                                    // Processed holds fewer entries than Count. A null batch ends
                                    // the loop at once. For example, with Count 3 the loop goes on
                                    // after a merge that leaves Processed at 2 and stops when it
                                    // reaches 3; the result is then the merged document's
                                    // OuterXml.
                                    case StepBatchLoaded:
                                        this.FourthDocument = awaiter2.GetResult();
                                        this.ThirdDocument = this.FourthDocument;
                                        this.FourthDocument = null;
                                        if (this.ThirdDocument != null)
                                        {
                                            this.Counter(this.ThirdDocument);
                                            this.ThirdDocument = null;
                                            if (this.Batch.Processed.Count < this.Count)
                                            {
                                                step = StepNextBatch;
                                                break;
                                            }
                                        }
                                        result = this.Batch.Merger.Document.OuterXml;
                                        finished = true;
                                        break;
                                    // Fresh start: a new AttributeMerger shares this.ItemsHolder.
                                    // When the caller already supplied Items, the field-list fetch
                                    // is skipped and the properties step runs directly; otherwise
                                    // Source.Context.Fields is awaited first.
                                    default:
                                        this.Merger = new DocumentConnector.DocumentItem.AttributeMerger();
                                        this.Merger.ItemsHolder = this.ItemsHolder;
                                        if (this.Merger.ItemsHolder.Items != null)
                                        {
                                            step = StepLoadProperties;
                                            break;
                                        }
                                        awaiter = this.Owner.Source.Context.Fields.GetAwaiter();
                                        if (!awaiter.IsCompleted)
                                        {
                                            this.State = num = 0;
                                            this.ItemsAwaiter = awaiter;
                                            other = this;
                                            this.Builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>>, DocumentConnector.DocumentItem.GetItemPropertiesXmlStateMachine>(ref awaiter, ref other);
                                            return;
                                        }
                                        step = StepItemsLoaded;
                                        break;
                                }
                            }
                        }
                        catch (System.Exception ex2)
                        {
                            // Any failure in the steps above is logged with the context id, web
                            // URL, source id, source name (empty when null) and message. The task
                            // then completes with string.Empty instead of faulting.
                            this.Error = ex2;
                            LogHost.GetLogger().WriteError(this.Owner.Source.Context.Id, ResourceStrings.LogCategory(), ResourceStrings.ItemPropertiesErrorFormat(), new string[]
                            {
                            this.Owner.Source.Web.Url,
                            this.Owner.Source.Id,
                            this.Owner.Source.Name ?? string.Empty,
                            this.Error.Message
                            });
                            result = string.Empty;
                        }
                    }
                    catch (System.Exception ex3)
                    {
                        // Reached only if something outside the inner handler throws, such as the
                        // logging call itself, and the task faults with that exception. State -2
                        // marks the machine as finished.
                        this.State = -2;
                        this.Builder.SetException(ex3);
                        return;
                    }
                    // Normal completion, which includes the logged-failure case, sets State to -2
                    // and publishes result.
                    this.State = -2;
                    this.Builder.SetResult(result);
                }

                /// <inheritdoc />
                [System.Diagnostics.DebuggerHidden]
                void System.Runtime.CompilerServices.IAsyncStateMachine.SetStateMachine(System.Runtime.CompilerServices.IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Captures a list title and an item count so WriteCount can be passed as a
            /// parameterless Action. It logs under Guid.Empty rather than a context id.
            /// </summary>
            internal sealed class CountLogger
            {
                public string listTitle;

                public int itemCount;

                /// <summary>
                /// Formats itemCount with ItemCountFormat first, then passes it after listTitle as
                /// the second argument to ListItemsLogFormat.
                /// </summary>
                internal void WriteCount() => LogHost.GetLogger().WriteLine(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ListItemsLogFormat(), new string[]
            {listTitle, string.Format(ResourceStrings.ItemCountFormat(), itemCount)});
            }

            /// <summary>
            /// Fetches list items for the owner in one request. The task result is the response as
            /// an XmlDocument, or null after a WebException, SoapException or other exception has
            /// been logged. Resume states are 0 for the field-list await and 1 for the list-items
            /// await.
            /// </summary>
            internal sealed class GetPropertiesXmlStateMachine : System.Runtime.CompilerServices.IAsyncStateMachine
            {
                /// <summary>
                /// Holds 0 or 1 while suspended at the matching await, -1 while running and -2 once
                /// the result or exception is set.
                /// </summary>
                public int state;

                public System.Runtime.CompilerServices.AsyncTaskMethodBuilder<System.Xml.XmlDocument> builder;

                /// <summary>
                /// The field list to request; when it is null on a fresh start, it is loaded from
                /// Source.Context.Fields and written back here.
                /// </summary>
                public System.Collections.Generic.IList<FieldDefinition> items;

                public DocumentConnector.DocumentItem owner;

                /// <summary>
                /// Created on a fresh start and kept across resumes; its listTitle also labels the
                /// error log entries in this method.
                /// </summary>
                private DocumentConnector.DocumentItem.CountLogger countLogger;
                private System.Collections.Generic.Dictionary<string, int> columnIndexes;
                /// <summary>
                /// Owner document for the three elements below. The elements are created from it
                /// but not appended to it; they are passed to GetListItemsAsync as separate
                /// arguments.
                /// </summary>
                private System.Xml.XmlDocument requestDocument;
                private System.Xml.XmlElement viewFieldsElement;
                private System.Xml.XmlElement queryElement;
                private System.Xml.XmlElement rowLimitElement;
                private string titleText;
                private System.Text.StringBuilder titleBuilder;
                private System.Collections.Generic.IList<FieldDefinition> itemsResult;
                /// <summary>
                /// Held in a field so the finally block can dispose it. The loop contains no await,
                /// so it always runs to the end within a single MoveNext call.
                /// </summary>
                private System.Collections.Generic.IEnumerator<FieldDefinition> itemEnumerator;
                private FieldDefinition currentItem;
                private Pelvera.SharePoint.Core.ListManagement.Lists listsClient;
                private System.Xml.XmlNode responseNode;
                private System.Xml.XmlDocument resultDocument;
                private System.Xml.XmlNode resultNode;
                /// <summary>
                /// Caught exceptions are stored in fields before logging, in the same way locals
                /// are held in fields elsewhere in the machine.
                /// </summary>
                private System.Net.WebException webError;
                private System.Web.Services.Protocols.SoapException soapError;
                private System.Xml.XmlDocument faultDocument;
                private System.Xml.XmlElement faultElement;
                private System.Exception genericError;
                /// <summary>
                /// Parked awaiters, set only while the machine is suspended and reset to default on
                /// resume.
                /// </summary>
                private System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>> itemsAwaiter;
                private System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlNode> nodeAwaiter;

                /// <inheritdoc />
                void System.Runtime.CompilerServices.IAsyncStateMachine.MoveNext()
                {
                    int num = this.state;
                    System.Xml.XmlDocument result = null;
                    // loaded turns true only after the response is parsed into result. Every catch
                    // path leaves it false, so the final block logs the count and returns null.
                    bool loaded = false;
                    try
                    {
                        DocumentConnector.DocumentItem.GetPropertiesXmlStateMachine other;
                        // Uses the same unsigned test as the other machine, with only 0 and 1 as
                        // resume states. Any other value builds a new CountLogger titled with
                        // serverRelativeUrl, or with UnnamedList when that is null.
                        if ((uint)num > 1U)
                        {
                            this.countLogger = new DocumentConnector.DocumentItem.CountLogger();
                            this.countLogger.listTitle = (this.owner.serverRelativeUrl ?? ResourceStrings.UnnamedList());
                            this.countLogger.itemCount = 0;
                        }
                        try
                        {
                            // State 1 skips all request building and goes straight to reading the
                            // list-items result. State 0 skips element creation but runs the rest
                            // once the field list arrives.
                            if (num != 1)
                            {
                                if (num != 0)
                                {
                                    this.columnIndexes = new System.Collections.Generic.Dictionary<string, int>();
                                    this.requestDocument = new System.Xml.XmlDocument();
                                    this.viewFieldsElement = this.requestDocument.CreateElement(ResourceStrings.ViewFieldsElementName());
                                    this.queryElement = this.requestDocument.CreateElement(ResourceStrings.QueryElementName());
                                    this.rowLimitElement = this.requestDocument.CreateElement(ResourceStrings.RowLimitElementName());
                                }
                                // The field list is awaited only when none was passed in, or when
                                // resuming that await in state 0.
                                if (num == 0 || this.items == null)
                                {
                                    System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>> awaiter;
                                    if (num == 0)
                                    {
                                        awaiter = this.itemsAwaiter;
                                        this.itemsAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>>);
                                        this.state = num = -1;
                                    }
                                    else
                                    {
                                        awaiter = this.owner.Source.Context.Fields.GetAwaiter();
                                        if (!awaiter.IsCompleted)
                                        {
                                            this.state = num = 0;
                                            this.itemsAwaiter = awaiter;
                                            other = this;
                                            this.builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>>, DocumentConnector.DocumentItem.GetPropertiesXmlStateMachine>(ref awaiter, ref other);
                                            return;
                                        }
                                    }
                                    this.itemsResult = awaiter.GetResult();
                                    this.items = this.itemsResult;
                                    this.itemsResult = null;
                                }
                                // The count is recorded before the request, so the debug count log
                                // still reports the field total if the request later fails.
                                this.countLogger.itemCount = this.items.Count;
                                this.titleText = string.Empty;
                                this.titleBuilder = new System.Text.StringBuilder();
                                // Builds one field reference per field from InternalName2; a field
                                // whose name equals ReservedFieldName is written with
                                // ReservedFieldAlias instead. Each reference joins FieldRefStart,
                                // the name and FieldRefEnd through FieldRefFormat, and the
                                // references are concatenated in list order.
                                this.itemEnumerator = this.items.GetEnumerator();
                                try
                                {
                                    while (this.itemEnumerator.MoveNext())
                                    {
                                        this.currentItem = this.itemEnumerator.Current;
                                        this.titleText = this.currentItem.InternalName2;
                                        if (this.currentItem.InternalName2 == ResourceStrings.ReservedFieldName())
                                            this.titleText = ResourceStrings.ReservedFieldAlias();
                                        this.titleBuilder.Append(string.Format(ResourceStrings.FieldRefFormat(), ResourceStrings.FieldRefStart(), this.titleText, ResourceStrings.FieldRefEnd()));
                                        this.currentItem = null;
                                    }
                                }
                                finally
                                {
                                    // The enumerator is disposed only when num is negative. It
                                    // always is after a state-0 resume, which resets num to -1
                                    // before reaching this loop.
                                    if (num < 0 && this.itemEnumerator != null) this.itemEnumerator.Dispose();
                                }
                                this.itemEnumerator = null;
                                // The concatenated field references become the inner XML of
                                // rowLimitElement. GetListItemsAsync below receives the elements
                                // in the order viewFieldsElement, rowLimitElement, queryElement.
                                this.rowLimitElement.InnerXml = this.titleBuilder.ToString();
                                // fileTitle is escaped before it is concatenated into the XML, so
                                // characters that are markup in XML stay part of the title text.
                                this.viewFieldsElement.InnerXml = ResourceStrings.TitleFilterPrefix() + System.Security.SecurityElement.Escape(this.owner.fileTitle) + ResourceStrings.TitleFilterSuffix();
                                this.queryElement.InnerXml = ResourceStrings.QueryXml();
                                // The client wraps owner.Client and is disposed in the finally
                                // block below once the request has finished.
                                this.listsClient = new Pelvera.SharePoint.Core.ListManagement.Lists(this.owner.Client);
                            }
                            try
                            {
                                System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlNode> awaiter2;
                                // A resume in state 1 restores the parked awaiter. Otherwise the
                                // service URL is the web URL with ListsServicePath appended, and
                                // the request passes the context id as text, followed by an empty
                                // string.
                                if (num == 1)
                                {
                                    awaiter2 = this.nodeAwaiter;
                                    this.nodeAwaiter = default(System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlNode>);
                                    this.state = num = -1;
                                }
                                else
                                {
                                    this.listsClient.Url = this.owner.Source.Web.Url + ResourceStrings.ListsServicePath();
                                    awaiter2 = Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetListItemsAsync(this.listsClient, this.owner.Source.Context.Id.ToString(), "", this.viewFieldsElement, this.rowLimitElement, this.queryElement).GetAwaiter();
                                    if (!awaiter2.IsCompleted)
                                    {
                                        this.state = num = 1;
                                        this.nodeAwaiter = awaiter2;
                                        other = this;
                                        this.builder.AwaitUnsafeOnCompleted<System.Runtime.CompilerServices.TaskAwaiter<System.Xml.XmlNode>, DocumentConnector.DocumentItem.GetPropertiesXmlStateMachine>(ref awaiter2, ref other);
                                        return;
                                    }
                                }
                                // The raw response XML is kept on owner.itemsXml, then parsed
                                // again with XmlHeader in front to form the returned document. A
                                // parse failure here falls into the generic catch and yields null.
                                this.resultNode = awaiter2.GetResult();
                                this.responseNode = this.resultNode;
                                this.resultNode = null;
                                this.owner.itemsXml = this.responseNode.OuterXml;
                                this.resultDocument = new System.Xml.XmlDocument();
                                this.resultDocument.LoadXml(ResourceStrings.XmlHeader() + this.responseNode.OuterXml);
                                result = this.resultDocument;
                                loaded = true;
                            }
                            finally
                            {
                                // The finally block also runs when MoveNext returns while
                                // suspended in state 1. Because num is 1 then, the test keeps the
                                // client alive for the pending call, and the client is disposed
                                // only after the request completes or throws.
                                if (num < 0 && this.listsClient != null) this.listsClient.Dispose();
                            }
                        }
                        catch (System.Net.WebException ex)
                        {
                            // A WebException is logged with ServiceNotFoundText, the list title
                            // and the message; no flag is set.
                            this.webError = ex;
                            LogHost.GetLogger().WriteError(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ListItemsLogFormat(), new string[]
                            {
                            ResourceStrings.ServiceNotFoundText(),
                            this.countLogger.listTitle,
                            this.webError.Message
                            });
                        }
                        catch (System.Web.Services.Protocols.SoapException ex2)
                        {
                            // A SoapException logs the fault detail text, or NoErrorDetailText
                            // when Detail is null. A present Detail is parsed and its ErrorString
                            // child checked; an InnerText equal to ListViewThresholdText or
                            // BackingStorageErrorText, ignoring case, sets IsLookupThresholdCaused
                            // on the shared context, which GetItemPropertiesXmlStateMachine reads
                            // to choose its batch path. An exception thrown while parsing the
                            // detail escapes this handler and faults the task through the outer
                            // catch.
                            this.soapError = ex2;
                            LogHost.GetLogger().WriteError(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ListItemsLogFormat(), new string[]
                            {
                            ResourceStrings.SoapErrorText(),
                            this.countLogger.listTitle,
                            this.soapError?.Detail?.InnerText ?? ResourceStrings.NoErrorDetailText()
                            });
                            if (this.soapError.Detail != null)
                            {
                                this.faultDocument = new System.Xml.XmlDocument();
                                this.faultDocument.LoadXml(ResourceStrings.XmlHeader() + this.soapError.Detail.OuterXml);
                                // Looks up the named child element of the detail's root element. A
                                // detail without a root element also gives null, which is logged
                                // as a missing error string.
                                this.faultElement = this.faultDocument.DocumentElement?[ResourceStrings.ErrorStringElementName()];
                                if (this.faultElement == null)
                                    LogHost.GetLogger().WriteError(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ListItemsLogFormat(), new string[]
                                    {
                                    this.countLogger.listTitle,
                                    ResourceStrings.MissingErrorStringText()
                                    });
                                else if (string.Equals(this.faultElement.InnerText, ResourceStrings.ListViewThresholdText(), System.StringComparison.InvariantCultureIgnoreCase) || string.Equals(this.faultElement.InnerText, ResourceStrings.BackingStorageErrorText(), System.StringComparison.InvariantCultureIgnoreCase))
                                    this.owner.Source.Context.IsLookupThresholdCaused = true;
                            }
                            // Clears the fault temporaries so the machine keeps no reference to
                            // the parsed detail.
                            this.faultDocument = null;
                            this.faultElement = null;
                        }
                        catch (System.Exception ex3)
                        {
                            // Any other exception, including a failure reading the field list or
                            // parsing the response, is logged with the list title and message.
                            this.genericError = ex3;
                            LogHost.GetLogger().WriteError(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ListItemsLogFormat(), new string[]
                            {
                            this.countLogger.listTitle,
                            this.genericError.Message
                            });
                        }
                        // On every failure path, WriteCount is handed to LogHost.Debug as a
                        // delegate, and the task completes with null rather than an exception.
                        if (!loaded)
                        {
                            LogHost.Debug(new System.Action(this.countLogger.WriteCount));
                            result = null;
                        }
                    }
                    catch (System.Exception ex5)
                    {
                        // Only exceptions that escape the handlers above, such as one thrown while
                        // parsing a SOAP fault detail, fault the task.
                        this.state = -2;
                        this.builder.SetException(ex5);
                        return;
                    }
                    this.state = -2;
                    this.builder.SetResult(result);
                }

                /// <inheritdoc />
                [System.Diagnostics.DebuggerHidden]
                void System.Runtime.CompilerServices.IAsyncStateMachine.SetStateMachine(System.Runtime.CompilerServices.IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Captures a title and a document so WriteDocument can be passed as a parameterless
            /// delegate. WriteDocument reads document.OuterXml, so document must be set before the
            /// call.
            /// </summary>
            internal sealed class DocumentLogger
            {
                public string listTitle;

                public System.Xml.XmlDocument document;

                internal void WriteDocument() => LogHost.GetLogger().WriteLine(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.DocumentLogFormat(), new string[]
            {listTitle, document.OuterXml});
            }

            /// <summary>
            /// Holds the title filter text that ItemMatcher includes in both of its warnings.
            /// </summary>
            internal sealed class TitleFilterState
            {
                public string titleFilter;
            }

            /// <summary>
            /// MatchesTitle compares a column-index entry's key with the Title of the captured
            /// PrincipalInfo using ordinal string equality, so case matters here, unlike in
            /// ItemMatcher.TitleEquals.
            /// </summary>
            internal sealed class KeyTitleMatcher
            {
                public System.Collections.Generic.KeyValuePair<int, PrincipalInfo> entry;

                internal bool MatchesTitle(System.Collections.Generic.KeyValuePair<string, int> e) => e.Key == entry.Value.Title;
            }

            /// <summary>
            /// TitleEquals compares InternalName2 with targetTitle under the invariant culture,
            /// ignoring case, so "Title" and "TITLE" match.
            /// </summary>
            internal sealed class ItemMatcher
            {
                public string targetTitle;

                public FieldDefinition matchedItem;

                public DocumentConnector.DocumentItem.TitleFilterState titleState;

                internal bool TitleEquals(FieldDefinition e) => e.InternalName2.Equals(targetTitle, System.StringComparison.InvariantCultureIgnoreCase);

                /// <summary>
                /// Warns that no field matched targetTitle and names the filter from titleState,
                /// which must be set before this runs.
                /// </summary>
                internal void WarnMissingTitle() => LogHost.GetLogger().WriteWarning(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ColumnWarningFormat(), new string[]
            {ResourceStrings.ColumnNotFoundText(), targetTitle, titleState.titleFilter});

                /// <summary>
                /// Warns about a duplicate match; it reads matchedItem.DisplayName2, so matchedItem
                /// must be set before this runs.
                /// </summary>
                internal void WarnDuplicateTitle() => LogHost.GetLogger().WriteWarning(System.Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.ColumnWarningFormat(), new string[]
            {ResourceStrings.ColumnDuplicateText(), targetTitle, matchedItem.DisplayName2, titleState.titleFilter});
            }

            /// <summary>
            /// MatchesIndex selects column-index entries whose value equals targetIndex;
            /// IndexMatchFilterAlt below applies the same test.
            /// </summary>
            internal sealed class IndexMatchFilter
            {
                public int targetIndex;

                internal bool MatchesIndex(System.Collections.Generic.KeyValuePair<string, int> e) => e.Value == targetIndex;
            }

            internal sealed class IndexMatchFilterAlt
            {
                public int targetIndex;

                internal bool MatchesIndexAlt(System.Collections.Generic.KeyValuePair<string, int> e) => e.Value == targetIndex;
            }

            internal sealed partial class LoadMetadataStateMachine : System.Runtime.CompilerServices.IAsyncStateMachine
            {
                /// <summary>
                /// Resume state of this machine; the non-generic builder completes a Task that
                /// carries no result.
                /// </summary>
                public int state;

                public System.Runtime.CompilerServices.AsyncTaskMethodBuilder builder;

                /// <summary>
                /// Inputs: the document to read, itemMap keyed by FieldDefinition, and the owning
                /// item.
                /// </summary>
                public System.Xml.XmlDocument document;

                public System.Collections.Generic.Dictionary<FieldDefinition, TextPair> itemMap;

                public DocumentConnector.DocumentItem owner;

                /// <summary>
                /// These fields hold the machine's working values across suspensions, from the
                /// title filter and column indexes through row, column and error values.
                /// </summary>
                private DocumentConnector.DocumentItem.TitleFilterState titleState;
                private System.Collections.Generic.Dictionary<string, int> columnIndexes;
                private System.Xml.XmlElement rootElement;
                private System.Collections.Concurrent.ConcurrentDictionary<int, PrincipalInfo> entryMap;
                private System.Collections.Generic.IList<FieldDefinition> itemList;
                private UserDirectory userDirectory;
                private System.Collections.Generic.IEnumerator<System.Collections.Generic.KeyValuePair<int, PrincipalInfo>> entryEnumerator;
                private DocumentConnector.DocumentItem.KeyTitleMatcher keyMatcher;
                private System.Collections.Generic.IList<FieldDefinition> fieldList;
                private System.Collections.IEnumerator itemEnumerator;
                private System.Xml.XmlNode currentNode;
                private System.Collections.IEnumerator nodeEnumerator;
                private System.Xml.XmlAttribute currentAttribute;
                private DocumentConnector.DocumentItem.ItemMatcher itemMatcher;
                private string listTitle;
                private string valueText2;
                private System.DateTime timestamp;
                private System.Exception caughtError;
                private int loopIndex;
                private string messageText;
                private System.Exception messageError;
                private string[] messageArgs;
                private DocumentConnector.DocumentItem.IndexMatchFilter indexFilter;
                private string keyText;
                private System.Collections.Generic.KeyValuePair<string, int> currentPair;
                private System.Exception pairError;
                private string fieldText;
                private string[] fieldArgs;
                private System.Collections.Generic.IEnumerable<string> fieldSource;
                private System.Collections.Generic.IEnumerator<string> fieldEnumerator;
                private string fieldName;
                private DocumentConnector.DocumentItem.IndexMatchFilterAlt valueFilter;
                private string valueText;
                private System.Collections.Generic.KeyValuePair<string, int> valuePair;
                private System.Exception firstError;
                private System.Exception secondError;
                private string labelText;
                private string labelName;
                private string[] labelArgs;
                private string hintText;
                private string[] hintArgs;
                private string detailText;
                private string summaryText;
                private int firstCount;
                private int secondCount;
                private string outputText;
                private int outputCount;
                private int outputIndex;
                private string rowText2;
                private string cellText;
                private string cellName;
                private System.Globalization.CultureInfo cultureInfo;
                private TextPair itemCache;
                private string[] itemArgs;
                private string itemText;
                private int itemIndex;
                private string itemKey;
                private System.Exception itemError;
                private string[] itemLabels;
                private int rowIndex;
                private int rowCount;
                private string rowText;
                private string rowName;
                private string rowValue;
                private int columnIndex;
                private int columnCount;
                private System.Exception firstFailure;
                private System.Exception secondFailure;
                private System.Exception thirdFailure;
                private System.Exception lastError;
                /// <summary>
                /// Awaiters held while this machine is suspended on a UserDirectory task or a
                /// field-list task.
                /// </summary>
                private System.Runtime.CompilerServices.TaskAwaiter<UserDirectory> contextAwaiter;
                private System.Runtime.CompilerServices.TaskAwaiter<System.Collections.Generic.IList<FieldDefinition>> itemsAwaiter;
            }
        }
    }
}
