/*
 * Reads a document item's properties from XPath data, loads a second XML description of the file
 * through the client, and answers async queries for the item's file name and size. A separate
 * machine looks up a principal by a numeric ID held as a string. The async methods are written as
 * explicit state machines: each starter shown creates one with State -1 and starts it, and
 * MoveNext runs until an await is incomplete, saves the awaiter and a state number, and resumes
 * there later. DocumentContext's fields are shared state: LoadProperties fills the title that the
 * document load puts into its request URL, and that load writes the file name, size, URL and ID
 * that the name and size machines read. Those readers await documentLibraryCheck first, so they
 * read the fields only after the load has run, and fall back to empty or zero when it failed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core.Utilities;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        private abstract partial class CacheBase
        {
            internal sealed partial class ItemLookupStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// Resolves a PrincipalInfo from the Users dictionary of the directory that
                /// Owner.Client2.PendingContext yields, keyed by the positive integer parsed from
                /// siteUrl. The task's result is null when siteUrl is blank or not a positive
                /// integer, or when no user has that key.
                /// </summary>
                void IAsyncStateMachine.MoveNext()
                {
                    // StateIndex is 0 only when resuming after the PendingContext await; any other
                    // value here means a fresh run, which must parse siteUrl first.
                    int state = this.StateIndex;
                    PrincipalInfo result = null;
                    try
                    {
                        // On a resume the parse has already happened, so lookup is true at once.
                        // On a fresh run it is true only when siteUrl parses to a positive int:
                        // "17" gives count 17, while "0", "-5", "abc" or blank text leave lookup
                        // false and the result null without awaiting anything.
                        bool lookup = state == 0;
                        if (!lookup && !string.IsNullOrWhiteSpace(this.siteUrl))
                        {
                            this.count = 0;
                            lookup = int.TryParse(this.siteUrl, out this.count) && this.count > 0;
                        }
                        if (lookup)
                        {
                            TaskAwaiter<UserDirectory> pending;
                            if (state == 0)
                            {
                                // Resume path: takes back the awaiter saved before suspending,
                                // clears the field so it no longer holds the task, and marks the
                                // machine running again (-1).
                                pending = this.awaiter;
                                this.awaiter = default(TaskAwaiter<UserDirectory>);
                                this.StateIndex = state = -1;
                            }
                            else
                            {
                                // First pass: if the directory task has not finished, records
                                // state 0 and the awaiter, has the builder call MoveNext again on
                                // completion, and returns; the caller already holds the builder's
                                // task.
                                pending = this.Owner.Client2.PendingContext.GetAwaiter();
                                if (!pending.IsCompleted)
                                {
                                    this.StateIndex = state = 0;
                                    this.awaiter = pending;
                                    ItemLookupStateMachine stateMachine = this;
                                    this.Builder.AwaitUnsafeOnCompleted(ref pending, ref stateMachine);
                                    return;
                                }
                            }
                            // GetResult returns the directory or rethrows the awaited task's
                            // exception, which the catch below turns into a faulted result.
                            this.cachedRole = pending.GetResult();
                            this.cacheKey = this.cachedRole;
                            this.cachedRole = null;
                            this.cache = this.cacheKey.Users;
                            // ContainsKey before the indexer keeps a missing ID from throwing; a
                            // missing key leaves result null.
                            if (this.cache.ContainsKey(this.count))
                            {
                                result = this.cache[this.count];
                            }
                            else
                            {
                                // On a miss the machine drops its references to the directory and
                                // its user map.
                                this.cacheKey = null;
                                this.cache = null;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any failure, including one rethrown from the awaited task, marks the
                        // machine finished (-2) and faults the returned task instead of throwing
                        // out of MoveNext.
                        this.StateIndex = -2;
                        this.Builder.SetException(ex);
                        return;
                    }
                    this.StateIndex = -2;
                    // -2 marks completion; result may be null in the cases described above.
                    this.Builder.SetResult(result);
                }
                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }
        }
        private sealed partial class DocumentContext : CacheBase, ICacheSource<XPathNavigator>
        {
            /// <summary>
            /// Wraps IsDocumentLibraryAsync in a LazyTask with PublicationOnly mode; its bool tells
            /// whether the file's XML description loaded without error. The file name and size
            /// machines await its Value before reading fileName or fileSize, so both share this one
            /// task.
            /// </summary>
            private readonly LazyTask<bool> documentLibraryCheck;
            private readonly Dictionary<FieldDefinition, string> fieldValues;
            /// <summary>
            /// Separate copy of the navigator last passed to LoadProperties; it is set only when
            /// every property read before it succeeded.
            /// </summary>
            private XPathNavigator navigatorCopy;

            internal DocumentContext(DocumentConnector connector) : base(connector)
            {
                this.documentLibraryCheck = new LazyTask<bool>(() => this.IsDocumentLibraryAsync(), LazyThreadSafetyMode.PublicationOnly);
                this.fieldValues = new Dictionary<FieldDefinition, string>();
            }
            /// <summary>
            /// Copies the item's properties out of navigator into the inherited fields, each
            /// through a resource-string XPath query against SharePointClient.DefaultNamespaces. A
            /// null navigator returns at once and leaves every field as it was. fileTitle, read
            /// here, is later put into the document load's request URL, so that load should follow
            /// this call.
            /// </summary>
            public void LoadProperties(XPathNavigator navigator)
            {
                if (navigator == null)
                {
                    return;
                }
                try
                {
                    this.fileTitle = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.ҹ(), SharePointClient.DefaultNamespaces));
                    this.createdBy = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dyw(), SharePointClient.DefaultNamespaces));
                    this.modifiedDate = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fjy(), SharePointClient.DefaultNamespaces));
                    this.checkedOutBy = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fks(), SharePointClient.DefaultNamespaces));
                    this.contentTypeName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fkt(), SharePointClient.DefaultNamespaces));
                    this.contentTypeId = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fku(), SharePointClient.DefaultNamespaces));
                    this.versionLabel = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fkv(), SharePointClient.DefaultNamespaces));
                    this.checkInComment = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fkw(), SharePointClient.DefaultNamespaces));
                    this.modifiedBy = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dyz(), SharePointClient.DefaultNamespaces));
                    // Parsed only when the node has text. bool.TryParse accepts "True" or "false"
                    // in any case, and on other text such as "1" it writes false into
                    // isUniquePermissions; empty text keeps the earlier value.
                    string text = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fkx(), SharePointClient.DefaultNamespaces));
                    if (!string.IsNullOrEmpty(text))
                    {
                        bool.TryParse(text, out this.isUniquePermissions);
                    }
                    this.comments = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fky(), SharePointClient.DefaultNamespaces));
                    this.ownerName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fxo(), SharePointClient.DefaultNamespaces));
                    this.moderationStatus = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fkz(), SharePointClient.DefaultNamespaces));
                    // isPublished is set only when ownerName equals one of two resource strings;
                    // any other value keeps the previous setting.
                    if (this.ownerName == ResourceStrings.Қ())
                    {
                        this.isPublished = true;
                    }
                    else if (this.ownerName == ResourceStrings.dzk())
                    {
                        this.isPublished = false;
                    }
                    // Clone gives a separate cursor over the same data, so later moves of the
                    // caller's navigator do not shift this copy. It is reached only when no read
                    // above threw.
                    this.navigatorCopy = navigator.Clone();
                }
                catch (Exception ex)
                {
                    // A failed read is logged with its message and swallowed, so fields assigned
                    // before the failure keep their new values and the rest keep their old ones.
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.eux(), ResourceStrings.eun(), new string[]
                    {
                    ex.Message
                    });
                }
            }
            /// <summary>
            /// Starts LoadDocumentStateMachine; its bool result is what documentLibraryCheck
            /// exposes.
            /// </summary>
            [AsyncStateMachine(typeof(LoadDocumentStateMachine))]
            [DebuggerStepThrough]
            private Task<bool> IsDocumentLibraryAsync()
            {
                LoadDocumentStateMachine stateMachine = new LoadDocumentStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<bool>.Create();
                // State -1 means running from the start. Start calls MoveNext synchronously on
                // this thread, so the machine runs up to its first incomplete await before the
                // task is returned, and every input must be set on the machine before this call.
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<bool> builder = stateMachine.Builder;
                builder.Start<LoadDocumentStateMachine>(ref stateMachine);
                // The task belongs to the builder stored on the machine and completes when
                // MoveNext calls SetResult or SetException.
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// Runs FileNameStateMachine; the result is the file name, or empty text when the load
            /// failed or no title field or value is found.
            /// </summary>
            [AsyncStateMachine(typeof(FileNameStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task<string> GetFileNameAsync()
            {
                FileNameStateMachine stateMachine = new FileNameStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<string>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<string> builder = stateMachine.Builder;
                builder.Start<FileNameStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// Runs FileSizeStateMachine; the result is 0 for lists that are not document libraries
            /// and for a failed load.
            /// </summary>
            [AsyncStateMachine(typeof(FileSizeStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task<long> GetFileSizeAsync()
            {
                FileSizeStateMachine stateMachine = new FileSizeStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<long>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<long> builder = stateMachine.Builder;
                builder.Start<FileSizeStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// action is handed to DocumentLoadStateMachine as ItemPredicate before Start.
            /// </summary>
            [AsyncStateMachine(typeof(DocumentLoadStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task GetVersionsAsync(Func<FileVersion, Task<bool>> action)
            {
                DocumentLoadStateMachine stateMachine = new DocumentLoadStateMachine();
                stateMachine.Owner = this;
                stateMachine.ItemPredicate = action;
                stateMachine.Builder = AsyncTaskMethodBuilder.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder builder = stateMachine.Builder;
                builder.Start<DocumentLoadStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// fields may be null (the default) and is passed on unchanged as Fields;
            /// FileNameStateMachine calls this with a one-field list.
            /// </summary>
            [AsyncStateMachine(typeof(FieldMetadataBuilder))]
            [DebuggerStepThrough]
            protected override Task<Dictionary<FieldDefinition, TextPair>> GetMetadataAsync(IList<FieldDefinition> fields = null)
            {
                FieldMetadataBuilder stateMachine = new FieldMetadataBuilder();
                stateMachine.Owner = this;
                stateMachine.Fields = fields;
                stateMachine.Builder = AsyncTaskMethodBuilder<Dictionary<FieldDefinition, TextPair>>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<Dictionary<FieldDefinition, TextPair>> builder = stateMachine.Builder;
                builder.Start<FieldMetadataBuilder>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(FieldValueResolver))]
            [DebuggerStepThrough]
            protected internal override Task<string> GetServerRelativeUrlAsync()
            {
                FieldValueResolver stateMachine = new FieldValueResolver();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<string>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<string> builder = stateMachine.Builder;
                builder.Start<FieldValueResolver>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(MountStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task MountAsync()
            {
                MountStateMachine stateMachine = new MountStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder builder = stateMachine.Builder;
                builder.Start<MountStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// stream is handed to the machine as Destination before Start.
            /// </summary>
            [AsyncStateMachine(typeof(CopyToStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                CopyToStateMachine stateMachine = new CopyToStateMachine();
                stateMachine.Owner = this;
                stateMachine.Destination = stream;
                stateMachine.Builder = AsyncTaskMethodBuilder<bool>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<bool> builder = stateMachine.Builder;
                builder.Start<CopyToStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(FolderStateMachine))]
            [DebuggerStepThrough]
            protected internal override Task<SiteMetadataLoader> AsFolder()
            {
                FolderStateMachine stateMachine = new FolderStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<SiteMetadataLoader>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<SiteMetadataLoader> builder = stateMachine.Builder;
                builder.Start<FolderStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(AttachmentsStateMachine))]
            [DebuggerStepThrough]
            protected override Task<IList<RemoteFile>> GetAttachmentsAsync()
            {
                AttachmentsStateMachine stateMachine = new AttachmentsStateMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<IList<RemoteFile>>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<IList<RemoteFile>> builder = stateMachine.Builder;
                builder.Start<AttachmentsStateMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(CheckDocumentMachine))]
            [DebuggerStepThrough]
            protected override Task<bool> DoesHaveUniquePermissionsAsync()
            {
                CheckDocumentMachine stateMachine = new CheckDocumentMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<bool>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<bool> builder = stateMachine.Builder;
                builder.Start<CheckDocumentMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(GetDocumentIdMachine))]
            [DebuggerStepThrough]
            protected internal override Task<Guid> GetUniqueIdAsync()
            {
                GetDocumentIdMachine stateMachine = new GetDocumentIdMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<Guid>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<Guid> builder = stateMachine.Builder;
                builder.Start<GetDocumentIdMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// fields goes to the machine's items field; null is allowed by the default.
            /// </summary>
            [DebuggerStepThrough]
            [AsyncStateMachine(typeof(GetDocumentXmlMachine))]
            protected override Task<string> GetItemPropertiesXmlAsync(IList<FieldDefinition> fields = null)
            {
                GetDocumentXmlMachine stateMachine = new GetDocumentXmlMachine();
                stateMachine.Owner = this;
                stateMachine.items = fields;
                stateMachine.Builder = AsyncTaskMethodBuilder<string>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<string> builder = stateMachine.Builder;
                builder.Start<GetDocumentXmlMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// The url is stored on the machine before Start runs it, since MoveNext may read it
            /// synchronously.
            /// </summary>
            [AsyncStateMachine(typeof(GetNavigatorMachine))]
            [DebuggerStepThrough]
            private Task<XPathNavigator> GetNavigatorAsync(string url)
            {
                GetNavigatorMachine stateMachine = new GetNavigatorMachine();
                stateMachine.Owner = this;
                stateMachine.url = url;
                stateMachine.Builder = AsyncTaskMethodBuilder<XPathNavigator>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<XPathNavigator> builder = stateMachine.Builder;
                builder.Start<GetNavigatorMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            [AsyncStateMachine(typeof(GetOuterXmlMachine))]
            [DebuggerStepThrough]
            protected override Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                GetOuterXmlMachine stateMachine = new GetOuterXmlMachine();
                stateMachine.Owner = this;
                stateMachine.Builder = AsyncTaskMethodBuilder<string>.Create();
                stateMachine.State = -1;
                AsyncTaskMethodBuilder<string> builder = stateMachine.Builder;
                builder.Start<GetOuterXmlMachine>(ref stateMachine);
                return stateMachine.Builder.Task;
            }
            /// <summary>
            /// Body of IsDocumentLibraryAsync. Requests the file's XML description, copies size,
            /// checkout state, name, URL and unique ID from it into Owner, and returns whether this
            /// finished without an exception. State is -1 while running, 0 while waiting for the
            /// XML load and -2 when done.
            /// </summary>
            internal sealed class LoadDocumentStateMachine : IAsyncStateMachine
            {
                void IAsyncStateMachine.MoveNext()
                {
                    int state = this.State;
                    bool result;
                    try
                    {
                        // Success is assumed on a fresh run and cleared only by the inner catch;
                        // on resume the flag keeps the true it got before suspending.
                        if (state != 0)
                        {
                            this.succeeded = true;
                        }
                        try
                        {
                            TaskAwaiter<XPathDocument> pending;
                            if (state == 0)
                            {
                                pending = this.Awaiter;
                                this.Awaiter = default(TaskAwaiter<XPathDocument>);
                                this.State = state = -1;
                            }
                            else
                            {
                                // The URL comes from a resource format filled with the web URL
                                // minus all trailing slashes, the list ID and Owner.fileTitle, so
                                // it depends on LoadProperties having run. A web URL ending in "/"
                                // and the same URL without it produce the same string.
                                pending = this.Owner.Client2.LoadXmlDocumentAsync(string.Format(ResourceStrings.evm(), this.Owner.Source.Web.Url.TrimEnd(new char[] { '/' }), this.Owner.Source.List.Id, this.Owner.fileTitle), default(CancellationToken)).GetAwaiter();
                                if (!pending.IsCompleted)
                                {
                                    this.State = state = 0;
                                    this.Awaiter = pending;
                                    LoadDocumentStateMachine stateMachine = this;
                                    this.Builder.AwaitUnsafeOnCompleted(ref pending, ref stateMachine);
                                    return;
                                }
                            }
                            this.loadedDocument = pending.GetResult();
                            this.document = this.loadedDocument;
                            this.loadedDocument = null;
                            // A null document skips the copy and still reports success, leaving
                            // Owner's file fields untouched.
                            if (this.document != null)
                            {
                                this.navigator = this.document.CreateNavigator();
                                this.nodeIterator = this.navigator.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                                this.nodeEnumerator = this.nodeIterator.GetEnumerator();
                                try
                                {
                                    // Each matching node overwrites the same Owner fields, so with
                                    // several nodes the last one wins; with none, nothing changes.
                                    while (this.nodeEnumerator.MoveNext())
                                    {
                                        this.currentNode = (XPathNavigator)this.nodeEnumerator.Current;
                                        this.textValue = XPathExtensions.GetValueOrEmpty(this.currentNode.SelectSingleNode(ResourceStrings.evn(), SharePointClient.DefaultNamespaces));
                                        // Unparsable or empty size text stores 0: "2048" gives
                                        // 2048, while "" or "2 KB" gives 0.
                                        if (!long.TryParse(this.textValue, out this.Owner.fileSize))
                                        {
                                            this.Owner.fileSize = 0L;
                                        }
                                        this.Owner.checkoutState = XPathExtensions.GetValueOrEmpty(this.currentNode.SelectSingleNode(ResourceStrings.evo(), SharePointClient.DefaultNamespaces));
                                        this.Owner.fileName = XPathExtensions.GetValueOrEmpty(this.currentNode.SelectSingleNode(ResourceStrings.dyh(), SharePointClient.DefaultNamespaces));
                                        this.Owner.fileUrl = XPathExtensions.GetValueOrEmpty(this.currentNode.SelectSingleNode(ResourceStrings.erq(), SharePointClient.DefaultNamespaces));
                                        this.guidText = XPathExtensions.GetValueOrEmpty(this.currentNode.SelectSingleNode(ResourceStrings.evp(), SharePointClient.DefaultNamespaces));
                                        if (!string.IsNullOrWhiteSpace(this.guidText))
                                        {
                                            // new Guid throws FormatException on malformed text,
                                            // which lands in the inner catch and makes the result
                                            // false; fields already written for this node stay
                                            // written. Blank text keeps the previous uniqueId.
                                            this.Owner.uniqueId = new Guid(this.guidText);
                                        }
                                        // Clears per-node references before the next iteration.
                                        this.textValue = null;
                                        this.guidText = null;
                                        this.currentNode = null;
                                    }
                                }
                                finally
                                {
                                    // The loop has no await, so state is still -1 here and the
                                    // enumerator is disposed whenever it is IDisposable. The check
                                    // keeps a suspended machine from disposing an enumerator it
                                    // still needs.
                                    if (state < 0)
                                    {
                                        IDisposable disposable = this.nodeEnumerator as IDisposable;
                                        if (disposable != null)
                                        {
                                            disposable.Dispose();
                                        }
                                    }
                                }
                                this.nodeEnumerator = null;
                                this.navigator = null;
                                this.nodeIterator = null;
                            }
                            this.document = null;
                        }
                        catch (Exception ex)
                        {
                            this.lastError = ex;
                            this.succeeded = false;
                            LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.eux(), ResourceStrings.evq(), new string[]
                            {
                            this.lastError.Message
                            });
                        }
                        result = this.succeeded;
                    }
                    catch (Exception ex)
                    {
                        // Only errors outside the inner try, such as one thrown by the logging
                        // call in the inner catch, reach here and fault the task.
                        this.State = -2;
                        this.Builder.SetException(ex);
                        return;
                    }
                    this.State = -2;
                    this.Builder.SetResult(result);
                }
                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
                /// <summary>
                /// -1 before or during a run, 0 suspended on the XML load, -2 finished; the starter
                /// sets -1 before Start.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder<bool> Builder;
                public DocumentContext Owner;
                /// <summary>
                /// Result flag; true unless the inner catch ran.
                /// </summary>
                private bool succeeded;
                private XPathDocument document;
                private XPathDocument loadedDocument;
                private XPathNavigator navigator;
                private XPathNodeIterator nodeIterator;
                private IEnumerator nodeEnumerator;
                private XPathNavigator currentNode;
                private string textValue;
                private string guidText;
                private Exception lastError;
                /// <summary>
                /// Holds the XML-load awaiter only while suspended; it is cleared on resume.
                /// </summary>
                private TaskAwaiter<XPathDocument> Awaiter;
            }
            /// <summary>
            /// Holds field-match predicates as cached delegates over the single Instance, so a
            /// lookup reuses one delegate after the first.
            /// </summary>
            [Serializable]
            internal sealed class PropertyPredicates
            {
                /// <summary>
                /// Assigned on first use through ?? in FileNameStateMachine and reused afterwards.
                /// </summary>
                public static Func<FieldDefinition, bool> FirstNamePredicate;

                public static Func<FieldDefinition, bool> SecondNamePredicate;

                public static Func<FieldDefinition, bool> ThirdNamePredicate;

                /// <summary>
                /// Single instance whose methods back the cached delegates above.
                /// </summary>
                public static readonly PropertyPredicates Instance = new PropertyPredicates();

                /// <summary>
                /// Case-insensitive, culture-invariant match of InternalName2 against a resource
                /// string; the second and third methods work the same way against other strings.
                /// </summary>
                internal bool MatchesFirstField(FieldDefinition e)
                {
                    return e.InternalName2.Equals(ResourceStrings.evl(), StringComparison.InvariantCultureIgnoreCase);
                }
                internal bool MatchesSecondField(FieldDefinition e)
                {
                    return e.InternalName2.Equals(ResourceStrings.eoq(), StringComparison.InvariantCultureIgnoreCase);
                }
                internal bool MatchesThirdField(FieldDefinition e)
                {
                    return e.InternalName2.Equals(ResourceStrings.eqj(), StringComparison.InvariantCultureIgnoreCase);
                }
            }
            /// <summary>
            /// Body of GetFileNameAsync. For a document library it waits for the shared document
            /// load and returns Owner.fileName if that load succeeded, otherwise empty text. For
            /// other lists it finds the schema field matched by MatchesFirstField and returns that
            /// field's ValueText from GetMetadataAsync, or empty text when the field is absent or
            /// its text is null.
            /// </summary>
            internal sealed class FileNameStateMachine : IAsyncStateMachine
            {
                void IAsyncStateMachine.MoveNext()
                {
                    int state = this.State;
                    string result;
                    try
                    {
                        FileNameStateMachine stateMachine;
                        // States: 0 resumes the library check, 1 the schema-field await and 2 the
                        // metadata await. A resume to 1 or 2 must bypass the BaseType test and
                        // reach the else branch, while a fresh run (-1) picks the branch by the
                        // list's base type.
                        bool libraryPath = state == 0 || (state != 1 && state != 2 && this.Owner.Source.List.BaseType == SPBaseType.DocumentLibrary);
                        if (libraryPath)
                        {
                            TaskAwaiter<bool> checkAwaiter;
                            if (state == 0)
                            {
                                checkAwaiter = this.libraryCheckAwaiter;
                                this.libraryCheckAwaiter = default(TaskAwaiter<bool>);
                                this.State = state = -1;
                            }
                            else
                            {
                                // Shares documentLibraryCheck's task with FileSizeStateMachine, so
                                // fileName is read only after the load that sets it has finished.
                                checkAwaiter = this.Owner.documentLibraryCheck.Value.GetAwaiter();
                                if (!checkAwaiter.IsCompleted)
                                {
                                    this.State = state = 0;
                                    this.libraryCheckAwaiter = checkAwaiter;
                                    stateMachine = this;
                                    this.Builder.AwaitUnsafeOnCompleted(ref checkAwaiter, ref stateMachine);
                                    return;
                                }
                            }
                            this.hasPermission = checkAwaiter.GetResult();
                            // hasPermission holds the load's success flag; false yields empty text
                            // even if fileName was partly set before the failure.
                            result = this.hasPermission ? this.Owner.fileName : string.Empty;
                        }
                        else
                        {
                            // Stays true unless the title field is missing; on a resume to state 2
                            // the restored metadata awaiter is used directly.
                            bool haveMetadata = true;
                            TaskAwaiter<Dictionary<FieldDefinition, TextPair>> pendingMetadata = default(TaskAwaiter<Dictionary<FieldDefinition, TextPair>>);
                            if (state == 2)
                            {
                                pendingMetadata = this.metadataAwaiter;
                                this.metadataAwaiter = default(TaskAwaiter<Dictionary<FieldDefinition, TextPair>>);
                                this.State = state = -1;
                            }
                            else
                            {
                                TaskAwaiter<IList<FieldDefinition>> pendingFields;
                                if (state == 1)
                                {
                                    pendingFields = this.fieldsAwaiter;
                                    this.fieldsAwaiter = default(TaskAwaiter<IList<FieldDefinition>>);
                                    this.State = state = -1;
                                }
                                else
                                {
                                    // The list is built on a fresh run only; on a resume to state
                                    // 1 it is already in the field.
                                    this.fieldList = new List<FieldDefinition>();
                                    pendingFields = this.Owner.Source.Schema.Fields.GetAwaiter();
                                    if (!pendingFields.IsCompleted)
                                    {
                                        this.State = state = 1;
                                        this.fieldsAwaiter = pendingFields;
                                        stateMachine = this;
                                        this.Builder.AwaitUnsafeOnCompleted(ref pendingFields, ref stateMachine);
                                        return;
                                    }
                                }
                                this.fields = pendingFields.GetResult();
                                // FirstOrDefault gives null when no field matches, which leads to
                                // empty text without calling GetMetadataAsync.
                                this.titleField = this.fields.FirstOrDefault(PropertyPredicates.FirstNamePredicate ?? (PropertyPredicates.FirstNamePredicate = new Func<FieldDefinition, bool>(PropertyPredicates.Instance.MatchesFirstField)));
                                this.fields = null;
                                if (this.titleField == null)
                                {
                                    haveMetadata = false;
                                }
                                else
                                {
                                    this.fieldList.Add(this.titleField);
                                    // Asks for metadata of this one field only.
                                    pendingMetadata = this.Owner.GetMetadataAsync(this.fieldList).GetAwaiter();
                                    if (!pendingMetadata.IsCompleted)
                                    {
                                        this.State = state = 2;
                                        this.metadataAwaiter = pendingMetadata;
                                        stateMachine = this;
                                        this.Builder.AwaitUnsafeOnCompleted(ref pendingMetadata, ref stateMachine);
                                        return;
                                    }
                                }
                            }
                            if (haveMetadata)
                            {
                                this.metadataCopy = pendingMetadata.GetResult();
                                this.metadataResult = this.metadataCopy;
                                this.metadataCopy = null;
                                // The indexer throws KeyNotFoundException if the dictionary lacks
                                // titleField, which faults the task; a present entry with null
                                // ValueText becomes empty text.
                                result = this.metadataResult[this.titleField].ValueText ?? string.Empty;
                            }
                            else
                            {
                                result = string.Empty;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        this.State = -2;
                        this.Builder.SetException(ex);
                        return;
                    }
                    this.State = -2;
                    this.Builder.SetResult(result);
                }
                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
                public int State;
                public AsyncTaskMethodBuilder<string> Builder;
                public DocumentContext Owner;
                private bool hasPermission;
                private List<FieldDefinition> fieldList;
                private FieldDefinition titleField;
                private IList<FieldDefinition> fields;
                private Dictionary<FieldDefinition, TextPair> metadataResult;
                private Dictionary<FieldDefinition, TextPair> metadataCopy;
                /// <summary>
                /// Only the awaiter that matches the current suspended state is set; each one is
                /// reset to default on resume.
                /// </summary>
                private TaskAwaiter<bool> libraryCheckAwaiter;
                private TaskAwaiter<IList<FieldDefinition>> fieldsAwaiter;
                private TaskAwaiter<Dictionary<FieldDefinition, TextPair>> metadataAwaiter;
            }
            /// <summary>
            /// Body of GetFileSizeAsync. It returns 0 for lists whose base type is not a document
            /// library, otherwise Owner.fileSize once the shared load has succeeded, and 0 if that
            /// load failed; State 0 marks suspension on that load.
            /// </summary>
            internal sealed class FileSizeStateMachine : IAsyncStateMachine
            {
                void IAsyncStateMachine.MoveNext()
                {
                    int state = this.State;
                    long result;
                    try
                    {
                        // On a resume (state 0) the BaseType test is skipped because it already
                        // passed before suspending.
                        bool isLibrary = state == 0 || this.Owner.Source.List.BaseType == SPBaseType.DocumentLibrary;
                        if (!isLibrary)
                        {
                            result = 0L;
                        }
                        else
                        {
                            TaskAwaiter<bool> checkAwaiter;
                            if (state == 0)
                            {
                                checkAwaiter = this.Awaiter;
                                this.Awaiter = default(TaskAwaiter<bool>);
                                this.State = state = -1;
                            }
                            else
                            {
                                checkAwaiter = this.Owner.documentLibraryCheck.Value.GetAwaiter();
                                if (!checkAwaiter.IsCompleted)
                                {
                                    this.State = state = 0;
                                    this.Awaiter = checkAwaiter;
                                    FileSizeStateMachine stateMachine = this;
                                    this.Builder.AwaitUnsafeOnCompleted(ref checkAwaiter, ref stateMachine);
                                    return;
                                }
                            }
                            this.hasPermission = checkAwaiter.GetResult();
                            // A successful load whose size text did not parse also gives 0, so 0
                            // alone does not mean failure.
                            result = this.hasPermission ? this.Owner.fileSize : 0L;
                        }
                    }
                    catch (Exception ex)
                    {
                        this.State = -2;
                        this.Builder.SetException(ex);
                        return;
                    }
                    this.State = -2;
                    this.Builder.SetResult(result);
                }
                [DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
                public int State;
                public AsyncTaskMethodBuilder<long> Builder;
                public DocumentContext Owner;
                private bool hasPermission;
                private TaskAwaiter<bool> Awaiter;
            }
            internal sealed partial class DocumentLoadStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// -1 before or during a run and -2 when done, as in the other machines;
                /// GetVersionsAsync sets -1 before Start.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder Builder;
                /// <summary>
                /// The action supplied to GetVersionsAsync.
                /// </summary>
                public Func<FileVersion, Task<bool>> ItemPredicate;
                public DocumentContext Owner;
                private string url;
                private XPathDocument document;
                private string serverPath;
                private string encodedPath;
                private string rawPath;
                private XPathDocument loadedDocument;
                private XPathNavigator navigator;
                private XPathNodeIterator nodeIterator;
                private IEnumerator enumerator;
                private XPathNavigator currentNavigator;
                private bool hasMatch;
                private Exception innerError;
                private Exception outerError;
                /// <summary>
                /// Awaiter slots for the three awaited result types: string, XPathDocument and
                /// bool.
                /// </summary>
                private TaskAwaiter<string> stringAwaiter;
                private TaskAwaiter<XPathDocument> documentAwaiter;
                private TaskAwaiter<bool> boolAwaiter;
            }
        }
    }
}
