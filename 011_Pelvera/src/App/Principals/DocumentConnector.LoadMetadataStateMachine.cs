#region Using Directives

using App.Helpers;
using Microsoft.SharePoint.Client;
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Xml;

#endregion


namespace App.Principals
{
    public partial class DocumentConnector
    {
        /// <summary>
        /// Names optional operations a connector can report support for; the only member shown is
        /// CopyToStream.
        /// </summary>
        public enum FeatureSupported
        {
            CopyToStream,
        }

        /// <summary>
        /// Implemented by cache entries that fill their values from a source document of type T,
        /// which here is an XmlNode.
        /// </summary>
        private interface ICacheSource<T> where T : class
        {
            void LoadProperties(T document);
        }

        private sealed partial class DocumentItem : CacheBase, ICacheSource<XmlNode>
        {
            internal sealed partial class LoadMetadataStateMachine : IAsyncStateMachine
            {
                /// <summary>
                /// Compiler-style async state machine for loading metadata. State 0 resumes after
                /// the user directory await, state 1 after the field list await, and any other
                /// value is a fresh start. It is set to -2 once finished.
                /// </summary>
                void IAsyncStateMachine.MoveNext()
                {
                    int currentState = state;
                    TaskAwaiter<UserDirectory> directoryAwaiter;
                    LoadMetadataStateMachine machine;
                    TaskAwaiter<IList<FieldDefinition>> listAwaiter;
                    try
                    {
                        // Per-run data is created only on a fresh start. A resumed run must keep
                        // the title map and filter it built before suspending.
                        if (currentState != 0 && currentState != 1)
                        {
                            titleState = new TitleFilterState();
                            columnIndexes = new Dictionary<string, int>();
                            // Every log entry for this document uses this filter text, so it falls
                            // back to a resource string when the item has no server-relative URL.
                            titleState.titleFilter = owner.serverRelativeUrl ?? ResourceStrings.ess();
                        }

                        try
                        {
                            // On resume the stored awaiter is copied out and its field cleared,
                            // and the state is set to -1 ("running") before GetResult is called.
                            if (currentState == 1)
                            {
                                listAwaiter = itemsAwaiter;
                                itemsAwaiter = default(TaskAwaiter<IList<FieldDefinition>>);
                                state = currentState = -1;
                            }
                            else
                            {
                                if (currentState == 0)
                                {
                                    directoryAwaiter = contextAwaiter;
                                    contextAwaiter = default(TaskAwaiter<UserDirectory>);
                                    state = currentState = -1;
                                }
                                else
                                {
                                    // The attribute container element is read before the first
                                    // await, so it is already in place whichever path resumes.
                                    rootElement = document.DocumentElement[ResourceStrings.eoz()];
                                    directoryAwaiter = owner.aur.PendingContext.GetAwaiter();
                                    if (!directoryAwaiter.IsCompleted)
                                    {
                                        // The state and awaiter are saved before
                                        // AwaitUnsafeOnCompleted, because the continuation may run
                                        // on another thread right away.
                                        state = currentState = 0;
                                        contextAwaiter = directoryAwaiter;
                                        machine = this;
                                        builder.AwaitUnsafeOnCompleted(ref directoryAwaiter, ref machine);
                                        return;
                                    }
                                }

                                // The directory result is kept only as its user map; the directory
                                // reference is cleared at once.
                                css = directoryAwaiter.GetResult();
                                entryMap = css.Users;
                                css = null;

                                // преобразовать формат мета-данных -> id в title -> id
                                entryEnumerator = entryMap.GetEnumerator();
                                // Builds title -> id from id -> user. When two users share a
                                // title, the first one enumerated wins and later duplicates are
                                // skipped, so Add never throws on a repeated key.
                                try
                                {
                                    while (entryEnumerator.MoveNext())
                                    {
                                        keyMatcher = new KeyTitleMatcher();
                                        keyMatcher.entry = entryEnumerator.Current;
                                        if (columnIndexes.Where(keyMatcher.MatchesTitle).Count() == 0)
                                            columnIndexes.Add(keyMatcher.entry.Value.Title, keyMatcher.entry.Key);
                                        keyMatcher = null;
                                    }
                                }
                                finally
                                {
                                    // The state is negative (-1) here unless the method is
                                    // suspending. Disposal is skipped only on a suspend path, and
                                    // this loop has no await in it, so the enumerator is always
                                    // disposed.
                                    if (currentState < 0 && entryEnumerator != null)
                                        entryEnumerator.Dispose();
                                }

                                entryEnumerator = null;


                                // Second await, for the field definitions of the list. It resumes
                                // as state 1.
                                listAwaiter = owner.auq.EHXAcZ.ftz.GetAwaiter();
                                if (!listAwaiter.IsCompleted)
                                {
                                    state = currentState = 1;
                                    itemsAwaiter = listAwaiter;
                                    machine = this;
                                    builder.AwaitUnsafeOnCompleted(ref listAwaiter, ref machine);
                                    return;
                                }
                            }

                            csv = listAwaiter.GetResult();
                            itemList = csv;
                            csv = null;

                            // извлечь и обработать атрибуты
                            itemEnumerator = rootElement.ChildNodes.GetEnumerator();
                            try
                            {
                                while (itemEnumerator.MoveNext())
                                {
                                    currentNode = (XmlNode) itemEnumerator.Current;
                                    nodeEnumerator = currentNode.Attributes.GetEnumerator();
                                    try
                                    {
                                        while (nodeEnumerator.MoveNext())
                                        {
                                            currentAttribute = (XmlAttribute) nodeEnumerator.Current;
                                            try
                                            {
                                                itemMatcher = new ItemMatcher();
                                                itemMatcher.titleState = titleState;
                                                listTitle = currentAttribute.Value;
                                                valueText2 = null;
                                                // The attribute name has a resource-defined marker
                                                // removed before it is matched to a field title. One
                                                // special name is also remapped to a different
                                                // title.
                                                itemMatcher.targetTitle = currentAttribute.Name.Replace(ResourceStrings.est(), "");
                                                if (itemMatcher.targetTitle == ResourceStrings.eos())
                                                    itemMatcher.targetTitle = ResourceStrings.esu();
                                                itemMatcher.matchedItem = itemList.FirstOrDefault(itemMatcher.TitleEquals);
                                                // An attribute with no matching field is logged and
                                                // skipped, and nothing is added for it.
                                                if (itemMatcher.matchedItem == null)
                                                {
                                                    Diagnostics2.LogHost
                                                       .Trace(itemMatcher.WarnMissingTitle);
                                                    continue;
                                                }

                                                // Only the first attribute that maps to a field is
                                                // kept. itemMap.Add would throw on a repeat, so
                                                // repeats are logged and skipped here.
                                                if (itemMap.ContainsKey(itemMatcher.matchedItem))
                                                {
                                                    Diagnostics2.LogHost
                                                       .Trace(itemMatcher.WarnDuplicateTitle);
                                                    continue;
                                                }

                                                // Two named columns and any DateTime field take the
                                                // date path, whatever their declared type.
                                                if (
                                                    (itemMatcher.targetTitle.Equals(ResourceStrings.esv(),
                                                         StringComparison.InvariantCultureIgnoreCase)) ||
                                                    (itemMatcher.targetTitle.Equals(ResourceStrings.esw(),
                                                         StringComparison.InvariantCultureIgnoreCase)) ||
                                                    itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.DateTime)
                                                {
                                                    try
                                                    {
                                                        valueText2 = null;
                                                        // MinValue is the "no date" marker. When parsing
                                                        // yields nothing, the display value stays null, but
                                                        // the raw text is still stored.
                                                        timestamp = DateTime.MinValue;
                                                        if (!string.IsNullOrEmpty(listTitle))
                                                        {
                                                            if (!owner.zJfRZ(StringExtensions.AfterSeparator(listTitle), out timestamp))
                                                            {
                                                                if (!DateTime.TryParse(StringExtensions.AfterSeparator(listTitle), out timestamp))
                                                                {
                                                                    timestamp = DateTime.Parse(listTitle);
                                                                }
                                                            }
                                                        }

                                                        // Only a real parsed date is formatted, using the
                                                        // current culture's default pattern.
                                                        if (timestamp != DateTime.MinValue)
                                                        {
                                                            valueText2 = timestamp.ToString();
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        // A parse failure is logged with the column and the
                                                        // filter. Execution then falls through, so the raw
                                                        // value is still added with a null display value.
                                                        caughtError = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.esx(), new string[]
                                                            {
                                                                itemMatcher.targetTitle, itemMatcher.titleState.titleFilter,
                                                                caughtError
                                                                   .Message
                                                            });
                                                    }

                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                }
                                                else if (itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.Boolean)
                                                {
                                                    // A yes/no value is shown as a display string only
                                                    // for the two recognised raw flags. Any other text
                                                    // leaves the display value null.
                                                    if (!string.IsNullOrEmpty(listTitle))
                                                    {
                                                        if (listTitle == ResourceStrings.dzk())
                                                            valueText2 = ResourceStrings.esy();
                                                        else if (listTitle == ResourceStrings.Қ())
                                                            valueText2 = ResourceStrings.esz();
                                                    }

                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.eta() ||
                                                         itemMatcher.matchedItem.weeug == ResourceStrings.etb()
                                                        )
                                                {
                                                    // For these two field kinds the display value is the
                                                    // text after the separator.
                                                    valueText2 = StringExtensions.AfterSeparator(listTitle);
                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                }
                                                else if (itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.WorkflowStatus ||
                                                         itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.ModStat)
                                                {
                                                    // just select one (by index)
                                                    loopIndex = 0;
                                                    messageText = listTitle;
                                                    int.TryParse(messageText, out loopIndex);
                                                    // An index beyond the list throws, and the catch
                                                    // logs it, so nothing is added for this attribute.
                                                    try
                                                    {
                                                        if (itemMatcher.matchedItem.ChoiceValues.Count > 0)
                                                        {
                                                            if (itemMatcher.matchedItem.ChoiceValues[loopIndex] != null)
                                                            {
                                                                valueText2 = itemMatcher.matchedItem.ChoiceValues[loopIndex];
                                                                valueText2 = StringExtensions.AfterSeparator(valueText2);
                                                            }
                                                        }

                                                        itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        messageError = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.etc(), new string[]
                                                            {
                                                                ResourceStrings.etd(), ResourceStrings.ete(),
                                                                itemMatcher.titleState.titleFilter,
                                                                messageError.Message
                                                            });
                                                    }

                                                    messageText = null;
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.etf() || itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.User)
                                                {
                                                    // User values are split into parts. The first part
                                                    // looks like "#13" and is matched to a user id
                                                    // through the title map, which turns it into that
                                                    // user's title.
                                                    try
                                                    {
                                                        messageArgs = owner.avt(currentAttribute.Value);
                                                        if (messageArgs != null && messageArgs.Count() > 0 && columnIndexes != null &&
                                                            columnIndexes.Count > 0)
                                                        {
                                                            indexFilter = new IndexMatchFilter();
                                                            indexFilter.targetIndex =
                                                                0; // first character is #, then numeric index. example: #13
                                                            keyText = messageArgs[0];
                                                            keyText = keyText.Trim(new char[] { '#' });
                                                            int.TryParse(keyText, out indexFilter.targetIndex);
                                                            // When the id is 0 or does not parse, there is no
                                                            // lookup and the display value stays null. An id
                                                            // with no match gives a default pair, whose Key is
                                                            // null.
                                                            if (indexFilter.targetIndex != 0)
                                                            {
                                                                currentPair = columnIndexes.Where(indexFilter.MatchesIndex).FirstOrDefault();
                                                                valueText2 = currentPair.Key;
                                                                currentPair = default(KeyValuePair<string, int>);
                                                            }

                                                            indexFilter = null;
                                                            keyText = null;
                                                        }
                                                        else
                                                        {
                                                            // When there are no parts or the title map is empty,
                                                            // the display value falls back to the text after the
                                                            // separator.
                                                            valueText2 = StringExtensions.AfterSeparator(currentAttribute.Value);
                                                        }

                                                        itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                        messageArgs = null;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        pairError = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.etg(), new string[]
                                                            {
                                                                ResourceStrings.eth(),
                                                                itemMatcher.titleState.titleFilter,
                                                                pairError.Message
                                                            });
                                                        // On failure nothing is added for this field; only
                                                        // listTitle is reset to the raw value.
                                                        listTitle = currentAttribute.Value; // leave default
                                                    }
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.eti()
                                                         )
                                                {
                                                    // For multi-user values every "#id" part is turned
                                                    // into a title, and the titles are joined with the
                                                    // resource separator, then the trailing ';' is
                                                    // removed. For example, parts #3 and #7 give
                                                    // "Alice;Bob".
                                                    try
                                                    {
                                                        fieldText = string.Empty;
                                                        fieldArgs = owner.avt(currentAttribute.Value);
                                                        fieldSource = CacheBase.sECn9(fieldArgs);
                                                        if (fieldSource != null && columnIndexes != null && columnIndexes.Count > 0)
                                                        {
                                                            fieldEnumerator = fieldSource.GetEnumerator();
                                                            try
                                                            {
                                                                while (fieldEnumerator.MoveNext())
                                                                {
                                                                    fieldName = fieldEnumerator.Current;
                                                                    // Each part has its own try, so one bad id is logged
                                                                    // and the other parts are still joined.
                                                                    try
                                                                    {
                                                                        valueFilter = new IndexMatchFilterAlt();
                                                                        valueFilter.targetIndex =
                                                                            0; // first character is #, then numeric index. example: #13
                                                                        valueText = fieldName;
                                                                        valueText = valueText.Trim(new char[] { '#' });
                                                                        int.TryParse(valueText, out valueFilter.targetIndex);
                                                                        if (valueFilter.targetIndex != 0)
                                                                        {
                                                                            valuePair = columnIndexes.Where(valueFilter.MatchesIndexAlt)
                                                                                .FirstOrDefault();
                                                                            fieldText = fieldText + valuePair.Key + ResourceStrings.ш();
                                                                            valuePair = default(KeyValuePair<string, int>);
                                                                        }

                                                                        valueFilter = null;
                                                                        valueText = null;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        firstError = ex;
                                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(
                                                                            Guid.Empty, ResourceStrings.epk(), ResourceStrings.etg(),
                                                                            new string[]
                                                                            {
                                                                                ResourceStrings.etj(),
                                                                                itemMatcher.titleState.titleFilter,
                                                                                firstError.Message
                                                                            });
                                                                    }

                                                                    fieldName = null;
                                                                }
                                                            }
                                                            finally
                                                            {
                                                                if (currentState < 0 && fieldEnumerator != null)
                                                                    fieldEnumerator.Dispose();
                                                            }

                                                            fieldEnumerator = null;
                                                            fieldText = fieldText.TrimEnd(new char[] { ';' });
                                                            valueText2 = fieldText;
                                                        }
                                                        else
                                                        {
                                                            valueText2 = StringExtensions.AfterSeparator(currentAttribute.Value);
                                                        }

                                                        fieldText = null;
                                                        fieldArgs = null;
                                                        fieldSource = null;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        secondError = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.etg(), new string[]
                                                            {
                                                                ResourceStrings.etj(),
                                                                itemMatcher.titleState.titleFilter,
                                                                secondError.Message
                                                            });
                                                        // After any failure for the whole value, the display
                                                        // value falls back to the text after the separator,
                                                        // and the finally block still adds it.
                                                        valueText2 = StringExtensions.AfterSeparator(currentAttribute.Value);
                                                    }
                                                    finally
                                                    {
                                                        // The add is in the finally block so that the value
                                                        // is stored on both the success path and the failure
                                                        // path.
                                                        if (currentState < 0)
                                                        {
                                                            itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                        }
                                                    }
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.etk())
                                                {
                                                    // For this kind, only the text before the first '|'
                                                    // is used, and only if the raw value contains the
                                                    // resource marker. Otherwise, or when that part is
                                                    // empty, the whole value is used.
                                                    labelText = string.Empty;
                                                    labelName = currentAttribute.Value;
                                                    if (labelName
                                                       .Contains(ResourceStrings.н()))
                                                    {
                                                        labelArgs = labelName.Split(new char[] { '|' });
                                                        if (labelArgs.Count() > 0)
                                                        {
                                                            labelText = labelArgs[0];
                                                        }

                                                        labelArgs = null;
                                                    }

                                                    if (string.IsNullOrEmpty(labelText))
                                                    {
                                                        labelText = labelName;
                                                    }

                                                    valueText2 = StringExtensions.AfterSeparator(labelText);
                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                    labelText = null;
                                                    labelName = null;
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.etl())
                                                {
                                                    // The parts come in pairs: even index, then odd
                                                    // index. Only the odd-index part of each pair is
                                                    // kept, and these are joined with ';'. With an odd
                                                    // count the last part is dropped; for example, 5
                                                    // parts give 2 entries.
                                                    hintText = string.Empty;
                                                    hintArgs = owner.avt(currentAttribute.Value);
                                                    detailText = string.Empty;
                                                    summaryText = string.Empty;
                                                    firstCount = 0;
                                                    secondCount = 1;
                                                    outputText = string.Empty;
                                                    if (hintArgs != null && hintArgs.Count() > 0)
                                                    {
                                                        outputCount = hintArgs.Count() / 2;
                                                        outputIndex = 0;
                                                        for (; outputIndex < outputCount; outputIndex++
                                                        )
                                                        {
                                                            detailText = hintArgs[firstCount];
                                                            summaryText = hintArgs[secondCount];
                                                            summaryText = summaryText.Trim(new char[] { '#' });
                                                            detailText = detailText.Trim(new char[] { '#' });
                                                            outputText = outputText + summaryText + ResourceStrings.ш();

                                                            firstCount = firstCount + 2;
                                                            secondCount = secondCount + 2;
                                                        }

                                                        outputText = outputText.TrimEnd(new char[] { ';' });
                                                        valueText2 = outputText;
                                                    }
                                                    else
                                                    {
                                                        valueText2 = StringExtensions.AfterSeparator(currentAttribute.Value);
                                                    }

                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                    hintText = null;
                                                    hintArgs = null;
                                                    detailText = null;
                                                    summaryText = null;
                                                    outputText = null;
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.etm() ||
                                                         itemMatcher.matchedItem.FieldTypeKind2 == (int) FieldType.Currency
                                                        )
                                                { // currency
                                                    rowText2 = string.Empty;
                                                    cellText = string.Empty;
                                                    cellName = currentAttribute.Value;
                                                    // A locale id of 0 means none is set, so the value
                                                    // is left unprefixed. Otherwise that culture's
                                                    // currency symbol is put before the raw text, which
                                                    // is not reformatted. For example, a locale id of
                                                    // 1033 with "12.5" gives "$12.5".
                                                    if (itemMatcher.matchedItem.CurrencyLocaleId2 != 0)
                                                    {
                                                        // A locale id the runtime does not support makes
                                                        // CultureInfo throw. That is caught by the
                                                        // per-attribute handler, and nothing is added for
                                                        // this field.
                                                        cultureInfo = new CultureInfo(itemMatcher.matchedItem.CurrencyLocaleId2);
                                                        cellText = cultureInfo.NumberFormat.CurrencySymbol;
                                                        cultureInfo = null;
                                                    }

                                                    if (!string.IsNullOrEmpty(cellText))
                                                    {
                                                        rowText2 = cellText + cellName;
                                                    }
                                                    else
                                                    {
                                                        rowText2 = cellName;
                                                    }

                                                    valueText2 = rowText2;
                                                    itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                    rowText2 = null;
                                                    cellText = null;
                                                    cellName = null;
                                                }
                                                else if (
                                                    itemMatcher.matchedItem.weeug == ResourceStrings.dze()
                                                )
                                                {
                                                    // A lookup with at least two parts is stored as an
                                                    // id-and-text entry. The first part is the id, and
                                                    // text that does not parse gives 0. Fewer parts fall
                                                    // back to a plain text pair.
                                                    itemCache = null;
                                                    try
                                                    {
                                                        itemArgs = owner.avt(listTitle);
                                                        if (itemArgs != null && itemArgs.Count() > 1)
                                                        {
                                                            itemText = itemArgs[0];
                                                            itemIndex = 0;
                                                            if (!int.TryParse(itemText, out itemIndex))
                                                                itemIndex = 0;
                                                            ctx = itemArgs[1];
                                                            valueText2 = ctx.Trim(new char[] { '#' });
                                                            itemCache = new IdentifiedText(itemIndex, valueText2, listTitle);
                                                            itemText = null;
                                                            ctx = null;
                                                        }
                                                        else
                                                        {
                                                            valueText2 = StringExtensions.AfterSeparator(listTitle);
                                                            itemCache = new TextPair(valueText2, listTitle);
                                                        }

                                                        itemArgs = null;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        itemError = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.etn(), new string[]
                                                            {
                                                                itemMatcher.titleState.titleFilter, itemError
                                                                   .Message
                                                            });
                                                    }
                                                    finally
                                                    {
                                                        // The entry is added in the finally block only when
                                                        // one was built. After a failure itemCache stays
                                                        // null, so nothing is added.
                                                        if (currentState < 0)
                                                        {
                                                            if (itemCache != null)
                                                                itemMap.Add(itemMatcher.matchedItem, itemCache);
                                                        }
                                                    }

                                                    itemCache = null;
                                                }
                                                else if (itemMatcher.matchedItem.weeug == ResourceStrings.dzf())
                                                {
                                                    try
                                                    {
                                                        itemLabels = owner.avt(currentAttribute.Value);
                                                        rowIndex = 0;
                                                        rowCount = 1;
                                                        rowText = string.Empty;
                                                        rowName = string.Empty;
                                                        rowValue = string.Empty;
                                                        // For this kind the value is stored only when there
                                                        // are at least two parts. It holds the odd-index
                                                        // part of each pair, joined with ';'. With fewer
                                                        // parts nothing is added for the field.
                                                        if (itemLabels != null && itemLabels.Count() > 1)
                                                        {
                                                            columnIndex = itemLabels.Count() / 2;
                                                            columnCount = 0;
                                                            for (; columnCount < columnIndex; columnCount++
                                                            )
                                                            {
                                                                rowText = itemLabels[rowIndex];
                                                                rowName = itemLabels[rowCount];
                                                                rowName = rowName.Trim(new char[] { '#' });
                                                                rowText = rowText.Trim(new char[] { '#' });
                                                                rowValue = rowValue + rowName + ResourceStrings.ш();
                                                                rowIndex = rowIndex + 2;
                                                                rowCount = rowCount + 2;
                                                            }

                                                            rowValue = rowValue.TrimEnd(new char[] { ';' });
                                                            valueText2 = rowValue;
                                                            itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                        }

                                                        itemLabels = null;
                                                        rowText = null;
                                                        rowName = null;
                                                        rowValue = null;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        firstFailure = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.fxj(), new string[]
                                                            {
                                                                itemMatcher.titleState.titleFilter,
                                                                firstFailure.Message
                                                            });
                                                    }
                                                }
                                                else
                                                {
                                                    // all others as is  
                                                    try
                                                    {
                                                        // This check repeats the earlier duplicate guard. It
                                                        // skips the attribute when the field already has a
                                                        // value.
                                                        if (itemMap.ContainsKey(itemMatcher.matchedItem))
                                                        {
                                                            continue;
                                                        }

                                                        // Any other field type is stored unchanged as both
                                                        // the display value and the raw value.
                                                        valueText2 = currentAttribute.Value;

                                                        if (itemMatcher.matchedItem != null)
                                                            itemMap.Add(itemMatcher.matchedItem, new TextPair(valueText2, listTitle));
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        secondFailure = ex;
                                                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty,
                                                            ResourceStrings.epk(), ResourceStrings.eto(), new string[]
                                                            {
                                                                itemMatcher.titleState.titleFilter,
                                                                secondFailure.Message
                                                            });
                                                    }
                                                }

                                                itemMatcher = null;
                                                listTitle = null;
                                                valueText2 = null;
                                            }
                                            catch (Exception ex)
                                            {
                                                thirdFailure = ex;
                                                Diagnostics2.LogHost.GetActiveLogWriter().WriteWarning(Guid.Empty,
                                                    ResourceStrings.epk(), ResourceStrings.etp(),
                                                    new string[] {titleState.titleFilter, thirdFailure.Message});
                                            }

                                            currentAttribute = null;
                                        }
                                    }
                                    finally
                                    {
                                        // The attribute enumerator is disposed only when the state
                                        // shows no suspension. No await is inside this loop, so
                                        // the check always passes.
                                        if (currentState < 0)
                                        {
                                            IDisposable disposable = nodeEnumerator as IDisposable;
                                            if (disposable != null)
                                            {
                                                disposable.Dispose();
                                            }
                                        }
                                    }

                                    nodeEnumerator = null;
                                    currentNode = null;
                                }
                            }
                            finally
                            {
                                if (currentState < 0)
                                {
                                    IDisposable disposable = itemEnumerator as IDisposable;
                                    if (disposable != null)
                                    {
                                        disposable.Dispose();
                                    }
                                }
                            }

                            itemEnumerator = null;
                            rootElement = null;
                            entryMap = null;
                            itemList = null;
                        }
                        catch (Exception ex)
                        {
                            // An error outside the per-attribute handling, such as a missing
                            // container element, is logged and ends the run normally. It does not
                            // fault the task.
                            lastError = ex;
                            Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.epk(),
                                ResourceStrings.etq(), new string[] {titleState.titleFilter, lastError.Message});
                        }
                    }
                    catch (Exception ex)
                    {
                        // Only exceptions that escape the inner logging catch fault the task.
                        state = -2;
                        builder.SetException(ex);
                        return;
                    }

                    // The state is set to -2 to mark completion, so any later MoveNext call starts
                    // no new work.
                    state = -2;
                    builder.SetResult();
                }

                [System.Diagnostics.DebuggerHidden]
                void IAsyncStateMachine.SetStateMachine(IAsyncStateMachine stateMachine)
                {
                }
            }

            /// <summary>
            /// Captures one field so that a type-name predicate can be passed to LINQ. The match
            /// ignores case under the invariant culture.
            /// </summary>
            internal sealed class FieldFilterState
            {
                public FieldDefinition Field;

                internal bool MatchesTypeName(string typeName)
                {
                    // This throws NullReferenceException if Field has not been set.
                    return typeName.Equals(this.Field.weeug, StringComparison.InvariantCultureIgnoreCase);
                }
            }
        }
    }
}
