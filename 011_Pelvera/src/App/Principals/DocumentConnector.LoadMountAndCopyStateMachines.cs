/*
 * Runs SharePoint XML requests for one document inside hand-written IAsyncStateMachine classes,
 * each wrapping a private async RunAsync method and passing its outcome to an
 * AsyncTaskMethodBuilder. The load machine builds an item or file URL from Owner.Source, loads the
 * XML and passes each selected entry, wrapped as a FileVersion, to ItemPredicate until it returns
 * false. The metadata builder matches each property node of an item response to a field definition
 * and turns it into a TextPair keyed by that field, using type-specific lookups in
 * Owner.navigatorCopy. The value resolver reuses that work through Owner.GetMetadataAsync for a
 * single field, and the mount machine loads version properties into Owner. Most failures are
 * logged rather than thrown, so callers usually get partial or empty results instead of faulted
 * tasks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        private sealed partial class DocumentContext : CacheBase, ICacheSource<XPathNavigator>
        {
            internal sealed partial class DocumentLoadStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// Holds the pending RunAsync awaiter while the machine is suspended, so MoveNext
                /// can take it back up when the task completes.
                /// </summary>
                private TaskAwaiter runAwaiter;

                /// <summary>
                /// State 0 means resuming after a suspension, and any other value starts RunAsync.
                /// Because an int field defaults to 0, whoever starts the machine must set State to
                /// -1 first, or the first MoveNext would read a default awaiter as if it were
                /// resuming.
                /// </summary>
                void IAsyncStateMachine.MoveNext()
                {
                    try
                    {
                        TaskAwaiter awaiter;
                        if (State == 0)
                        {
                            awaiter = runAwaiter;
                            // The stored awaiter is cleared on resume so the finished task is no
                            // longer referenced by the machine.
                            runAwaiter = default(TaskAwaiter);
                            State = -1;
                        }
                        else
                        {
                            // Starts RunAsync. If it finishes synchronously, the code falls
                            // straight through to GetResult without suspending.
                            awaiter = RunAsync().GetAwaiter();
                            if (!awaiter.IsCompleted)
                            {
                                State = 0;
                                runAwaiter = awaiter;
                                DocumentLoadStateMachine stateMachine = this;
                                // Registers this machine so MoveNext runs again when RunAsync
                                // completes. The return then hands the caller the builder's
                                // still-incomplete task.
                                Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                return;
                            }
                        }
                        // GetResult rethrows any exception that escaped RunAsync, and the catch
                        // below routes it into the builder's task.
                        awaiter.GetResult();
                    }
                    catch (Exception ex)
                    {
                        // -2 marks the machine as finished whether it failed or succeeded.
                        State = -2;
                        Builder.SetException(ex);
                        return;
                    }
                    State = -2;
                    Builder.SetResult();
                }

                /// <summary>
                /// Builds the request URL in one of three ways, loads the XML, and feeds each
                /// selected node to ItemPredicate. A false return stops the walk early. Errors on
                /// one entry are logged and the loop moves on, while errors anywhere else end the
                /// method after logging.
                /// </summary>
                private async Task RunAsync()
                {
                    try
                    {
                        string url = string.Empty;
                        // Document libraries are addressed by list id and item id. Every other
                        // base type is addressed by the source's server-relative path.
                        if (Owner.Source.Endpoint.BaseType == SPBaseType.DocumentLibrary)
                        {
                            // TrimEnd drops any trailing slash from the web URL, so "…/site/" and
                            // "…/site" both yield "…/site" before the formatted segment is added.
                            url = string.Format(
                                ResourceStrings.evi(),
                                Owner.Source.Web.Url.TrimEnd('/'),
                                Owner.Source.Endpoint.Id,
                                Owner.ItemId
                            );
                        }
                        else
                        {
                            // The path is awaited, escaped, and then passed through FormatEscaped
                            // before it is appended.
                            string serverPath = await Owner.Source.ServerRelativeUrl;
                            string encodedPath = StringExtensions.EscapeUri(serverPath);
                            // Which URL shape is used depends on whether the endpoint reports the
                            // ServerRelativePath feature; both shapes share the trimmed web URL
                            // and the escaped path.
                            if (Owner.Source.Endpoint.SupportsFeature(ContentScanner.FeatureSupported.ServerRelativePath))
                                url = string.Concat(
                                    Owner.Source.Web.Url.TrimEnd('/'),
                                    ResourceStrings.evj(),
                                    StringExtensions.FormatEscaped(encodedPath)
                                );
                            else
                                url = string.Concat(
                                    Owner.Source.Web.Url.TrimEnd('/'),
                                    ResourceStrings.evk(),
                                    StringExtensions.FormatEscaped(encodedPath)
                                );
                        }

                        // A null document is possible, in which case nothing is enumerated and the
                        // method ends quietly without logging.
                        XPathDocument document = await Owner.Client2.LoadXmlDocumentAsync(url, default(CancellationToken));
                        if (document != null)
                        {
                            XPathNavigator navigator = document.CreateNavigator();
                            XPathNodeIterator nodeIterator = navigator.Select(
                                ResourceStrings.ejz(),
                                SharePointClient.DefaultNamespaces
                            );
                            foreach (XPathNavigator currentNavigator in nodeIterator)
                            {
                                try
                                {
                                    // Each node becomes a FileVersion tied to the same source and
                                    // endpoint, so the predicate sees one version entry at a time.
                                    bool hasMatch = await ItemPredicate(
                                        new FileVersion(
                                            Owner.Source,
                                            Owner.Source.Endpoint,
                                            currentNavigator
                                        )
                                    );
                                    if (!hasMatch)
                                    {
                                        // The predicate's false result acts as a stop signal.
                                        // Later entries are never visited.
                                        break;
                                    }
                                }
                                catch (Exception innerError)
                                {
                                    // A failure for one entry is logged with the source's version
                                    // number and the message. Control then returns to the foreach
                                    // for the next entry.
                                    LogHost.GetLogger().WriteError(
                                        Guid.Empty,
                                        ResourceStrings.eux(),
                                        ResourceStrings.euh(),
                                        new string[] { ResourceStrings.eul(), Owner.Source.VersionNumber, innerError.Message }
                                    );
                                }
                            }
                        }
                    }
                    catch (Exception outerError)
                    {
                        // Catches URL building, loading and selection failures. Only the message
                        // is logged, and the task still completes normally.
                        LogHost.GetLogger().WriteError(
                            Guid.Empty,
                            ResourceStrings.eux(),
                            ResourceStrings.euh(),
                            new string[] { outerError.Message }
                        );
                    }
                }

                /// <summary>
                /// The machine is a class, so the builder holds a reference and there is no boxed
                /// copy to rebind. The method can stay empty.
                /// </summary>
                [System.Diagnostics.DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Carries a field name into delegates: MatchesField serves as a FirstOrDefault
            /// predicate, and LogMissingField as a deferred logging action.
            /// </summary>
            internal sealed class FieldNameMatcher
            {
                public string FieldName;

                /// <summary>
                /// Compares against InternalName2 ignoring case under the invariant culture, so
                /// "Title" and "TITLE" match.
                /// </summary>
                internal bool MatchesField(FieldDefinition field) => field.InternalName2.Equals(
                    FieldName,
                    StringComparison.InvariantCultureIgnoreCase
                );

                /// <summary>
                /// Writes an ordinary log line, not an error, naming the field that had no
                /// definition.
                /// </summary>
                internal void LogMissingField() => LogHost.GetLogger().WriteLine(
                    Guid.Empty,
                    ResourceStrings.eux(),
                    ResourceStrings.etp(),
                    new string[] { ResourceStrings.ets(), FieldName }
                );
            }

            internal sealed class FieldMetadataBuilder : IAsyncStateMachine
            {
                /// <summary>
                /// Same convention as the load machine: 0 means resuming, -1 means running and -2
                /// means done. It must be set to -1 before the first MoveNext.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder<Dictionary<FieldDefinition, TextPair>> Builder;
                /// <summary>
                /// When null, RunAsync fills it from the endpoint's fields. A caller can pass a
                /// narrower list instead, which limits which property nodes are kept.
                /// </summary>
                public IList<FieldDefinition> Fields;
                public DocumentContext Owner;

                private TaskAwaiter<Dictionary<FieldDefinition, TextPair>> runAwaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    Dictionary<FieldDefinition, TextPair> result;
                    try
                    {
                        TaskAwaiter<Dictionary<FieldDefinition, TextPair>> awaiter;
                        if (State == 0)
                        {
                            awaiter = runAwaiter;
                            runAwaiter = default(TaskAwaiter<Dictionary<FieldDefinition, TextPair>>);
                            State = -1;
                        }
                        else
                        {
                            awaiter = RunAsync().GetAwaiter();
                            if (!awaiter.IsCompleted)
                            {
                                State = 0;
                                runAwaiter = awaiter;
                                FieldMetadataBuilder stateMachine = this;
                                Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                return;
                            }
                        }
                        // The dictionary from RunAsync becomes the builder's result. Exceptions
                        // rarely reach here, because RunAsync catches its own.
                        result = awaiter.GetResult();
                    }
                    catch (Exception ex)
                    {
                        State = -2;
                        Builder.SetException(ex);
                        return;
                    }
                    State = -2;
                    Builder.SetResult(result);
                }

                /// <summary>
                /// Reads one item's property element, walks its children in document order, and
                /// maps each child to a matching field definition and a TextPair. Unknown or
                /// failing children are logged and skipped, so the returned dictionary may be
                /// partial or empty but is not null.
                /// </summary>
                private async Task<Dictionary<FieldDefinition, TextPair>> RunAsync()
                {
                    Dictionary<FieldDefinition, TextPair> metadata = new Dictionary<FieldDefinition, TextPair>();
                    try
                    {
                        if (Fields == null)
                        {
                            // Only loaded when the caller supplied no list.
                            Fields = await Owner.Source.Endpoint.Fields;
                        }

                        string requestUrl = string.Format(
                            ResourceStrings.eus(),
                            Owner.Source.Web.Url,
                            Owner.Source.Endpoint.Id,
                            Owner.ItemId
                        );
                        // A null document leaves the dictionary empty and nothing is logged.
                        XPathDocument document = await Owner.Client2.LoadXmlDocumentAsync(requestUrl, default(CancellationToken));
                        if (document != null)
                        {
                            XPathNavigator navigator = document.CreateNavigator();
                            XPathNavigator node = navigator.SelectSingleNode(
                                ResourceStrings.ejz(),
                                SharePointClient.DefaultNamespaces
                            );
                            // Moves from the selected element to its first child. The do/while
                            // below then steps through siblings with MoveToNext, so every child is
                            // visited once.
                            node.MoveToFirstChild();
                            // The first child's full XML is kept on Owner before any field
                            // processing, so it is set even if every field later fails.
                            Owner.FirstPropertyXml = node.OuterXml;
                            do
                            {
                                // A fresh matcher per node keeps the delegates below bound to this
                                // node's name. The name starts out empty, so an early failure logs
                                // an empty field name.
                                FieldNameMatcher matcher = new FieldNameMatcher();
                                matcher.FieldName = string.Empty;
                                string fieldType = string.Empty;
                                try
                                {
                                    string rawValue = XPathExtensions.GetValueOrEmpty(node);
                                    string resultValue = null;
                                    string localName = node.LocalName;
                                    // DecodeName reverses XML name escaping; for example
                                    // "My_x0020_Field" becomes "My Field". A fixed substring is
                                    // then removed before the name is matched.
                                    string decodedName = XmlConvert.DecodeName(localName);
                                    matcher.FieldName = decodedName.Replace(
                                        ResourceStrings.evb(),
                                        ""
                                    );
                                    // Two specific element names are renamed before lookup, so
                                    // those nodes resolve to different field definitions than
                                    // their raw names would.
                                    if (matcher.FieldName == ResourceStrings.evc())
                                        matcher.FieldName = ResourceStrings.evd();
                                    if (matcher.FieldName == ResourceStrings.eos())
                                        matcher.FieldName = ResourceStrings.esu();
                                    FieldDefinition matchedField = Fields.FirstOrDefault(matcher.MatchesField);
                                    if (matchedField == null)
                                    {
                                        LogHost.Execute(matcher.LogMissingField);
                                        // Inside a do/while, continue jumps to the MoveToNext
                                        // condition, so the unmatched node is skipped rather than
                                        // retried.
                                        continue;
                                    }

                                    // fieldType is recorded here so the outer catch can report the
                                    // type alongside the name if a later step fails.
                                    int fieldKind = matchedField.FieldTypeKind2;
                                    fieldType = matchedField.TypeAsString;
                                    // Dates are detected either by one of two field names
                                    // (compared ignoring case) or by field kind 4.
                                    if (string.Equals(
                                            matcher.FieldName,
                                            ResourceStrings.esv(),
                                            StringComparison.InvariantCultureIgnoreCase
                                        ) ||
                                        string.Equals(
                                            matcher.FieldName,
                                            ResourceStrings.esw(),
                                            StringComparison.InvariantCultureIgnoreCase
                                        ) ||
                                        fieldKind == 4)
                                    {
                                        DateTime dateValue = DateTime.MinValue;
                                        if (!string.IsNullOrEmpty(rawValue))
                                        {
                                            // TryParseDate is tried first. DateTime.Parse is the
                                            // fallback and throws on text it cannot read; that
                                            // exception is caught below and logged, and the field
                                            // is skipped.
                                            if (!Owner.TryParseDate(rawValue, out dateValue))
                                                dateValue = DateTime.Parse(rawValue);
                                        }
                                        // An empty raw value leaves dateValue at MinValue, so the
                                        // text is stored unchanged. Otherwise the parsed date is
                                        // re-rendered with ToString in the current culture.
                                        if (dateValue != DateTime.MinValue)
                                            rawValue = dateValue.ToString();
                                        // Add throws if this field is already a key, for example
                                        // when two nodes map to the same definition. The outer
                                        // catch logs that, and the first entry stays.
                                        metadata.Add(matchedField, new TextPair(rawValue, rawValue));
                                    }
                                    else if (matchedField.TypeAsString == ResourceStrings.dze())
                                    {
                                        // Looks up this field's node in Owner.navigatorCopy using
                                        // a path built from the field name. When it is absent,
                                        // resultValue stays null and only the raw text is
                                        // meaningful.
                                        if (Owner.navigatorCopy.SelectSingleNode(
                                                ResourceStrings.eve() + matcher.FieldName + ResourceStrings.Һ(),
                                                SharePointClient.DefaultNamespaces
                                            ) != null)
                                        {
                                            resultValue = XPathExtensions.GetValueOrEmpty(
                                                Owner.navigatorCopy.SelectSingleNode(
                                                    ResourceStrings.eve() + matcher.FieldName + ResourceStrings.Һ(),
                                                    SharePointClient.DefaultNamespaces
                                                )
                                            );
                                            // Appends the raw value to the looked-up value with a
                                            // fixed separator between them.
                                            resultValue += ResourceStrings.evf() + rawValue;
                                        }
                                        metadata.Add(matchedField, new TextPair(rawValue, resultValue));
                                    }
                                    else if (matchedField.TypeAsString == ResourceStrings.dzf())
                                    {
                                        // Splits the raw text into parts that are paired by
                                        // position with child nodes under the field's node in
                                        // Owner.navigatorCopy.
                                        string[] parts = Owner.SplitValues(rawValue);
                                        if (Owner.navigatorCopy.SelectSingleNode(
                                                ResourceStrings.eve() + matcher.FieldName + ResourceStrings.Һ(),
                                                SharePointClient.DefaultNamespaces
                                            ) != null)
                                        {
                                            XPathNavigator multiNode = Owner.navigatorCopy.SelectSingleNode(
                                                ResourceStrings.eve() + matcher.FieldName + ResourceStrings.Һ(),
                                                SharePointClient.DefaultNamespaces
                                            );
                                            int partIndex = 0;
                                            foreach (XPathNavigator currentNode in multiNode.Select(
                                                         ResourceStrings.emc(),
                                                         SharePointClient.DefaultNamespaces
                                                     ))
                                            {
                                                // A null part skips its node, but the index still
                                                // advances so later nodes stay aligned with their
                                                // parts. For nodes "A","B" and parts ["1", null],
                                                // only A and 1 are appended. Appending to a null
                                                // string starts from empty.
                                                if (parts[partIndex] != null)
                                                    resultValue += currentNode.Value + ResourceStrings.eew() + parts[partIndex] + ResourceStrings.ш();
                                                partIndex++;
                                            }
                                        }
                                        metadata.Add(matchedField, new TextPair(rawValue, resultValue));
                                    }
                                    else if (matchedField.TypeAsString == ResourceStrings.etk())
                                    {
                                        // Same lookup as the branches above but without the
                                        // trailing path segment, taking the node's value directly.
                                        if (Owner.navigatorCopy.SelectSingleNode(
                                                ResourceStrings.eve() + matcher.FieldName,
                                                SharePointClient.DefaultNamespaces
                                            ) != null)
                                            resultValue = XPathExtensions.GetValueOrEmpty(
                                                Owner.navigatorCopy.SelectSingleNode(
                                                    ResourceStrings.eve() + matcher.FieldName,
                                                    SharePointClient.DefaultNamespaces
                                                )
                                            );
                                        metadata.Add(matchedField, new TextPair(rawValue, resultValue));
                                    }
                                    else if (matchedField.TypeAsString == ResourceStrings.etl())
                                    {
                                        // This branch has its own catch, so a failed lookup is
                                        // logged with a separate message, and the field is then
                                        // left out of the result.
                                        try
                                        {
                                            // Pairs parts with child nodes by position, like the
                                            // multi-value branch. Here it takes each child's
                                            // sub-node value and appends the part with no
                                            // separator.
                                            string[] lookupParts = Owner.SplitValues(rawValue);
                                            if (Owner.navigatorCopy.SelectSingleNode(
                                                    ResourceStrings.eve() + matcher.FieldName,
                                                    SharePointClient.DefaultNamespaces
                                                ) != null)
                                            {
                                                XPathNavigator lookupNode = Owner.navigatorCopy.SelectSingleNode(
                                                    ResourceStrings.eve() + matcher.FieldName,
                                                    SharePointClient.DefaultNamespaces
                                                );
                                                int lookupIndex = 0;
                                                foreach (XPathNavigator lookupCurrent in lookupNode.Select(
                                                             ResourceStrings.emc(),
                                                             SharePointClient.DefaultNamespaces
                                                         ))
                                                {
                                                    string lookupValue = XPathExtensions.GetValueOrEmpty(
                                                        lookupCurrent.SelectSingleNode(
                                                            ResourceStrings.evg(),
                                                            SharePointClient.DefaultNamespaces
                                                        )
                                                    );
                                                    // Null parts are skipped while the index still
                                                    // advances, keeping later pairs aligned.
                                                    if (lookupParts[lookupIndex] != null)
                                                        resultValue += lookupValue + lookupParts[lookupIndex];
                                                    lookupIndex++;
                                                }
                                            }
                                            metadata.Add(matchedField, new TextPair(rawValue, resultValue));
                                        }
                                        catch (Exception innerError)
                                        {
                                            // Logs the field name and message under its own
                                            // message key. No entry is added for the field.
                                            LogHost.GetLogger().WriteError(
                                                Guid.Empty,
                                                ResourceStrings.eux(),
                                                ResourceStrings.evh(),
                                                new string[] { matcher.FieldName, innerError.Message }
                                            );
                                        }
                                    }
                                    else
                                        metadata.Add(matchedField, new TextPair(rawValue, rawValue));
                                }
                                catch (Exception itemError)
                                {
                                    // Per-node failures log the field name, its type (empty if the
                                    // failure came before the type was read) and the message. The
                                    // loop then moves on to the next sibling.
                                    LogHost.GetLogger().WriteError(
                                        Guid.Empty,
                                        ResourceStrings.eux(),
                                        ResourceStrings.etp(),
                                        new string[] { matcher.FieldName, fieldType, itemError.Message }
                                    );
                                }
                            }
                            while (node.MoveToNext());
                        }
                    }
                    catch (Exception pageError)
                    {
                        // A failure outside a single node, such as loading fields or the document,
                        // ends the walk. Entries added before the failure are still returned.
                        LogHost.GetLogger().WriteError(
                            Guid.Empty,
                            ResourceStrings.eux(),
                            ResourceStrings.etg(),
                            new string[] { pageError.Message }
                        );
                    }
                    return metadata;
                }

                [System.Diagnostics.DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            internal sealed class FieldValueResolver : IAsyncStateMachine
            {
                /// <summary>
                /// 0 means resuming, -1 means running and -2 means done. It must be set to -1
                /// before the first MoveNext, because the default 0 is read as resuming.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder<string> Builder;
                public DocumentContext Owner;

                private TaskAwaiter<string> runAwaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    string result;
                    try
                    {
                        TaskAwaiter<string> awaiter;
                        if (State == 0)
                        {
                            awaiter = runAwaiter;
                            runAwaiter = default(TaskAwaiter<string>);
                            State = -1;
                        }
                        else
                        {
                            awaiter = RunAsync().GetAwaiter();
                            if (!awaiter.IsCompleted)
                            {
                                State = 0;
                                runAwaiter = awaiter;
                                FieldValueResolver stateMachine = this;
                                Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                return;
                            }
                        }
                        result = awaiter.GetResult();
                    }
                    catch (Exception ex)
                    {
                        State = -2;
                        Builder.SetException(ex);
                        return;
                    }
                    State = -2;
                    Builder.SetResult(result);
                }

                /// <summary>
                /// For document libraries, returns Owner.LibraryValue when the library check yields
                /// true and an empty string otherwise. For other lists, finds one field on the
                /// parent list and resolves only that field's metadata.
                /// </summary>
                private async Task<string> RunAsync()
                {
                    if (Owner.Source.Endpoint.BaseType == SPBaseType.DocumentLibrary)
                    {
                        // Awaits the task exposed by documentLibraryCheck.Value; its result alone
                        // decides between LibraryValue and empty.
                        bool hasAny = await Owner.documentLibraryCheck.Value;
                        if (hasAny)
                        {
                            return Owner.LibraryValue;
                        }

                        return string.Empty;
                    }

                    List<FieldDefinition> fieldList = new List<FieldDefinition>();
                    IList<FieldDefinition> fields = await Owner.Source.ParentList.Fields;
                    // The predicate delegate is created on first use and cached in
                    // SecondNamePredicate, so later calls reuse it. No matching field gives an
                    // empty string.
                    FieldDefinition field = fields.FirstOrDefault(
                        PropertyPredicates.SecondNamePredicate ??
                        (PropertyPredicates.SecondNamePredicate = PropertyPredicates.Instance.MatchesSecondField)
                    );
                    if (field == null)
                    {
                        return string.Empty;
                    }

                    fieldList.Add(field);
                    // Passing a one-element list restricts the metadata walk to this field, so
                    // other property nodes are logged as missing and skipped.
                    Dictionary<FieldDefinition, TextPair> metadata = await Owner.GetMetadataAsync(fieldList);
                    // The indexer throws if the walk added no entry for the field, and that
                    // exception faults the returned task. A null ValueText becomes an empty
                    // string.
                    return metadata[field].ValueText ?? string.Empty;
                }

                [System.Diagnostics.DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            internal sealed class MountStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// Same state convention as the other machines: it must be set to -1 before
                /// starting, since 0 means resuming.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder Builder;
                public DocumentContext Owner;

                private TaskAwaiter runAwaiter;

                void IAsyncStateMachine.MoveNext()
                {
                    try
                    {
                        TaskAwaiter awaiter;
                        if (State == 0)
                        {
                            awaiter = runAwaiter;
                            runAwaiter = default(TaskAwaiter);
                            State = -1;
                        }
                        else
                        {
                            awaiter = RunAsync().GetAwaiter();
                            if (!awaiter.IsCompleted)
                            {
                                State = 0;
                                runAwaiter = awaiter;
                                MountStateMachine stateMachine = this;
                                Builder.AwaitUnsafeOnCompleted(ref awaiter, ref stateMachine);
                                return;
                            }
                        }
                        awaiter.GetResult();
                    }
                    catch (Exception ex)
                    {
                        State = -2;
                        Builder.SetException(ex);
                        return;
                    }
                    State = -2;
                    Builder.SetResult();
                }

                /// <summary>
                /// Loads the properties for the source's version number and passes the properties
                /// element to Owner.LoadProperties. Failures are logged, not thrown, so mounting
                /// completes normally either way.
                /// </summary>
                private async Task RunAsync()
                {
                    try
                    {
                        XPathDocument document = await Owner.Client2.LoadXmlDocumentAsync(
                            string.Format(
                                ResourceStrings.eva(),
                                Owner.Source.Web.Url,
                                Owner.Source.Endpoint.Id,
                                Owner.Source.VersionNumber
                            ),
                            default(CancellationToken)
                        );
                        // The null-conditional chain means a null document or a missing properties
                        // element skips LoadProperties with nothing logged.
                        XPathNavigator navigator = document?.CreateNavigator();
                        XPathNavigator propertiesNode = navigator?.SelectSingleNode(
                            ResourceStrings.ejz(),
                            SharePointClient.DefaultNamespaces
                        );
                        if (propertiesNode != null)
                            Owner.LoadProperties(propertiesNode);
                    }
                    catch (Exception innerError)
                    {
                        // The error entry carries the web URL, endpoint id, version number and
                        // message, enough to identify which version request failed.
                        LogHost.GetLogger().WriteError(
                            Guid.Empty,
                            ResourceStrings.eux(),
                            ResourceStrings.ejo(),
                            new string[] { Owner.Source.Web.Url, Owner.Source.Endpoint.Id.ToString(), Owner.Source.VersionNumber, innerError.Message }
                        );
                    }
                }

                [System.Diagnostics.DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            internal sealed partial class CopyToStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// The same State and Builder pattern as the machines above; here the builder
                /// yields a bool.
                /// </summary>
                public int State;
                public AsyncTaskMethodBuilder<bool> Builder;
                public Stream Destination;
                public DocumentContext Owner;

                /// <summary>
                /// These fields keep the copy's locals alive across awaits, because suspended state
                /// has to live on the machine rather than on the stack.
                /// </summary>
                private bool succeeded;
                private string siteUrl;
                private string fileName;
                private ContentScanner library;
                private string contentType;
                private HttpResponseMessage response;
                private HttpResponseMessage pendingResponse;
                private Exception caughtException;
                /// <summary>
                /// Two awaiters are kept because the machine suspends on both a response-returning
                /// task and a plain task, and each suspension must store the awaiter it will resume
                /// with.
                /// </summary>
                private TaskAwaiter<HttpResponseMessage> responseAwaiter;
                private TaskAwaiter copyAwaiter;
            }
        }
    }
}
