/*
 * Builds import validation text and reads file and directory metadata for ImportTask.
 * BuildFieldClause, JoinDistinctFieldNames and JoinFieldValues turn column mappings and field
 * details into concatenated strings. Each of them logs any exception and returns whatever text it
 * had built. LoadFileProperties fills four shared property dictionaries from a file, and
 * TryGetPropertyValue, called here from GetFileAttribute, searches them in a fixed order, so
 * LoadFileProperties must succeed first. ClearProperties empties that shared state and
 * ResetProperties nulls it. ReadPropertyValue does its own one-off load into local dictionaries,
 * and GetDirectoryAttribute reads directory times, name and owner, with a second source as
 * fallback.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

using App.IO;
using ExportContracts;
using FieldModels;
using TaskModels;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;


namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Returns one piece of text per required column that has no value, no default and isn't
        /// excluded, followed by the names of the mandatory field details; an empty string means
        /// nothing was reported. Which columns are checked depends on whether a column definition
        /// is given: without one, every mapping is checked; with one, each defined column is
        /// checked against the mappings. Any exception is logged and the text built so far is
        /// returned.
        /// </summary>
        private string BuildFieldClause(FieldSet fieldSet, ImportSession session, DocumentSource source, List<ColumnMapping> mappings, ColumnDefinition columnDefinition, List<FieldDetail> fieldDetails, List<string> excludedColumns)
        {
            string result = string.Empty;

            ImportSession currentSession = session;
            List<ColumnMapping> columnMappings = mappings;
            DocumentSource documentSource = source;
            ColumnDefinition definition = columnDefinition;
            List<FieldDetail> details = fieldDetails;


            FieldSet currentFieldSet = null;
            Dictionary<string, string> columnValues = null;
            try
            {
                columnValues = new Dictionary<string, string>();
                currentFieldSet = fieldSet;
                documentSource = source;
                // These are the values already present for the source; a column found here counts
                // as supplied, whatever its value. This result replaces the empty dictionary
                // created just above.
                columnValues = currentFieldSet.GetColumnValues(documentSource);

                // This is a deferred query, enumerated only at the end, so it reflects details as
                // they are then. object.Equals on the boxed IsMandatory lets only a value equal to
                // true pass.
                IEnumerable<FieldDetail> mandatoryFields = details.Cast<FieldDetail>().Where(fieldDetail => object.Equals(fieldDetail.IsMandatory, true) && !string.IsNullOrEmpty(fieldDetail.FieldName));


                // Without a column definition, the mappings themselves drive the check.
                if (definition == null)
                {
                    // This runs only when the session's runtime type is not exactly
                    // DocumentSource; otherwise this branch adds nothing and only mandatory fields
                    // are reported.
                    if (typeof(DocumentSource) != currentSession.GetType())
                    {
                        foreach (ColumnMapping mapping in columnMappings)
                        {
                            // A mapping is reported only when its source column has no value, it
                            // has no default value, and it isn't in excludedColumns (a
                            // case-sensitive List.Contains).
                            if (columnValues.ContainsKey(mapping.GetSourceColumn()) == false &&
                                String.IsNullOrEmpty(mapping.GetDefaultValue()) &&
                                excludedColumns.Contains(mapping.GetSourceColumn()) == false)
                            {
                                var allFields = details.Cast<FieldDetail>();
                                // A field detail with the same name, compared case-insensitively,
                                // counts as covering the column, so the column isn't reported.
                                IEnumerable<FieldDetail> matchingFields = allFields.Where(fieldDetail =>
                                   {
                                       return String.Equals(mapping.GetSourceColumn(), fieldDetail.FieldName, StringComparison.InvariantCultureIgnoreCase);
                                   });
                                if (matchingFields.Count() == 0)
                                {
                                    // Both branches produce the same text: each missing column
                                    // adds prefix, display name and suffix with nothing between
                                    // entries, so missing columns A and B give
                                    // prefix+A+suffix+prefix+B+suffix.
                                    if (!String.IsNullOrEmpty(result))
                                    {
                                        result = result + Resources.Messages.MissingColumnPrefix() + mapping.GetDisplayName() + Resources.Messages.MissingColumnSuffix();
                                    }
                                    else
                                    {
                                        result = Resources.Messages.MissingColumnPrefix() + mapping.GetDisplayName() + Resources.Messages.MissingColumnSuffix();

                                    }
                                }
                            }
                        }
                    }

                }
                else
                {
                    // With a definition, each defined column is checked except the two names
                    // ExcludedColumnOne and ExcludedColumnTwo, which are matched
                    // case-insensitively.
                    foreach (String columnName in definition.Columns)
                    {
                        if (String.Equals(columnName, Resources.Messages.ExcludedColumnOne(), StringComparison.InvariantCultureIgnoreCase) == false &&
                            String.Equals(columnName, Resources.Messages.ExcludedColumnTwo(), StringComparison.InvariantCultureIgnoreCase) == false)
                        {
                            // Finds mappings for this column by source column, ignoring case; if
                            // several match, only the first is used.
                            IEnumerable<ColumnMapping> matchingMappings = columnMappings.Cast<ColumnMapping>().Where(mapping =>
                            {
                                return String.Equals(mapping.GetSourceColumn(), columnName, StringComparison.InvariantCultureIgnoreCase);
                            });

                            if (matchingMappings.Count() > 0)
                            {
                                ColumnMapping firstMapping = matchingMappings.First();
                                // Reported only if the mapping has no default, its column has no
                                // value, its field type isn't ExcludedFieldType, and IsRequired is
                                // true. Unlike the no-definition branch, excludedColumns and the
                                // field details aren't consulted here.
                                if (String.IsNullOrEmpty(firstMapping.GetDefaultValue()) &&
                                    columnValues.ContainsKey(firstMapping.GetSourceColumn()) == false &&
                                    String.Equals(firstMapping.GetFieldType(), Resources.Messages.ExcludedFieldType(), StringComparison.InvariantCultureIgnoreCase) == false &&
                                    firstMapping.IsRequired())
                                {
                                    if (!String.IsNullOrEmpty(result))
                                    {
                                        result = result + Resources.Messages.MissingColumnPrefix() + firstMapping.GetDisplayName() + Resources.Messages.MissingColumnSuffix();
                                    }
                                    else
                                    {
                                        result = Resources.Messages.MissingColumnPrefix() + firstMapping.GetDisplayName() + Resources.Messages.MissingColumnSuffix();
                                    }
                                }
                            }
                            else if (columnValues.ContainsKey(columnName) == false &&
                                     !String.IsNullOrEmpty(columnName) &&
                                     excludedColumns.Contains(columnName) == false)
                            {
                                string displayName = columnName;

                                IEnumerable<FieldDetail> matchingFields = details.Cast<FieldDetail>().Where(fieldDetail =>
                                {
                                    return String.Equals(columnName, fieldDetail.FieldName, StringComparison.InvariantCultureIgnoreCase);
                                });

                                // The field set's own mapping list is searched only when no field
                                // detail carries this name; the first match then faces the same
                                // four tests as above.
                                if (matchingFields.Count() == 0)
                                {
                                    IEnumerable<ColumnMapping> fieldSetMappings = currentFieldSet.GetColumnMappings().Cast<ColumnMapping>().Where(mapping =>
                                    {
                                        return String.Equals(mapping.GetSourceColumn(), columnName, StringComparison.InvariantCultureIgnoreCase);
                                    });

                                    if (fieldSetMappings.Count() > 0)
                                    {
                                        ColumnMapping fieldSetMapping = fieldSetMappings.First();
                                        if (String.IsNullOrEmpty(fieldSetMapping.GetDefaultValue()) &&
                                            columnValues.ContainsKey(fieldSetMapping.GetSourceColumn()) == false &&
                                            String.Equals(fieldSetMapping.GetFieldType(), Resources.Messages.ExcludedFieldType(), StringComparison.InvariantCultureIgnoreCase) == false &&
                                            fieldSetMapping.IsRequired())
                                        {
                                            // displayName starts as the raw column name, but it is
                                            // only used after being replaced by the mapping's
                                            // display name.
                                            displayName = fieldSetMappings.First().GetDisplayName();
                                            if (!String.IsNullOrEmpty(result))
                                            {
                                                result = result + Resources.Messages.MissingColumnPrefix() + displayName + Resources.Messages.MissingColumnSuffix();
                                            }
                                            else
                                            {
                                                result = Resources.Messages.MissingColumnPrefix() + displayName + Resources.Messages.MissingColumnSuffix();
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                }

                // Mandatory field names are appended raw, without the prefix and suffix used for
                // columns and with no separator: a result X followed by fields F1 and F2 becomes
                // XF1F2.
                if (mandatoryFields.Count() > 0)
                {
                    foreach (FieldDetail mandatoryField in mandatoryFields)
                    {
                        if (!String.IsNullOrEmpty(result))
                        {
                            result = result + mandatoryField.FieldName;
                        }
                        else
                        {
                            result = mandatoryField.FieldName;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors are logged rather than thrown, and the caller receives the partial
                // result.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.BuildFieldClauseLocation(), ex.Message);
            }

            return result;

        }

        /// <summary>
        /// Returns the non-empty field names of both lists, first list first, each name once under
        /// a case-sensitive comparison, and each preceded by ValueSeparator. With a comma as
        /// separator and names A and B, the result is ",A,B". Empty input gives an empty string,
        /// and an exception gives the text built so far.
        /// </summary>
        private string JoinDistinctFieldNames(List<FieldDetail> firstFields, List<FieldDetail> secondFields)
        {
            List<string> fieldNames = null;
            string result = string.Empty;
            try
            {
                fieldNames = new List<string>();
                IEnumerable<FieldDetail> firstNamedFields = firstFields.Cast<FieldDetail>().Where(fieldDetails => !string.IsNullOrEmpty(fieldDetails.FieldName));

                IEnumerable<FieldDetail> secondNamedFields = secondFields.Cast<FieldDetail>().Where(fieldDetails => !string.IsNullOrEmpty(fieldDetails.FieldName));

                if (firstNamedFields.Count() > 0)
                {
                    // Order of first appearance is kept, and a name already seen in either list is
                    // skipped.
                    foreach (FieldDetail field in firstNamedFields.ToList())
                    {
                        if (fieldNames.Contains(field.FieldName) == false)
                        {
                            fieldNames.Add(field.FieldName);
                        }
                    }
                }
                if (secondNamedFields.Count() > 0)
                {
                    foreach (FieldDetail field in secondNamedFields.ToList())
                    {
                        if (fieldNames.Contains(field.FieldName) == false)
                        {
                            fieldNames.Add(field.FieldName);
                        }
                    }
                }

                if (fieldNames.Count > 0)
                {
                    foreach (string row in fieldNames)
                    {
                        // Starting from empty, the first pass takes the else branch. The if branch
                        // is taken only when the previous name itself ends with the separator, and
                        // then no extra separator is inserted.
                        if (result.EndsWith(Resources.Messages.ValueSeparator()))
                        {
                            result = result + row;
                        }
                        else
                        {
                            result = result + Resources.Messages.ValueSeparator() + row;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.JoinDistinctFieldNamesLocation(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Concatenates the non-empty FieldValue of each detail in list order, each followed by
        /// ValueSeparator, with no de-duplication. Values x and y give x, separator, y, separator,
        /// so a non-empty result always ends with a separator. Exceptions are logged and the
        /// partial text is returned.
        /// </summary>
        private string JoinFieldValues(List<FieldDetail> fields)
        {
            string values = string.Empty;
            try
            {
                IEnumerable<FieldDetail> fieldsWithValue = fields.Cast<FieldDetail>().Where(fieldDetails => !string.IsNullOrEmpty(fieldDetails.FieldValue));

                if (fieldsWithValue.Count() > 0)
                {
                    foreach (FieldDetail field in fieldsWithValue.ToList())
                    {

                        values = values + field.FieldValue + Resources.Messages.ValueSeparator();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.JoinFieldValuesLocation(), ex.Message);
            }
            return values;
        }

        /// <summary>
        /// Loads the shared special, summary, advanced and custom property dictionaries from
        /// filePath and returns true on success. The first three are replaced with empty
        /// dictionaries at the start, so a failed load leaves them empty, while customProperties
        /// keeps its previous value until the file is opened. Any exception, including a file the
        /// stream can't open, is logged and gives false.
        /// </summary>
        private bool LoadFileProperties(string filePath)
        {
            bool loaded = true;

            try
            {
                specialProperties = new Dictionary<string, object>();
                summaryProperties = new Dictionary<string, object>();
                advancedProperties = new Dictionary<string, object>();

                FileSystem.FSFile file = new FileSystem.FSFile();

                // The stream is only a readability probe and is closed before FSFile opens the
                // file. FileShare.ReadWrite lets the probe succeed while others have the file open
                // for writing.
                FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                if (fileStream.CanRead)
                {
                    fileStream.Close();

                    // FSFile is given the lower-cased path, while FileInfo below uses the path as
                    // passed.
                    file.Open(filePath.ToLower(), true);
                    // Properties read by FSFile come first, and the entries added below fill only
                    // keys still absent, so values from the file win over these defaults.
                    if (file.SpecialProperties != null)
                    {
                        specialProperties = file.SpecialProperties;
                    }
                    // The SummaryEnum and AdvancedEnum results replace the empty dictionaries
                    // created above; the custom properties on the next line are taken without a
                    // null check.
                    summaryProperties = file.SummaryProperties.SummaryEnum();
                    advancedProperties = file.AdvancedSummaryProperties.AdvancedEnum();
                    customProperties = file.CustomProperties.GetItem;

                    if (!specialProperties.ContainsKey(Resources.Messages.TitleKey()))
                    {
                        specialProperties.Add(Resources.Messages.TitleKey(), file.SummaryProperties.Title);
                    }

                    if (!specialProperties.ContainsKey(Resources.Messages.SubjectKey()))
                    {
                        specialProperties.Add(Resources.Messages.SubjectKey(), file.SummaryProperties.Subject);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.AuthorKey()))
                    {
                        specialProperties.Add(Resources.Messages.AuthorKey(), file.SummaryProperties.Author);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.KeywordsKey()))
                    {
                        specialProperties.Add(Resources.Messages.KeywordsKey(), file.SummaryProperties.Keywords);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.CommentsKey()))
                    {
                        specialProperties.Add(Resources.Messages.CommentsKey(), file.SummaryProperties.Comments);
                    }
                    // The file-system values that follow are creation time, last-write time,
                    // extension and a formatted size. The version key is also filled with the
                    // last-write time.
                    FileInfo fileDetails = new FileInfo(filePath);

                    if (!specialProperties.ContainsKey(Resources.Messages.CreatedDateKey()))
                    {
                        specialProperties.Add(Resources.Messages.CreatedDateKey(), fileDetails.CreationTime);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.ModifiedDateKey()))
                    {
                        specialProperties.Add(Resources.Messages.ModifiedDateKey(), fileDetails.LastWriteTime);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.FileExtensionKey()))
                    {
                        specialProperties.Add(Resources.Messages.FileExtensionKey(), fileDetails.Extension);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.VersionKey()))
                    {
                        specialProperties.Add(Resources.Messages.VersionKey(), fileDetails.LastWriteTime);
                    }
                    if (!specialProperties.ContainsKey(Resources.Messages.FileSizeKey()))
                    {
                        // Only this method adds FileSizeKey; ReadPropertyValue does not.
                        specialProperties.Add(Resources.Messages.FileSizeKey(), FileHelper.FormatByteSize(fileDetails.Length));
                    }

                }
                else
                {
                    // A stream that can't be read is logged and reported as false, leaving the
                    // three replaced dictionaries empty.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.LoadPropertiesLocation(), Resources.Messages.FileNotReadableMessage());
                    loaded = false;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.LoadPropertiesErrorLocation(), ex.Message);
                loaded = false;

            }
            return loaded;

        }


        /// <summary>
        /// Empties whichever shared dictionaries exist but keeps the objects, so later lookups find
        /// nothing until the next LoadFileProperties.
        /// </summary>
        private void ClearProperties()
        {
            if (specialProperties != null)
            {
                specialProperties.Clear();
            }
            if (summaryProperties != null)
            {
                summaryProperties.Clear();
            }
            if (advancedProperties != null)
            {
                advancedProperties.Clear();
            }
            if (customProperties != null)
            {
                customProperties.Clear();
            }
        }

        /// <summary>
        /// Drops the shared dictionaries. Later lookups fail inside FindMatchingKey's try and
        /// report no match, so TryGetPropertyValue then returns true with an empty value.
        /// </summary>
        private void ResetProperties()
        {
            specialProperties = null;
            summaryProperties = null;
            advancedProperties = null;
            customProperties = null;
        }

        /// <summary>
        /// Returns the first entry, in enumeration order, whose key CompareProperty accepts; the
        /// name, key and separator text are all lower-cased first, and the key is passed out as
        /// stored. Any exception, such as a null dictionary or name, gives false and an empty key.
        /// </summary>
        private bool FindMatchingKey(string propertyName, IDictionary<string, object> properties, string separatorText, out string matchedKey)
        {
            bool found;

            KeyValuePair<string, object> matchedPair;

            found = false;
            try
            {
                matchedPair = (from pair in properties
                               where CompareProperty(propertyName.ToLower(), pair.Key.ToLower(), separatorText.ToLower())
                               select pair).FirstOrDefault();

                // When nothing matches, FirstOrDefault yields the default pair with a null key and
                // value; a real entry always has a non-null key, so equality with the default
                // means not found.
                if (matchedPair.Equals(new KeyValuePair<string, object>()))
                {
                    matchedKey = "";
                    found = false;
                }
                else
                {
                    matchedKey = matchedPair.Key;
                    found = true;
                }
            }
            catch (Exception)
            {
                matchedKey = "";
                found = false;
            }
            return found;
        }

        /// <summary>
        /// Looks up propertyName in the special, summary, advanced and then custom properties
        /// loaded by LoadFileProperties, stopping at the first hit. For the first three a hit
        /// counts only if its value isn't blank as text, so a blank value falls through to the next
        /// dictionary, while a custom hit is taken even when empty. Returns false only on an
        /// exception, whose message goes to errorMessage; no match gives true and an empty value.
        /// </summary>
        private bool TryGetPropertyValue(string propertyName, string propertyKey, out string propertyValue, out string errorMessage)
        {
            bool succeeded = true;
            string matchedKey = string.Empty;
            // This is computed outside the try, so a null propertyKey throws to the caller. If
            // PrefixSeparator isn't found, IndexOf gives -1 and Remove(0, 0) keeps the whole key;
            // otherwise everything up to and including the first separator is dropped.
            int separatorIndex = propertyKey.IndexOf(Resources.Messages.PrefixSeparator());
            propertyValue = string.Empty;
            errorMessage = string.Empty;
            try
            {
                // The stripped key goes to CompareProperty only for special properties; the other
                // dictionaries get the full propertyKey.
                if (FindMatchingKey(propertyName, specialProperties, propertyKey.Remove(0, separatorIndex + 1), out matchedKey) &&
                    !string.IsNullOrEmpty(Convert.ToString(specialProperties[matchedKey])) &&
                    !string.IsNullOrWhiteSpace(Convert.ToString(specialProperties[matchedKey])))
                {
                    propertyValue = StringFormat.Quotes(Convert.ToString(specialProperties[matchedKey]));
                }
                else if (FindMatchingKey(propertyName, summaryProperties, propertyKey, out matchedKey) &&
                    !string.IsNullOrEmpty(Convert.ToString(summaryProperties[matchedKey])) &&
                    !string.IsNullOrWhiteSpace(Convert.ToString(summaryProperties[matchedKey])))
                {
                    propertyValue = StringFormat.Quotes(Convert.ToString(summaryProperties[matchedKey]));
                }
                else if (FindMatchingKey(propertyName, advancedProperties, propertyKey, out matchedKey) &&
                    !string.IsNullOrEmpty(Convert.ToString(advancedProperties[matchedKey])) &&
                    !string.IsNullOrWhiteSpace(Convert.ToString(advancedProperties[matchedKey])))
                {
                    propertyValue = StringFormat.Quotes(Convert.ToString(advancedProperties[matchedKey]));
                }
                else if (FindMatchingKey(propertyName, customProperties, propertyKey, out matchedKey))
                {
                    // Custom values are read with the lower-cased matched key and don't pass
                    // through StringFormat.Quotes. A lookup that throws ends in the catch below.
                    propertyValue = Convert.ToString(customProperties[matchedKey.ToLower()]);
                }
                else
                {
                    propertyValue = "";
                }

                // Each step starts with Trim, so quotes separated by spaces are removed too:
                // quote, space, quote, x loses the first quote, then the space, then the second
                // quote, leaving x. Leading double quotes and leading or trailing single quotes
                // are stripped, then every QuoteText occurrence is removed.
                propertyValue = propertyValue.Trim().TrimStart(new char[] { '"' });
                propertyValue = propertyValue.Trim().TrimStart(new char[] { '"' });
                propertyValue = propertyValue.Trim().TrimStart(new char[] { '\'' });
                propertyValue = propertyValue.Trim().TrimEnd(new char[] { '\'' });
                propertyValue = propertyValue.Trim().Replace(Resources.Messages.QuoteText(), string.Empty);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                succeeded = false;
            }
            return succeeded;
        }

        /// <summary>
        /// Returns a file attribute from the shared properties loaded by LoadFileProperties, or the
        /// file's owner for the owner column. The part after the last NameSeparator becomes the
        /// name CompareProperty matches; with no separator that name is empty. Errors come back
        /// through errorMessage, and the bool TryGetPropertyValue returns isn't used.
        /// </summary>
        private string GetFileAttribute(string attributeName, string filePath, out string errorMessage)
        {
            string attributeValue = string.Empty;
            errorMessage = string.Empty;

            string propertyName = attributeName.Contains(Resources.Messages.NameSeparator()) ? attributeName.Substring(attributeName.LastIndexOf(Resources.Messages.NameSeparator()) + 1) : string.Empty;

            if (String.IsNullOrEmpty(errorMessage))
            {
                if (string.IsNullOrEmpty(attributeValue))
                {
                    // The Created, Modified, CreatedBy and ModifiedBy column names are swapped for
                    // their property keys, which are then passed on as the lookup key.
                    if (string.Equals(Resources.Messages.CreatedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        attributeName = Resources.Messages.CreatedDateKey();

                    }
                    else if (string.Equals(Resources.Messages.ModifiedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        attributeName = Resources.Messages.ModifiedDateKey();
                    }
                    else if (string.Equals(Resources.Messages.CreatedByColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        attributeName = Resources.Messages.CreatedByKey();
                    }
                    else if (string.Equals(Resources.Messages.ModifiedByColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        attributeName = Resources.Messages.ModifiedByKey();
                    }
                    // This is a separate if, so it sees the possibly replaced name. The owner
                    // comes from GetFileOwner on the path, not from the loaded properties.
                    if (string.Equals(Resources.Messages.OwnerColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        string ownerName = string.Empty;
                        GetFileOwner(filePath, ref ownerName);
                        attributeValue = ownerName;
                    }
                    else
                    {
                        TryGetPropertyValue(propertyName, attributeName, out attributeValue, out errorMessage);
                    }

                }
            }
            return attributeValue;
        }

        /// <summary>
        /// Reads a single property straight from the file without touching the shared dictionaries,
        /// so it doesn't need LoadFileProperties. Unlike TryGetPropertyValue, it uses direct
        /// ContainsKey lookups instead of CompareProperty, adds no file-size entry, and takes the
        /// first dictionary containing the key even if that value is blank. Returns an empty string
        /// when the key is found nowhere, the stream can't be read, or an exception occurs; only an
        /// exception sets errorMessage.
        /// </summary>
        public string ReadPropertyValue(string filePath, string propertyKey, out string errorMessage)
        {
            string propertyValue = string.Empty;
            errorMessage = string.Empty;
            try
            {
                // The prefix stripping matches TryGetPropertyValue: only the special-property
                // lookup uses the part after the first PrefixSeparator.
                int separatorIndex = propertyKey.IndexOf(Resources.Messages.PrefixSeparator());
                string value = string.Empty;
                FileSystem.FSFile file = new FileSystem.FSFile();
                IDictionary<string, object> fileSpecialProperties = new Dictionary<string, object>();
                IDictionary<string, object> fileSummaryProperties = new Dictionary<string, object>();
                IDictionary<string, object> fileAdvancedProperties = new Dictionary<string, object>();
                // As in LoadFileProperties, the stream only tests readability and is closed before
                // FSFile opens the lower-cased path.
                FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                if (fileStream.CanRead)
                {
                    fileStream.Close();
                    file.Open(filePath.ToLower(), true);

                    if (file.SpecialProperties != null)
                    {
                        fileSpecialProperties = file.SpecialProperties;
                    }
                    fileSummaryProperties = file.SummaryProperties.SummaryEnum();
                    fileAdvancedProperties = file.AdvancedSummaryProperties.AdvancedEnum();

                    // The summary and file-system values fill only the keys the file's special
                    // properties lack.
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.TitleKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.TitleKey(), file.SummaryProperties.Title);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.SubjectKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.SubjectKey(), file.SummaryProperties.Subject);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.AuthorKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.AuthorKey(), file.SummaryProperties.Author);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.KeywordsKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.KeywordsKey(), file.SummaryProperties.Keywords);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.CommentsKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.CommentsKey(), file.SummaryProperties.Comments);

                    }
                    FileInfo fileDetails = new FileInfo(filePath);

                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.CreatedDateKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.CreatedDateKey(), fileDetails.CreationTime);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.ModifiedDateKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.ModifiedDateKey(), fileDetails.LastWriteTime);
                    }

                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.FileExtensionKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.FileExtensionKey(), fileDetails.Extension);

                    }
                    if (!fileSpecialProperties.ContainsKey(Resources.Messages.VersionKey()))
                    {
                        fileSpecialProperties.Add(Resources.Messages.VersionKey(), fileDetails.LastWriteTime);
                    }
                    if (fileSpecialProperties.ContainsKey(propertyKey.Remove(0, separatorIndex + 1)))
                    {
                        value = StringFormat.Quotes(Convert.ToString(fileSpecialProperties[propertyKey.Remove(0, separatorIndex + 1)]));

                    }
                    else if (fileSummaryProperties.ContainsKey(propertyKey))
                    {
                        value = StringFormat.Quotes(Convert.ToString(fileSummaryProperties[propertyKey]));
                    }
                    else if (fileAdvancedProperties.ContainsKey(propertyKey))
                    {
                        value = StringFormat.Quotes(Convert.ToString(fileAdvancedProperties[propertyKey]));
                    }
                    else if (((IDictionary<string, object>)file.CustomProperties.GetItem).ContainsKey(propertyKey.ToLower()))
                    {
                        value = Convert.ToString(((IDictionary<string, object>)file.CustomProperties.GetItem)[propertyKey.ToLower()]);
                    }

                    // This is the same quote and whitespace cleanup as in TryGetPropertyValue;
                    // '\"' on the next line is the same character as '"'.
                    value = value.Trim().TrimStart(new char[] { '"' });
                    value = value.Trim().TrimStart(new char[] { '\"' });
                    value = value.Trim().TrimStart(new char[] { '\'' });
                    value = value.Trim().TrimEnd(new char[] { '\'' });
                    value = value.Trim().Replace(Resources.Messages.QuoteText(), string.Empty);
                    propertyValue = value;
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;

            }
            return propertyValue;
        }

        /// <summary>
        /// Returns, as text, the directory's creation, last-write or last-access time, its name, or
        /// its owner, chosen case-insensitively by attributeName. Both column names and key names
        /// select the created, modified and name values, and unknown names give an empty string. If
        /// the DirectoryInfo pass throws, the error is logged with the path and
        /// FileHelper.GetFileDetails is tried with the same choices, except that last-access is
        /// then chosen by AccessedKey instead of AccessedColumn.
        /// </summary>
        private string GetDirectoryAttribute(string attributeName, string directoryPath, out string errorMessage)
        {
            string attributeValue = string.Empty;
            errorMessage = string.Empty;
            bool succeeded = true;
            try
            {
                DirectoryInfo directoryDetails = new DirectoryInfo(directoryPath);

                if (String.Equals(Resources.Messages.CreatedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.CreatedDateKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Times are formatted by DateTime.ToString() in the current culture's default
                    // format.
                    attributeValue = directoryDetails.CreationTime.ToString();
                }
                else if (String.Equals(Resources.Messages.ModifiedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.ModifiedDateKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                {
                    attributeValue = directoryDetails.LastWriteTime.ToString();
                }

                else if (String.Equals(Resources.Messages.AccessedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                {
                    attributeValue = directoryDetails.LastAccessTime.ToString();
                }

                else if (String.Equals(Resources.Messages.NameColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.NameKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                {
                    attributeValue = directoryDetails.Name;
                }
                else if (String.Equals(Resources.Messages.OwnerColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                {
                    string ownerName = string.Empty;
                    // If the owner lookup throws here, the fallback below calls GetFileOwner again
                    // with the same path.
                    GetFileOwner(directoryPath, ref ownerName);
                    attributeValue = ownerName;
                }
                else
                {
                    attributeValue = "";
                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.DirectoryInfoErrorLocation(), new Object[] { directoryPath, ex.Message });
                succeeded = false;
            }
            // The fallback runs only after an exception above; a name that simply matched nothing
            // doesn't trigger it.
            if (!succeeded)
            {
                try
                {

                    DirectoryProperties directoryProperties = new DirectoryProperties();

                    // The object created on the previous line is replaced by the one
                    // GetFileDetails returns.
                    directoryProperties = FileHelper.GetFileDetails(directoryPath);

                    if (String.Equals(Resources.Messages.CreatedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.CreatedDateKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {

                        attributeValue = directoryProperties.CreationTime.ToString();
                    }
                    else if (String.Equals(Resources.Messages.ModifiedColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.ModifiedDateKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {

                        attributeValue = directoryProperties.LastWriteTime.ToString();
                    }
                    else if (String.Equals(Resources.Messages.AccessedKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {

                        attributeValue = directoryProperties.LastAccessTime.ToString();
                    }

                    else if (String.Equals(Resources.Messages.NameColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase) ||
                 String.Equals(Resources.Messages.NameKey(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {

                        attributeValue = directoryProperties.Name;
                    }
                    else if (String.Equals(Resources.Messages.OwnerColumn(), attributeName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        string ownerName = string.Empty;
                        GetFileOwner(directoryPath, ref ownerName);
                        attributeValue = ownerName;
                    }
                    else
                    {
                        attributeValue = "";
                    }


                }
                catch (Exception ex)
                {

                    // A failure here is also logged rather than thrown, and the method returns
                    // whatever attributeValue holds at that point.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleName(), Resources.Messages.DirectoryDetailsErrorLocation(), new Object[] { directoryPath, ex.Message });
                }

            }

            return attributeValue;

        }
    }
}
