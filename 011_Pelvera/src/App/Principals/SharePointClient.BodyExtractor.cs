/*
 * Reads the body of a failed HTTP response asynchronously and extracts a readable message from it.
 * MoveNext starts ReadAsStringAsync and parks itself on the builder if the read is still pending.
 * When state is 0 it resumes from the stored awaiter. The body text is kept in urlLogger.url.
 * TryReadMessage tries that text as JSON through dynamic member lookups in TryReadJsonMessage,
 * then as XML through an XPath query. The static helpers build each dynamic call site once and
 * cache it in the ref field passed in.
 */
using System;
using System.IO;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Binder = Microsoft.CSharp.RuntimeBinder.Binder;

namespace App.Principals
{
    public partial class SharePointClient
    {
        private sealed partial class BodyExtractor : IAsyncStateMachine
        {
            /// <summary>
            /// The result is an empty string when the response succeeded, the body is blank, or no
            /// message is found. Failures while reading or parsing are logged and swallowed. Only
            /// an exception outside the inner try reaches SetException.
            /// </summary>
            void IAsyncStateMachine.MoveNext()
            {
                // A state of 0 means resumption after the body read completed asynchronously; any
                // other value is a fresh start.
                int currentState = state;
                string result = string.Empty;
                try
                {
                    // The buffer is created only on a fresh start, because on resumption the same
                    // instance must carry through the await. Starting its url empty keeps the
                    // catch below from logging stale text.
                    if (currentState != 0)
                    {
                        urlLogger = new ResponseBuffer();
                        urlLogger.url = string.Empty;
                    }

                    try
                    {
                        // Only a failed response carries an error body worth reading.
                        if (currentState == 0 || (response != null && !response.IsSuccessStatusCode))
                        {
                            TaskAwaiter<string> pending;
                            if (currentState != 0)
                            {
                                pending = response.Content.ReadAsStringAsync().GetAwaiter();
                                // If the read has not finished, state 0 and the stored awaiter let
                                // the next MoveNext call resume at the else branch. Returning here
                                // hands control back until then.
                                if (!pending.IsCompleted)
                                {
                                    state = 0;
                                    awaiter = pending;
                                    BodyExtractor stateMachine = this;
                                    builder.AwaitUnsafeOnCompleted(ref pending, ref stateMachine);
                                    return;
                                }
                            }
                            else
                            {
                                // On resumption the awaiter is taken back and its field cleared.
                                // State -1 stops a later call from taking this branch again.
                                pending = awaiter;
                                awaiter = default(TaskAwaiter<string>);
                                state = -1;
                            }

                            // GetResult rethrows any failure of the read, which the catch below
                            // logs.
                            urlLogger.url = pending.GetResult();
                            string message;
                            // If no message is found, the result stays the empty string set at the
                            // start.
                            if (TryReadMessage(out message))
                            {
                                result = message;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        error = ex;
                        // The body is logged only when it has text; a null or blank body is logged
                        // as an empty string.
                        LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnv(), new string[] { string.IsNullOrWhiteSpace(urlLogger.url) ? string.Empty : urlLogger.url, error.Message });
                    }
                }
                catch (Exception ex)
                {
                    // -2 marks the operation as finished, whether it ends in failure here or in
                    // success below.
                    state = -2;
                    builder.SetException(ex);
                    return;
                }

                state = -2;
                builder.SetResult(result);
            }

            /// <summary>
            /// JSON is tried first, and only when the body begins and ends with the two resource
            /// markers; XML is the fallback. Example: a body that starts with the first marker but
            /// lacks the closing one skips JSON and goes straight to XML. A JSON error is logged
            /// and the XML attempt still runs.
            /// </summary>
            private bool TryReadMessage(out string message)
            {
                message = null;
                if (string.IsNullOrWhiteSpace(urlLogger.url))
                {
                    return false;
                }

                LogHost.Trace(new Action(urlLogger.LogUrl));
                if (urlLogger.url.StartsWith(ResourceStrings.fnq()) && urlLogger.url.EndsWith(ResourceStrings.fnr()))
                {
                    try
                    {
                        object json = JObject.Parse(urlLogger.url);
                        if (TryReadJsonMessage(json, out message))
                        {
                            return true;
                        }
                    }
                    catch (JsonReaderException ex)
                    {
                        jsonError = ex;
                        LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnv(), new string[] { ResourceStrings.fnw(), urlLogger.url, jsonError.Message });
                    }
                    catch (Exception ex)
                    {
                        exception = ex;
                        LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnv(), new string[] { ResourceStrings.fnx(), urlLogger.url, exception.Message });
                    }
                }

                // DTDs are ignored and no resolver is set, so parsing fetches no external entities
                // or documents. If the body is not well-formed XML, the exception leaves this
                // method and MoveNext logs it, so the result stays empty.
                XmlReaderSettings settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
                using (XmlReader reader = XmlReader.Create(new StringReader(urlLogger.url), settings))
                {
                    document = new XPathDocument(reader);
                }
                navigator = document.CreateNavigator();
                // Prefixes in the query resolve through DefaultNamespaces, and the first matching
                // node's string value becomes the message.
                rootNavigator = navigator.SelectSingleNode(ResourceStrings.fny(), DefaultNamespaces);
                if (rootNavigator != null)
                {
                    message = rootNavigator.Value;
                    return true;
                }

                // The XML fields are cleared when nothing matched, so the parsed document is not
                // kept on the object.
                document = null;
                navigator = null;
                rootNavigator = null;
                return false;
            }

            /// <summary>
            /// Builds a short-circuit chain: json is not null, its first member is not null, that
            /// member's second member is not null, and that one's third member is not null. Each if
            /// runs its step only when found is not false, so no lookup runs on null. Example: a
            /// null first member turns found false at the second step, and the two deeper lookups
            /// are skipped.
            /// </summary>
            private static bool TryReadJsonMessage(object json, out string message)
            {
                message = null;

                object found = NotEqualNull(ref DynamicCallSites.CallSite01, json);
                if (!Check(ref DynamicCallSites.CallSite05, ExpressionType.IsFalse, found))
                {
                    found = And(ref DynamicCallSites.CallSite04, found,
                        NotEqualNull(ref DynamicCallSites.CallSite03,
                            GetMember(ref DynamicCallSites.CallSite02, ResourceStrings.fns(), json)));
                }

                if (!Check(ref DynamicCallSites.CallSite10, ExpressionType.IsFalse, found))
                {
                    found = And(ref DynamicCallSites.CallSite09, found,
                        NotEqualNull(ref DynamicCallSites.CallSite08,
                            GetMember(ref DynamicCallSites.CallSite07, ResourceStrings.fnt(),
                                GetMember(ref DynamicCallSites.CallSite06, ResourceStrings.fns(), json))));
                }

                if (!Check(ref DynamicCallSites.CallSite16, ExpressionType.IsFalse, found))
                {
                    found = And(ref DynamicCallSites.CallSite15, found,
                        NotEqualNull(ref DynamicCallSites.CallSite14,
                            GetMember(ref DynamicCallSites.CallSite13, ResourceStrings.fnu(),
                                GetMember(ref DynamicCallSites.CallSite12, ResourceStrings.fnt(),
                                    GetMember(ref DynamicCallSites.CallSite11, ResourceStrings.fns(), json)))));
                }

                // Only a complete three-level path continues; the text is a fourth member read
                // from the innermost object.
                if (!Check(ref DynamicCallSites.CallSite17, ExpressionType.IsTrue, found))
                {
                    return false;
                }

                object text = GetMember(ref DynamicCallSites.CallSite21, ResourceStrings.ffs(),
                    GetMember(ref DynamicCallSites.CallSite20, ResourceStrings.fnu(),
                        GetMember(ref DynamicCallSites.CallSite19, ResourceStrings.fnt(),
                            GetMember(ref DynamicCallSites.CallSite18, ResourceStrings.fns(), json))));
                // The static string method named by the resource is called on the text. When it
                // returns true, success is reported with an empty message, so MoveNext also
                // returns empty.
                if (Check(ref DynamicCallSites.CallSite23, ExpressionType.IsTrue,
                    InvokeStringMethod(ref DynamicCallSites.CallSite22, ResourceStrings.ebr(), text)))
                {
                    message = string.Empty;
                    return true;
                }

                // The path is read again through separate call sites and converted to string. If
                // the conversion fails, the general catch in TryReadMessage logs it and the XML
                // attempt follows.
                message = ConvertToString(ref DynamicCallSites.CallSite28,
                    GetMember(ref DynamicCallSites.CallSite27, ResourceStrings.ffs(),
                        GetMember(ref DynamicCallSites.CallSite26, ResourceStrings.fnu(),
                            GetMember(ref DynamicCallSites.CallSite25, ResourceStrings.fnt(),
                                GetMember(ref DynamicCallSites.CallSite24, ResourceStrings.fns(), json)))));
                return true;
            }

            /// <summary>
            /// Creates one argument info per flag, with no argument names.
            /// </summary>
            private static CSharpArgumentInfo[] Arguments(params CSharpArgumentInfoFlags[] flags)
            {
                CSharpArgumentInfo[] arguments = new CSharpArgumentInfo[flags.Length];
                for (int i = 0; i < flags.Length; i++)
                {
                    arguments[i] = CSharpArgumentInfo.Create(flags[i], null);
                }
                return arguments;
            }

            /// <summary>
            /// Each helper binds its call site on first use and stores it through the ref. Later
            /// calls with the same field reuse that bound site, so a field must always be paired
            /// with the same operation, member name and argument shape.
            /// </summary>
            private static bool Check(ref CallSite<Func<CallSite, object, bool>> site, ExpressionType operation, object operand)
            {
                if (site == null)
                {
                    site = CallSite<Func<CallSite, object, bool>>.Create(Binder.UnaryOperation(CSharpBinderFlags.None, operation, typeof(SharePointClient), Arguments(CSharpArgumentInfoFlags.None)));
                }
                return site.Target(site, operand);
            }

            private static object NotEqualNull(ref CallSite<Func<CallSite, object, object, object>> site, object operand)
            {
                if (site == null)
                {
                    site = CallSite<Func<CallSite, object, object, object>>.Create(Binder.BinaryOperation(CSharpBinderFlags.None, ExpressionType.NotEqual, typeof(SharePointClient), Arguments(CSharpArgumentInfoFlags.None, CSharpArgumentInfoFlags.Constant)));
                }
                // The null is passed as a constant argument, matching the Constant flag given when
                // the site was created.
                return site.Target(site, operand, null);
            }

            private static object And(ref CallSite<Func<CallSite, object, object, object>> site, object left, object right)
            {
                if (site == null)
                {
                    // BinaryOperationLogical makes this the second half of a dynamic &&; the
                    // IsFalse checks before each call supply the short-circuit.
                    site = CallSite<Func<CallSite, object, object, object>>.Create(Binder.BinaryOperation(CSharpBinderFlags.BinaryOperationLogical, ExpressionType.And, typeof(SharePointClient), Arguments(CSharpArgumentInfoFlags.None, CSharpArgumentInfoFlags.None)));
                }
                return site.Target(site, left, right);
            }

            private static object GetMember(ref CallSite<Func<CallSite, object, object>> site, string name, object target)
            {
                if (site == null)
                {
                    site = CallSite<Func<CallSite, object, object>>.Create(Binder.GetMember(CSharpBinderFlags.None, name, typeof(SharePointClient), Arguments(CSharpArgumentInfoFlags.None)));
                }
                return site.Target(site, target);
            }

            private static object InvokeStringMethod(ref CallSite<Func<CallSite, Type, object, object>> site, string name, object argument)
            {
                if (site == null)
                {
                    // The first argument is typeof(string), flagged as a static type, so the named
                    // member is invoked as a static method of string with the single argument.
                    site = CallSite<Func<CallSite, Type, object, object>>.Create(Binder.InvokeMember(CSharpBinderFlags.None, name, null, typeof(SharePointClient), Arguments(CSharpArgumentInfoFlags.UseCompileTimeType | CSharpArgumentInfoFlags.IsStaticType, CSharpArgumentInfoFlags.None)));
                }
                return site.Target(site, typeof(string), argument);
            }

            private static string ConvertToString(ref CallSite<Func<CallSite, object, string>> site, object value)
            {
                if (site == null)
                {
                    // With no explicit-conversion flag, the binder applies only an implicit
                    // conversion to string.
                    site = CallSite<Func<CallSite, object, string>>.Create(Binder.Convert(CSharpBinderFlags.None, typeof(string), typeof(SharePointClient)));
                }
                return site.Target(site, value);
            }
        }
    }
}
