// TaskRunnerCore.SetMetadataValueForTaxonomy, which .33 calls for a managed metadata column of a file, folder or item
// (beside SetMetadataValueForBDC, .19). Missing from the main version: it stands only in TaskRunner.Core.cs (another
// version, out of the build), whose body is carried over here onto the one model: 032's SPField finds a term by label
// or path (GetTermDetails) and adds a missing one (AddTerm, where the column allows fill-in, as .Core's
// CreateUnavailableTermUsingRom); the column and its hidden note field (TaxonomyHiddenNoteFieldID) are written through
// SetBusinessDataValue (.19), as .Core's SetTaxonomyValue writes them. Left out, as the one model has no counterpart:
// .Core's keyword lookup through the 64-bit updater (keywords are looked up by the field like any term, never added)
// and the destination content type's reference-template columns (only a required column gets a default).
#if MAIN_TASKRUNNERCORE
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using TermDetails = Pelvera.SharePoint.Remoting.SPField.TaxonomyServiceConsumer.TermDetails;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// Returns an error text, where empty means success. On success compiledValue holds "Label~Guid" pairs for the
        /// hidden field, and the visible column gets the wssId form.
        /// </summary>
        internal string SetMetadataValueForTaxonomy(IRemoteObjectBase remoteObject, SPField field, string value, out string compiledValue)
        {
            string error = string.Empty;
            string termValues = string.Empty;
            string errorValues = string.Empty;
            string termNames = string.Empty;
            compiledValue = string.Empty;
            // No term of the one model carries a wssId: the column gets -1, and the field is recorded as unresolved (the
            // runner sets those again after the update, .39).
            int wssId = -1;

            bool isMulti = field.Type == Constants.MetadataColumn.TaxonomyFieldTypeMulti;
            if (!isMulti && field.Type != Constants.MetadataColumn.TaxonomyFieldType)
            {
                return error;
            }

            if (string.IsNullOrEmpty(value))
            {
                // A blank source clears the column, or sets the default of a required column.
                string defaultValue = string.Empty;
                if (field.Required)
                {
                    if (_defaultMetadataCollection != null && _defaultMetadataCollection.ContainsKey(field.InternalName))
                        defaultValue = _defaultMetadataCollection[field.InternalName];
                    else
                        defaultValue = field.DefaultValue;

                    if (string.IsNullOrEmpty(defaultValue))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(isMulti ? Errors.ExportProcessID : Errors.RequiredProcessID, Errors.RequiredCategory, new string[] { field.InternalName, ErrorMessages.NoDefaultValueIsProvid });
                    }
                }
                SetBusinessDataValue(remoteObject, field.InternalName, defaultValue ?? string.Empty);
                return error;
            }

            string tempValue = value.Trim();
            try
            {
                // A single-value column rejects several values (a semicolon after the first character).
                if (!isMulti && tempValue.IndexOf(';') > 0)
                {
                    return ErrorMessages.FieldWithMultipleValues1 + field.InternalName + ErrorMessages.FieldWithMultipleValues2;
                }

                string[] values = isMulti ? tempValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries) : new string[] { tempValue };
                bool isKeyword = string.Equals(field.InternalName, AttributeValues.AttributeName_Keywords, StringComparison.InvariantCultureIgnoreCase);
                foreach (string term in values)
                {
                    TermDetails termReference = field.GetTermDetails(term);
                    if (termReference == null && !isKeyword && field.AllowTaxonomyFillInChoice)
                    {
                        try
                        {
                            termReference = field.AddTerm(term);
                            if (termReference == null)
                            {
                                // The term path could not be created.
                                if (isMulti)
                                    termNames = termNames + term + Chars.Semicolon;
                                else
                                    error = ErrorMessages.TermNotFoundWithPath1 + term + ErrorMessages.TermNotFoundWithPath2;
                            }
                        }
                        catch (Exception ex)
                        {
                            termReference = null;
                            error = ex.Message;
                        }
                    }

                    if (termReference != null)
                    {
                        string pair = termReference.TermLabel + Chars.Tilde + termReference.TermGuid;
                        compiledValue += (string.IsNullOrWhiteSpace(compiledValue) ? "" : Chars.Semicolon) + pair;
                        termValues += (string.IsNullOrWhiteSpace(termValues) ? "" : Chars.Majorseperator) + wssId + (isMulti ? Chars.Tilde : Chars.Majorseperator) + pair;
                    }
                    else if (string.IsNullOrEmpty(error))
                    {
                        errorValues = isMulti ? errorValues + term + Chars.Semicolon : term;
                    }
                }

                if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValues))
                {
                    try
                    {
                        if (_unresolvedTaxonomyFields != null && !_unresolvedTaxonomyFields.Contains(field))
                        {
                            _unresolvedTaxonomyFields.Add(field);
                        }
                        // The visible column and its hidden note field are written together.
                        SetBusinessDataValue(remoteObject, field.InternalName, termValues);
                        SPField hiddenField = field.ParentList != null && field.TaxonomyHiddenFieldID != Guid.Empty ? field.ParentList.Fields[field.TaxonomyHiddenFieldID] : null;
                        if (hiddenField != null)
                        {
                            SetBusinessDataValue(remoteObject, hiddenField.InternalName, compiledValue);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryFieldMigration, new string[] { "SetMetadataValueForTaxonomy : Exception for InternalName ", field.InternalName, ex.Message });
                    }
                }

                if (isMulti)
                {
                    // Set after the resolved terms are written: a partly resolved value is saved and still reported.
                    if (!string.IsNullOrEmpty(termNames))
                        error = ErrorMessages.TermNotFoundWithPath3 + field.InternalName + ".Term Names" + termNames;
                    else if (!string.IsNullOrEmpty(errorValues))
                        error = ErrorMessages.TermNotFoundWithPath3 + field.InternalName + ".Term Values" + errorValues;
                }
                else if (!string.IsNullOrEmpty(errorValues) && string.IsNullOrEmpty(error))
                {
                    error = ErrorMessages.InvalidTaxonomyFieldValue1 + errorValues + ErrorMessages.InvalidTaxonomyFieldValue2 + field.InternalName + ErrorMessages.InvalidTaxonomyFieldValue3;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryValidateTaxonomyList, ex.Message);
            }
            return error;
        }
    }
}
#endif
