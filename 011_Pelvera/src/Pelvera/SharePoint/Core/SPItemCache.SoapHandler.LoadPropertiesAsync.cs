/*
 * Turns one SOAP list-data XML response into display and raw values for an item's fields, adding
 * them to a dictionary that the caller supplies. Each attribute of each row under the rs:data
 * element names a column. The name loses its ows_ prefix and is matched to a field of the item's
 * containing list. The field's type then picks how its display value is built. User and multi-user
 * columns look up titles in a map built from the site's resolved principals before any row is
 * read. A field that already has an entry is skipped, so the first value seen for a field is the
 * one kept.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

using Microsoft.SharePoint.Client;

using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    public partial class SPItemCache
    {
        /// <summary>
        /// Named capabilities; the members have no explicit values, so they are numbered from zero
        /// in declaration order.
        /// </summary>
        public enum FeatureSupported
        {
            CopyToStream,
            GetSharingInformation
        }

        /// <summary>
        /// Generic loader restricted to reference types; SoapHandler implements it with XmlNode as
        /// the document type.
        /// </summary>
        private interface IPropertyLoader<T> where T : class
        {
            void LoadProperties(T document);
        }


        private sealed partial class SoapHandler : HandlerBase, IPropertyLoader<XmlNode>
        {
            /// <summary>
            /// Fills fieldWithValues in place and returns nothing. Exceptions raised inside the
            /// outer try are logged, not rethrown, so after a failure the caller keeps whatever
            /// entries were added before it.
            /// </summary>
            public async Task LoadPropertiesAsync(XmlDocument document, Dictionary<SPFieldCache, SPFieldValue> fieldWithValues)
            {
                // This text stands in the log entries below when ItemUrl is null.
                string itemUrlOrMessage = this.ItemUrl ?? "Item Url Not Set";
                // Maps a principal title to its id, so that user columns can turn a numeric id
                // back into a title.
                Dictionary<string, int> userTitleToId = new Dictionary<string, int>();

                try
                {
                    // The XmlElement indexer returns the first child element with this name, or
                    // null. A null result makes the loop below throw, and the outer catch logs it.
                    XmlElement xmlElement = document.DocumentElement["rs:data"];
                    SiteUserInformationCache siteUserInfo = await this.Web.SiteUserInfoList;
                    foreach (KeyValuePair<int, SPPrincipalCache> userAndGroup in siteUserInfo.ResolvedPrincipals)
                    {
                        // Keeps the first id seen for each title, compared by ordinal string
                        // equality; later principals with the same title are skipped.
                        if (userTitleToId.Where(e => e.Key.Equals(userAndGroup.Value.Title) == true).Count() == 0)
                        {
                            userTitleToId.Add(userAndGroup.Value.Title, userAndGroup.Key);
                        }
                    }

                    // The fields of the containing list, searched once per attribute to resolve
                    // its name.
                    IList<SPFieldCache> fieldKeys2 = await this.Item.ContainingList.Fields;

                    // Each child node is one row and each of its attributes is one column value.
                    // If several rows carry the same field, the first row's value wins because of
                    // the duplicate check below.
                    foreach (XmlNode childNode in xmlElement.ChildNodes)
                    {
                        foreach (XmlAttribute attribute in childNode.Attributes)
                        {
                            // A failure on one attribute is logged as a warning and only that
                            // attribute is skipped; the remaining attributes and rows are still
                            // processed.
                            try
                            {
                                string exposedValue = attribute.Value;
                                string displayValue = null;

                                // For example "ows_Title" becomes "Title". Replace removes every
                                // occurrence of the prefix, not only a leading one.
                                string fieldInternalName = attribute.Name.Replace("ows_", "");
                                // The size column is looked up under FileSizeDisplay instead of
                                // its own name.
                                if (fieldInternalName == "File_x0020_Size")
                                {
                                    fieldInternalName = "FileSizeDisplay";
                                }

                                // Takes the first list field for which EquivalentTo reports a
                                // match with the stripped name.
                                SPFieldCache @field = fieldKeys2.FirstOrDefault((SPFieldCache e) => e.EquivalentTo(fieldInternalName));
                                // Attributes with no matching list field are only logged at debug
                                // level; the message is built lazily inside the lambda.
                                if (@field == null)
                                {
                                    Logger.Debug(() => NotifyAndLog(NotifyLevel.Debug, "SPItemCache.SoapHandler", "LoadProperties", new string[2] { "Field Not Found", fieldInternalName }));
                                    continue;
                                }

                                // An entry may already be present from an earlier row or from the
                                // caller; the existing value is left untouched.
                                if (fieldWithValues.ContainsKey(@field))
                                {
                                    Logger.Debug(() => NotifyAndLog(NotifyLevel.Debug, "SPItemCache.SoapHandler", "LoadProperties", new string[2] { "Already got value", @field.InternalName }));
                                    continue;
                                }

                                // A column is treated as a date either by one of two fixed names
                                // or by its field type kind, so those two names are handled as
                                // dates whatever their type.
                                bool flag = string.Equals(fieldInternalName, "Last_x0020_Modified", StringComparison.InvariantCultureIgnoreCase) || string.Equals(fieldInternalName, "Created_x0020_Date", StringComparison.InvariantCultureIgnoreCase) || @field.FieldTypeKind == (int)FieldType.DateTime;
                                if (flag)
                                {
                                    try
                                    {
                                        displayValue = null;
                                        // MinValue is a sentinel: if it is still set after
                                        // parsing, for example on empty input, the display value
                                        // stays null.
                                        DateTime result = DateTime.MinValue;
                                        // The framework DateTime.TryParse is tried only when the
                                        // custom TryParse fails, and DateTime.Parse only when both
                                        // fail. The first parse that succeeds gives the value.
                                        if (!string.IsNullOrEmpty(exposedValue) && !TryParse(exposedValue.IgnoreTag(), out result) && !DateTime.TryParse(exposedValue.IgnoreTag(), out result))
                                        {
                                            // Runs only when both try-parses fail, and on the raw
                                            // value rather than the IgnoreTag result. A string it
                                            // cannot read throws, and the catch below logs the
                                            // error.
                                            result = DateTime.Parse(exposedValue);
                                        }
                                        // A value that really parses to MinValue is treated like
                                        // no value.
                                        if (result != DateTime.MinValue)
                                        {
                                            // Formatted with the current culture's default date
                                            // and time pattern.
                                            displayValue = result.ToString();
                                        }
                                    }
                                    catch (Exception wm)
                                    {
                                        Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync - DateTime field", new string[3]
                                        {
                                            fieldInternalName,
                                            itemUrlOrMessage,
                                            wm.Message
                                        });
                                    }
                                    // Added even when parsing failed, in which case the display
                                    // value is null and the raw value is still kept.
                                    fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                    continue;
                                }

                                // For example "1" shows as "Yes" and "0" as "No". Any other raw
                                // value, including empty, gets a null display value, but the raw
                                // value is still stored.
                                if (@field.FieldTypeKind == (int)FieldType.Boolean)
                                {
                                    if (!string.IsNullOrEmpty(exposedValue))
                                    {
                                        if (exposedValue == "0")
                                        {
                                            displayValue = "No";
                                        }
                                        else if (exposedValue == "1")
                                        {
                                            displayValue = "Yes";
                                        }
                                    }
                                    fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                    continue;

                                }
                                else
                                {
                                    // Computed and File columns store the raw value passed through
                                    // IgnoreTag. After this the flow reaches the final continue of
                                    // the outer else block.
                                    if (@field.FieldType == @"Computed" || @field.FieldType == @"File")
                                    {
                                        displayValue = exposedValue.IgnoreTag();
                                        fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                    }
                                    else
                                    {
                                        // The raw value is an index into the field's Choices, and
                                        // the choice at that index becomes the display value.
                                        if (@field.FieldTypeKind == (int)FieldType.WorkflowStatus || @field.FieldTypeKind == (int)FieldType.ModStat)
                                        {
                                            int num = 0;
                                            // When parsing fails num stays 0, so the first choice
                                            // is used.
                                            int.TryParse(exposedValue, out num);
                                            try
                                            {
                                                // With no choices the display value is null but an
                                                // entry is still added. An index lookup that throws
                                                // goes to the catch, which stores nothing.
                                                if (@field.Choices.Count > 0 && @field.Choices[num] != null)
                                                {
                                                    displayValue = @field.Choices[num];
                                                    displayValue = displayValue.IgnoreTag();
                                                }
                                                fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                                continue;
                                            }
                                            catch (Exception ex5)
                                            {
                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadaAsync", new string[4]
                                                {
                                                    "Workflow Column with choices",
                                                    "Getting Choice using Index",
                                                    itemUrlOrMessage,
                                                    ex5.Message
                                                });
                                                // Nothing is stored for this field, so a later row
                                                // can still supply it.
                                                continue;
                                            }
                                        }

                                        if (@field.FieldType == @"User" || @field.FieldTypeKind == (int)FieldType.User)
                                        {
                                            try
                                            {
                                                // Only the first token is used. After trimming '#',
                                                // it is parsed as a principal id.
                                                string[] array = SplitValues(attribute.Value);
                                                // When there are no tokens or no known principals,
                                                // the display value falls back to the raw attribute
                                                // passed through IgnoreTag.
                                                if (array != null && array.Count() > 0 && userTitleToId != null && userTitleToId.Count > 0)
                                                {
                                                    int userId = 0;
                                                    int.TryParse(array[0].Trim(new char[]
                                                    {
                                                '#'
                                                    }), out userId);
                                                    // If the id does not parse it stays 0, and the
                                                    // display value stays null.
                                                    if (userId != 0)
                                                    {
                                                        // An id with no entry in the title map yields the
                                                        // default pair, whose key is null, so the display
                                                        // value is null.
                                                        KeyValuePair<string, int> keyValuePair = userTitleToId.Where(e => e.Value == userId).FirstOrDefault();
                                                        displayValue = keyValuePair.Key;
                                                    }
                                                }
                                                else
                                                {
                                                    displayValue = attribute.Value.IgnoreTag();
                                                }

                                                fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                                continue;
                                            }
                                            catch (Exception ex6)
                                            {
                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[3]
                                                {
                                                    "Single User Value",
                                                    itemUrlOrMessage,
                                                    ex6.Message
                                                });
                                                // If the user branch throws, no entry is added for
                                                // this field.
                                                exposedValue = attribute.Value;
                                                continue;
                                            }
                                        }

                                        // The finally block adds the entry whether the token loop
                                        // succeeds or its catch runs. The continue at the end
                                        // still lets the finally run first.
                                        if (@field.FieldType == @"UserMulti")
                                        {
                                            try
                                            {
                                                try
                                                {
                                                    string realValue = string.Empty;
                                                    // Every token is tried as an id, not just
                                                    // alternating ones. Tokens that do not parse to a
                                                    // nonzero integer after trimming '#' add nothing.
                                                    IEnumerable<string> tokens = HandlerBase.ToSequence<string>(SplitValues(attribute.Value));
                                                    if (tokens != null && userTitleToId != null && userTitleToId.Count > 0)
                                                    {
                                                        foreach (string id in tokens)
                                                        {
                                                            try
                                                            {
                                                                int userId2 = 0;
                                                                int.TryParse(id.Trim(new char[]
                                                                {
                                                            '#'
                                                                }), out userId2);
                                                                if (userId2 != 0)
                                                                {
                                                                    KeyValuePair<string, int> keyValuePair2 = userTitleToId.Where(e => e.Value == userId2).FirstOrDefault();
                                                                    // An id missing from the map gives a null key, so
                                                                    // only ";" is appended. For example ids 3 and 5 with
                                                                    // titles A and B give "A;B;" before the trim below.
                                                                    realValue = realValue + keyValuePair2.Key + ";";
                                                                    continue;
                                                                }
                                                                continue;
                                                            }
                                                            catch (Exception ex2)
                                                            {
                                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[3]
                                                                {
                                                                    "Multi User Value",
                                                                    itemUrlOrMessage,
                                                                    ex2.Message
                                                                });
                                                                continue;
                                                            }
                                                        }

                                                        // Removes only trailing separators. Empty entries in
                                                        // the middle of the string stay.
                                                        realValue = realValue.TrimEnd(new char[]
                                                        {
                                                    ';'
                                                        });
                                                        displayValue = realValue;
                                                    }
                                                    else
                                                    {
                                                        displayValue = attribute.Value.IgnoreTag();
                                                    }
                                                }
                                                catch (Exception ex3)
                                                {
                                                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync", new string[3]
                                                    {
                                                        "Multi User Value",
                                                        itemUrlOrMessage,
                                                        ex3.Message
                                                    });
                                                    displayValue = attribute.Value.IgnoreTag();
                                                }
                                                continue;
                                            }
                                            finally
                                            {
                                                // Runs on the continue above and after either catch,
                                                // so a multi-user field always gets an entry here
                                                // unless Add itself throws.
                                                fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                            }
                                        }
                                        // For example "Term|abc" shows as "Term". A value with no
                                        // '|', or with an empty first part, is shown whole.
                                        if (@field.FieldType == @"TaxonomyFieldType")
                                        {
                                            string display2 = string.Empty;
                                            string value = attribute.Value;
                                            if (value.Contains(@"|"))
                                            {
                                                string[] array2 = value.Split(new char[]
                                                {
                                            '|'
                                                });
                                                if (array2.Count() > 0)
                                                {
                                                    display2 = array2[0];
                                                }
                                            }

                                            if (string.IsNullOrEmpty(display2))
                                            {
                                                display2 = value;
                                            }

                                            displayValue = display2.IgnoreTag();
                                            fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                        }
                                        else if (@field.FieldType == @"TaxonomyFieldTypeMulti")
                                        {
                                            // The tokens are read as consecutive pairs, and the
                                            // display value joins the second token of each pair
                                            // with '#' trimmed.
                                            string[] tokens2 = SplitValues(attribute.Value);
                                            string displayValue2 = string.Empty;
                                            string guidstr = string.Empty;
                                            int num4 = 0;
                                            int num5 = 1;
                                            string diplayValueArray = string.Empty;
                                            if (tokens2 != null && tokens2.Count() > 0)
                                            {
                                                // Integer division drops an odd trailing token. For
                                                // example five tokens a,b,c,d,e give two pairs and
                                                // the display value "b;d".
                                                int num6 = tokens2.Count() / 2;
                                                for (int l = 0; l < num6; l++)
                                                {
                                                    displayValue2 = tokens2[num4];
                                                    guidstr = tokens2[num5];
                                                    guidstr = guidstr.Trim(new char[]
                                                    {
                                                '#'
                                                    });
                                                    displayValue2 = displayValue2.Trim(new char[]
                                                    {
                                                '#'
                                                    });
                                                    diplayValueArray = diplayValueArray + guidstr + ";";
                                                    num4 += 2;
                                                    num5 += 2;
                                                }
                                                diplayValueArray = diplayValueArray.TrimEnd(new char[]
                                                {
                                            ';'
                                                });
                                                displayValue = diplayValueArray;
                                            }
                                            else
                                            {
                                                // With no tokens, the raw value passed through
                                                // IgnoreTag is used instead.
                                                displayValue = attribute.Value.IgnoreTag();
                                            }
                                            fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                        }
                                        else if (@field.FieldType == @"Currency" || @field.FieldTypeKind == (int)FieldType.Currency)
                                        {
                                            string currencySymbol = string.Empty;
                                            string currencySymbol2 = string.Empty;
                                            string currency = attribute.Value;
                                            // A locale id of 0 means no symbol is added. A nonzero
                                            // id that CultureInfo does not support throws, and the
                                            // attribute-level catch logs it with no entry stored.
                                            if (@field.CurrencyLocaleId != 0)
                                            {
                                                currencySymbol2 = new System.Globalization.CultureInfo(@field.CurrencyLocaleId).NumberFormat.CurrencySymbol;
                                            }
                                            if (!string.IsNullOrEmpty(currencySymbol2))
                                            {
                                                // The symbol is placed in front of the raw text
                                                // unchanged; for example a culture whose symbol is
                                                // "$" turns "12.5" into "$12.5".
                                                currencySymbol = currencySymbol2 + currency;
                                            }
                                            else
                                            {
                                                currencySymbol = currency;
                                            }
                                            displayValue = currencySymbol;
                                            fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                        }
                                        else if (@field.FieldType == @"Lookup")
                                        {
                                            // Stays null if the split throws, so in that case the
                                            // finally stores nothing.
                                            SPFieldValue sPFieldValue = null;

                                            try
                                            {
                                                string[] tokens3 = SplitValues(exposedValue);
                                                // With two or more tokens, the first is the lookup
                                                // id and the second, with '#' trimmed, is the
                                                // display value. For example "4" and "#Name" give id
                                                // 4 and display "Name". Any further tokens are
                                                // ignored.
                                                if (tokens3 != null && tokens3.Count() > 1)
                                                {
                                                    string lookupIdStr = tokens3[0];
                                                    int lookupId = 0;
                                                    // An id that does not parse is stored as 0.
                                                    if (!int.TryParse(lookupIdStr, out lookupId))
                                                    {
                                                        lookupId = 0;
                                                    }
                                                    displayValue = tokens3[1].Trim('#');
                                                    sPFieldValue = new SPLookupFieldValue(lookupId, displayValue, exposedValue);
                                                }
                                                else
                                                {
                                                    // With fewer than two tokens, a plain value is
                                                    // stored, built from the raw value passed through
                                                    // IgnoreTag.
                                                    displayValue = exposedValue.IgnoreTag();
                                                    sPFieldValue = new SPFieldValue(displayValue, exposedValue);
                                                }
                                            }
                                            catch (Exception ex7)
                                            {
                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync-Lookup Field", new string[2]
                                                {
                                                    itemUrlOrMessage,
                                                    ex7.Message
                                                });
                                            }
                                            finally
                                            {
                                                if (sPFieldValue != null)
                                                {
                                                    fieldWithValues.Add(@field, sPFieldValue);
                                                }
                                            }
                                            continue;
                                        }

                                        // The tokens are read as pairs, and only the second token
                                        // of each pair goes into the display string.
                                        if (@field.FieldType == @"LookupMulti")
                                        {
                                            try
                                            {
                                                string[] tokens4 = SplitValues(attribute.Value);
                                                int num7 = 0;
                                                int num8 = 1;
                                                string lookupIdStr2 = string.Empty;
                                                string displayValue3 = string.Empty;
                                                string displayValueArray = string.Empty;
                                                // With one token or none, no entry is added for this
                                                // field.
                                                if (tokens4 != null && tokens4.Count() > 1)
                                                {
                                                    // For example tokens "1","#A","2","#B" give two
                                                    // pairs and the display value "A;B".
                                                    int num10 = tokens4.Count() / 2;
                                                    for (int num9 = 0; num9 < num10; num9++)
                                                    {
                                                        lookupIdStr2 = tokens4[num7];
                                                        displayValue3 = tokens4[num8];
                                                        displayValue3 = displayValue3.Trim(new char[]
                                                        {
                                                    '#'
                                                        });
                                                        lookupIdStr2 = lookupIdStr2.Trim(new char[]
                                                        {
                                                    '#'
                                                        });
                                                        displayValueArray = displayValueArray + displayValue3 + ";";
                                                        num7 += 2;
                                                        num8 += 2;
                                                    }
                                                    displayValueArray = displayValueArray.TrimEnd(new char[]
                                                    {
                                                ';'
                                                    });
                                                    displayValue = displayValueArray;
                                                    fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                                }
                                            }
                                            catch (Exception ex8)
                                            {
                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync LookupMultiField", new string[2]
                                                {
                                                    itemUrlOrMessage,
                                                    ex8.Message
                                                });
                                            }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                // This repeats the duplicate check made before the
                                                // type branches.
                                                if (fieldWithValues.ContainsKey(@field))
                                                {
                                                    continue;
                                                }
                                                // Other field types store the raw attribute text as
                                                // both the display and the raw value.
                                                displayValue = attribute.Value;
                                                if (@field != null)
                                                {
                                                    fieldWithValues.Add(@field, new SPFieldValue(displayValue, exposedValue));
                                                }
                                            }
                                            catch (Exception ex9)
                                            {
                                                Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync - Generic field", new string[2]
                                                {
                                                    itemUrlOrMessage,
                                                    ex9.Message
                                                });
                                            }
                                        }

                                        continue;
                                    }

                                    continue;
                                }
                            }
                            catch (Exception ex10)
                            {
                                // Logged as a warning, not an error, because only this attribute
                                // is lost.
                                Logger.Current().WriteWarning(Guid.Empty, "SPItemCache.SoapHandler", "GetMetadataAsync-InnerLoop", new string[2]
                                {
                                    itemUrlOrMessage,
                                    ex10.Message
                                });
                            }
                        }
                    }
                    xmlElement = null;
                }
                catch (Exception ex11)
                {
                    // Reached when the setup or row loop fails outside the per-attribute try.
                    // Entries already added stay in the caller's dictionary.
                    Logger.Current().WriteError(Guid.Empty, "SPItemCache.SoapHandler", "LoadPropertiesAsync", new string[2]
                    {
                        itemUrlOrMessage,
                        ex11.Message
                    });
                }
            }
        }



    }
}
