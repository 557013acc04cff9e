/*
 * Turns one exported column value into the text written to the metadata output, choosing a
 * transformation by the column's type name and by the custom format chosen in the metadata
 * settings. WriteFieldValue is the entry point: it stores the column name in ExportRootPath,
 * dispatches on fieldType to a helper such as ReplaceFormatTokens, FormatDateValue, MapRoleValue,
 * ResolveDirectoryTokens, ResolveLookupValue or ResolveTermValue, and passes the result to
 * MetadataFileWriter.ButXn. The helpers share the errorNotes builder and check it against
 * ExportRootPath, so a column gets a note only while errorNotes does not already contain its name.
 * When a helper catches an exception it returns its input, or that input as far as it was
 * processed, instead of throwing. FindCustomFormat is a separate lookup that returns the
 * MetadataFormats entry matching a group of type names and a format name.
 */
using System;
using System.Linq;
using System.Data;
using System.Windows.Forms;
using System.Collections.Generic;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Frames metadata format output based on the metadata template column selection
        /// </summary>
        /// <param name="fieldType">Holds the column type name</param>
        /// <param name="fieldValue">Holds the column value</param>
        /// <param name="mapping">Holds metadata settings information</param>
        /// <param name="format">Holds metadata column information</param>
        /// <param name="listItem">Holds the list item being exported</param>
        private void WriteFieldValue(string fieldType, string fieldValue, RemoteSiteModel.FieldMapping mapping, 
            Pelvera.SPListX.Exporting.Model.MetadataFormats format, 
            ExportRequests.ListItem2 listItem)
        {
            // Only some branches assign formatValue; in the date, role and directory branches it
            // holds the chosen custom format before it is passed on.
            string formatValue = string.Empty;
            // ExportRootPath must be set before any helper runs, because every helper uses it both
            // as the column name in its error note and as the key for skipping duplicate notes.
            // Setting it per call means a note always names the column currently being written.
            ExportRootPath = format.columnName;
            try
            {
                // The branches below are tested in order and the first match wins. A type name
                // matched by no branch falls through to the final else, which writes the value
                // unchanged.
                if (fieldType == ExportStrings.aok() || fieldType == ExportStrings.buz())
                {
                    // For these two type names the value is written exactly as received, with no
                    // format applied.
                    MetadataFileWriter.ButXn(fieldValue, false);
                }
                else if (fieldType == ExportStrings.acb() || fieldType == ExportStrings.bts())
                {
                    // The value is rebuilt from the list item only when mapping.OHLkV() is true
                    // and an item was supplied; otherwise the else branch formats the fieldValue
                    // that was passed in.
                    if (mapping.OHLkV() && (object)listItem != null)
                    {
                        // If computing the item value fails, the inner catch repeats the same
                        // decode-and-format steps on fieldValue, so the column still receives a
                        // value and the outer catch is not reached.
                        try
                        {
                            string itemValue = string.Empty;
                            // The log entry is written before rQfWqZ runs, so the log shows which
                            // mapping was attempted even when the call then fails.
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bha(), mapping.GetDisplayName());
                            itemValue = mapping.rQfWqZ((ExportRequests.ListItem2)((object)listItem as RemoteSiteModel.ExportJob));
                            // When MetadataFileWriter.IsList is set, HTML entities in the value
                            // are decoded before writing, so an encoded ampersand entity becomes a
                            // plain '&'.
                            if (MetadataFileWriter.IsList)
                            {
                                itemValue = System.Web.HttpUtility.HtmlDecode(itemValue);
                            }
                            // With the ExportStrings.bva() format, angle-bracket content is
                            // removed through StripAngleBrackets before writing; every other
                            // format writes the decoded value as it is.
                            if (format.customFormat.Equals(ExportStrings.bva()))
                            {
                                MetadataFileWriter.ButXn(StripAngleBrackets(itemValue), false);
                            }
                            else if (format.customFormat.Equals(ExportStrings.bvb()))
                            {
                                MetadataFileWriter.ButXn(itemValue, false);
                            }
                            else
                            {
                                MetadataFileWriter.ButXn(itemValue, false);
                            }
                        }
                        catch (Exception ex)
                        {
                            // The exception message is logged and then processing falls back to
                            // the caller's fieldValue, with the same IsList decoding and format
                            // choice as the success path.
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bxm(), ex.Message);
                            if (MetadataFileWriter.IsList)
                            {
                                fieldValue = System.Web.HttpUtility.HtmlDecode(fieldValue);
                            }
                            if (format.customFormat.Equals(ExportStrings.bva()))
                            {
                                MetadataFileWriter.ButXn(StripAngleBrackets(fieldValue), false);
                            }
                            else if (format.customFormat.Equals(ExportStrings.bvb()))
                            {
                                MetadataFileWriter.ButXn(fieldValue, false);
                            }
                            else
                            {
                                MetadataFileWriter.ButXn(fieldValue, false);
                            }
                        }
                    }
                    else
                    {
                        // This path handles the case where OHLkV() is false or listItem is null,
                        // applying the same decoding and bva() check to the supplied fieldValue.
                        if (MetadataFileWriter.IsList)
                        {
                            fieldValue = System.Web.HttpUtility.HtmlDecode(fieldValue);
                        }
                        if (format.customFormat.Equals(ExportStrings.bva()))
                        {
                            MetadataFileWriter.ButXn(StripAngleBrackets(fieldValue), false);
                        }
                        else if (format.customFormat.Equals(ExportStrings.bvb()))
                        {
                            MetadataFileWriter.ButXn(fieldValue, false);
                        }
                        else
                        {
                            MetadataFileWriter.ButXn(fieldValue, false);
                        }
                    }
                }
                else if (fieldType == ExportStrings.aca())
                {
                    // Single-value choice handling: the value is matched against the mapping's
                    // choices to find its 1-based position, which ReplaceFormatTokens can put into
                    // the output.
                    var lookUpValues = mapping.GetChoices();
                    // The ExportStrings.bhk() sequence is replaced by ExportStrings.ayo() and
                    // trailing semicolons are cut, so the comparison below works on the bare
                    // value.
                    formatValue = fieldValue.Replace(ExportStrings.bhk(), ExportStrings.ayo()).TrimEnd(new char[] { ';' });
                    // Position counting starts at 1 and stops at the first equal choice. With
                    // choices A, B, C and the value B the result is 2; with a value found in no
                    // choice the loop runs out and the result is 4, one past the list.
                    int position = 1;
                    foreach (var lookUpValue in lookUpValues)
                    {
                        if (lookUpValue.Equals(formatValue))
                        {
                            break;
                        }
                        position++;
                    }
                    MetadataFileWriter.ButXn(ReplaceFormatTokens(formatValue, format.customFormat, mapping, position.ToString()), false);
                }
                else if (fieldType == ExportStrings.ayk())
                {
                    var lookUpValues = mapping.GetChoices();
                    // Multi-value choice handling: after the separator replacement, leading
                    // semicolons are trimmed and the text is split on ';' so each entry can be
                    // matched separately.
                    string lookupText = fieldValue.Replace(ExportStrings.bhk(), ExportStrings.ayo()).TrimStart(new char[] { ';' });
                    string[] lookupEntries = lookupText.Split(new char[] { ';' });
                    lookupText = string.Empty;
                    // The loop stops one short of the array length, so the entry after the last
                    // ';' is never visited. For "A;B;" the split gives A, B and an empty entry,
                    // and only A and B are formatted.
                    for (int index = 0; index < lookupEntries.Count() - 1; index++)
                    {
                        // position is reset for each entry, so each entry gets its own 1-based
                        // index in the choice list; empty entries are skipped and add nothing.
                        int position = 1;
                        if (!string.IsNullOrEmpty(lookupEntries[index]))
                        {
                            foreach (var lookUpValue in lookUpValues)
                            {
                                if (lookUpValue.Equals(lookupEntries[index]))
                                {
                                    break;
                                }
                                position++;
                            }
                            // Each formatted entry is appended to the running text through the
                            // ExportStrings.bvc() format, which takes the text so far and the new
                            // entry.
                            lookupText = string.Format(ExportStrings.bvc(), lookupText, ReplaceFormatTokens(lookupEntries[index], format.customFormat, mapping, position.ToString()));
                        }
                    }
                    // Leading semicolons are trimmed once all entries are joined, before the text
                    // is written.
                    MetadataFileWriter.ButXn(lookupText.TrimStart(new char[] { ';' }), false);
                }
                else if (fieldType == ExportStrings.aig())
                {
                    MetadataFileWriter.ButXn(fieldValue, false);
                }
                else if (fieldType == ExportStrings.aic() || fieldType == ExportStrings.µ())
                {
                    // The custom format is used as a .NET date format string; FormatDateValue
                    // returns the value unchanged when it does not parse as a date.
                    formatValue = format.customFormat;
                    MetadataFileWriter.ButXn(FormatDateValue(formatValue, fieldValue), false);
                }
                else if (fieldType == ExportStrings.abz())
                {
                    // The empty position argument means ReplaceFormatTokens starts from an empty
                    // display value, and for this type it fills that value in from the mapping.
                    MetadataFileWriter.ButXn(ReplaceFormatTokens(fieldValue, format.customFormat, mapping, string.Empty), false);
                }
                else if (fieldType == ExportStrings.aym())
                {
                    // Multi-value lookup handling with the same steps as the multi-choice branch:
                    // replace the separator, trim leading semicolons, split on ';', and skip the
                    // last array entry.
                    string lookupvals = fieldValue.Replace(ExportStrings.bhk(), ExportStrings.ayo()).TrimStart(new char[] { ';' });
                    string[] lookupvalues = lookupvals.Split(new char[] { ';' });
                    lookupvals = string.Empty;
                    for (int index = 0; index < lookupvalues.Count() - 1; index++)
                    {
                        // Unlike the choice branch, empty entries are not skipped here, and no
                        // choice position is computed; ReplaceFormatTokens resolves each entry's
                        // display value itself.
                        lookupvals = string.Format(ExportStrings.bvc(), lookupvals, ReplaceFormatTokens(lookupvalues[index], format.customFormat, mapping, string.Empty));
                    }
                    MetadataFileWriter.ButXn(lookupvals.TrimStart(new char[]{';'}), false);
                }
                else if (fieldType == ExportStrings.aby() || fieldType == ExportStrings.aid())
                {
                    formatValue = format.customFormat;
                    // MapRoleValue maps the raw value to one of two outputs for the chosen format;
                    // an unrecognised format returns the value unchanged.
                    MetadataFileWriter.ButXn(MapRoleValue(fieldValue, formatValue), false);
                }
                else if (fieldType == ExportStrings.aie() || fieldType == ExportStrings.abx())
                {
                    formatValue = format.customFormat;
                    // ResolveDirectoryTokens reads parts out of the value and substitutes them
                    // into the tokens of the custom format.
                    MetadataFileWriter.ButXn(ResolveDirectoryTokens(formatValue, fieldValue), false);
                }
                else if (fieldType == ExportStrings.brr())
                {
                    formatValue = format.customFormat;
                    // The value is split on ';' and every non-empty part is resolved on its own,
                    // so a field holding several entries yields several formatted entries joined
                    // by the ExportStrings.bvc() format.
                    string[] hypelink = fieldValue.Split(new char[]{ ';' });
                    string hYPeLINK = string.Empty;
                    // This loop runs up to and including the last index, so unlike the lookup
                    // loops it also handles the entry after the final ';' when it is not empty.
                    for (int i = 0; i <= hypelink.Count() - 1; i++)
                    {
                        if (!string.IsNullOrEmpty(hypelink[i]))
                        {
                            hYPeLINK = string.Format(ExportStrings.bvc(), hYPeLINK, ResolveDirectoryTokens(formatValue, hypelink[i]));
                        }
                    }
                    MetadataFileWriter.ButXn(hYPeLINK.TrimStart(new char[]{';'}), false);
                }
                else if (fieldType == ExportStrings.buy() || fieldType == ExportStrings.μ())
                {
                    MetadataFileWriter.ButXn(fieldValue, false);
                }
                else if (fieldType == ExportStrings.abw() || fieldType == ExportStrings.btt())
                {
                    var lookUpValues = mapping.GetChoices();
                    // Handled exactly like the single-choice branch: find the 1-based position
                    // among the mapping's choices (count plus one when there is no match) and fill
                    // the format tokens.
                    formatValue = fieldValue.Replace(ExportStrings.bhk(), ExportStrings.ayo()).TrimEnd(new char[] { ';' });
                    int position = 1;
                    foreach (var lookUpValue in lookUpValues)
                    {
                        if (lookUpValue.Equals(formatValue))
                        {
                            break;
                        }
                        position++;
                    }
                    MetadataFileWriter.ButXn(ReplaceFormatTokens(formatValue, format.customFormat, mapping, position.ToString()), false);
                }
                else if (fieldType == ExportStrings.brs() || fieldType == ExportStrings.btu())
                {
                    string RichText = string.Empty;
                    // The two type names in this branch differ only here: ExportStrings.btu()
                    // values may hold several ';'-separated entries, while the other type is
                    // resolved as one value.
                    if (fieldType.Equals(ExportStrings.btu()))
                    {
                        // An empty or null value is written as received, so no split or token
                        // resolution is attempted on it.
                        if (string.IsNullOrEmpty(fieldValue))
                        {
                            MetadataFileWriter.ButXn(fieldValue, false);
                        }
                        else
                        {
                            string[] mcentry = fieldValue.Split(new char[] { ';' });
                            // Every split entry, including empty ones and the last one, is passed
                            // to ResolveLookupTokens, and the results are joined through
                            // ExportStrings.bvc().
                            for (int index = 0; index < mcentry.Count(); index++)
                            {
                                RichText = string.Format(ExportStrings.bvc(), RichText, ResolveLookupTokens(format.customFormat, mcentry[index], mapping));
                            }
                            MetadataFileWriter.ButXn(RichText.TrimStart(new char[] { ';' }), false);
                        }
                    }
                    else
                    {
                        MetadataFileWriter.ButXn(ResolveLookupTokens(format.customFormat, fieldValue, mapping), false);
                    }
                }
                else if (fieldType == ExportStrings.bru())
                {
                    MetadataFileWriter.ButXn(fieldValue, false);
                }
                else if (fieldType == ExportStrings.abu())
                {
                    // ResolveLookupValue decides between a request through requestManager, a local
                    // reshaping of the text, or a pass-through, based on the custom format.
                    MetadataFileWriter.ButXn(ResolveLookupValue(fieldValue, format.customFormat), false);
                }
                else if (fieldType == ExportStrings.bgs())
                {
                    // ResolveTermValue resolves the value through requestManager and then picks
                    // one of the resolved forms according to the custom format.
                    MetadataFileWriter.ButXn(ResolveTermValue(fieldValue, format.customFormat), false);
                }
                else
                {
                    MetadataFileWriter.ButXn(fieldValue, false);
                }
            }
            catch (Exception ex)
            {
                // Any exception that escapes a branch adds one note naming the column, unless
                // errorNotes already contains that column name.
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.bvd(), ExportRootPath, Environment.NewLine);
                }
                // The raw fieldValue is written on failure so the column still receives a value;
                // the message is logged after the write.
                MetadataFileWriter.ButXn(fieldValue, false);
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bve(), ex.Message);
            }
         }

        /// <summary>
        /// Frames metadata column output for the selected custom format
        /// </summary>
        /// <param name="columnValue">string - Holds the column value</param>
        /// <param name="dataFormat">string - Holds selected metadata custom format name</param>
        /// <returns>Returns framed metadata column value</returns>
        private string ResolveLookupValue(string columnValue, string dataFormat)
        {
            // result stays empty only for the ExportStrings.buv() branch when nothing follows the
            // separator; every other path assigns it.
            string result = string.Empty;
            string errorMessage = string.Empty;
            try
            {
                // The two request formats make the same call and differ only in the last boolean
                // argument; the formatted text comes back through the ref parameter and any
                // failure text comes back as the return value.
                if (dataFormat == ExportStrings.but())
                {
                    errorMessage = requestManager.MFcEb().__na9f34fe501cd200549fd5280(columnValue, ExportConfig, ref result, false);
                }
                else if (dataFormat == ExportStrings.buu())
                {
                    errorMessage = requestManager.MFcEb().__na9f34fe501cd200549fd5280(columnValue, ExportConfig, ref result, true);
                }
                else if (dataFormat == ExportStrings.buv())
                {
                    // Everything after the first ExportStrings.ώ() separator is kept. If the
                    // separator is absent, IndexOf gives -1, the start index becomes 0, and the
                    // whole value is kept.
                    string trimmedValue = columnValue.Substring(columnValue.IndexOf(ExportStrings.ώ()) + 1);
                    if (!string.IsNullOrEmpty(trimmedValue))
                    {
                        // After ExportStrings.age() text is removed, the value is split on spaces
                        // and the first two parts are placed into the ExportStrings.buw() format.
                        trimmedValue = trimmedValue.Replace(ExportStrings.age(), "");
                        string[] parts = trimmedValue.Split(new char[]{ ' ' });
                        trimmedValue = string.Format(ExportStrings.buw(), parts[0], parts[1]);
                        result = trimmedValue;
                    }
                    else
                    {
                        result = trimmedValue;
                    }
                }
                else
                {
                    // Any other format name writes the column value unchanged.
                    result = columnValue;
                }

                // A non-empty error message from the request overrides whatever the ref parameter
                // returned, so the original value is written and one note is added with the
                // message's trailing periods removed.
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    result = columnValue;
                    if (!errorNotes.ToString().Contains(ExportRootPath))
                    {
                        errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, errorMessage.TrimEnd(new char[] { '.' }), Environment.NewLine);
                    }
                }
            }
            catch (Exception ex)
            {
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                // On an exception the original column value is returned, so the caller writes the
                // unformatted text.
                result = columnValue;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bux(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Frames metadata format output for the selected custom format
        /// </summary>
        /// <param name="perColumn">string - Holds process wise metadata value</param>
        /// <param name="dataFormat">string - Holds selected custom format name</param>
        /// <returns>Returns framed metadata column value</returns>
        private string MapRoleValue(string perColumn, string dataFormat)
        {
            try
            {
                // Each of the five recognised formats sorts the value into two groups: one of the
                // four values ahy(), ahx(), aht() or buo(), or anything else. Each group maps to a
                // fixed output, for example with the aby() format a match gives aht() and anything
                // else gives ahz().
                if (dataFormat == ExportStrings.buk())
                {
                    if (perColumn.Equals(ExportStrings.ahy()) || perColumn.Equals(ExportStrings.ahx()) || perColumn.Equals(ExportStrings.aht()) || perColumn.Equals(ExportStrings.buo()))
                    {
                        perColumn = ExportStrings.ahy();
                    }
                    else
                    {
                        // Values outside the four recognised inputs collapse to a single fallback
                        // per format, so different unrecognised inputs all produce the same
                        // output.
                        perColumn = ExportStrings.Ь();
                    }
                }
                else if (dataFormat == ExportStrings.aby())
                {
                    if (perColumn.Equals(ExportStrings.ahy()) || perColumn.Equals(ExportStrings.ahx()) || perColumn.Equals(ExportStrings.aht()) || perColumn.Equals(ExportStrings.buo()))
                    {
                        perColumn = ExportStrings.aht();
                    }
                    else
                    {
                        perColumn = ExportStrings.ahz();
                    }
                }
                else if (dataFormat == ExportStrings.bul())
                {
                    if (perColumn.Equals(ExportStrings.ahy()) || perColumn.Equals(ExportStrings.ahx()) || perColumn.Equals(ExportStrings.aht()) || perColumn.Equals(ExportStrings.buo()))
                    {
                        perColumn = ExportStrings.ahx();
                    }
                    else
                    {
                        perColumn = ExportStrings.aib();
                    }
                }
                else if (dataFormat == ExportStrings.bum())
                {
                    if (perColumn.Equals(ExportStrings.ahy()) || perColumn.Equals(ExportStrings.ahx()) || perColumn.Equals(ExportStrings.aht()) || perColumn.Equals(ExportStrings.buo()))
                    {
                        perColumn = ExportStrings.bup();
                    }
                    else
                    {
                        perColumn = ExportStrings.buq();
                    }
                }
                else if (dataFormat == ExportStrings.bun())
                {
                    if (perColumn.Equals(ExportStrings.ahy()) || perColumn.Equals(ExportStrings.ahx()) || perColumn.Equals(ExportStrings.aht()) || perColumn.Equals(ExportStrings.buo()))
                    {
                        perColumn = ExportStrings.buo();
                    }
                    else
                    {
                        perColumn = ExportStrings.bur();
                    }
                }
            }
            catch (Exception ex)
            {
                // A null perColumn makes the Equals call throw; the catch adds the note and
                // returns the value unchanged, which here is null.
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bus(), ex.Message);
            }
            // When dataFormat matches none of the five format names, perColumn is returned as
            // received.
            return perColumn;
            
        }

        /// <summary>
        /// Frames lookup metadata format output
        /// </summary>
        /// <param name="perColumn">string - Holds process wise metadta value</param>
        /// <param name="dataFormat">string - Holds selected custom format name</param>
        /// <param name="metadataTemplate">object - Holds metadata settings information</param>
        /// <param name="position">string - Holds postion variable based on the caller</param>
        /// <returns>Returns framed lookup metadata column value</returns>
        private string ReplaceFormatTokens(string perColumn, string dataFormat, RemoteSiteModel.FieldMapping metadataTemplate, string position)
        {
            // displayValue starts as the caller's position, so choice columns fill the display
            // token with their 1-based index; for the two lookup type names below it may be
            // replaced by the value from the mapping.
            string displayValue = position;
            string errorMessage = string.Empty;
            try
            {
                // Only for the ExportStrings.abz() and ExportStrings.aym() type names is the
                // mapping asked for a display value, which comes back through the ref argument and
                // can replace the position.
                if (metadataTemplate.GetFieldTypeName().Equals(ExportStrings.abz()) || metadataTemplate.GetFieldTypeName().Equals(ExportStrings.aym()))
                {
                    errorMessage = metadataTemplate.__nf1d9f52aade849cfc0eae3a0(perColumn, ref displayValue);
                }
                // The ExportStrings.aiy() token in the format is replaced by the raw column value,
                // and this happens before the display token is handled.
                if (dataFormat.Contains(ExportStrings.aiy()))
                {
                    dataFormat = dataFormat.Replace(ExportStrings.aiy(), perColumn);
                }
                // The display token is filled only when displayValue is not ExportStrings.auj();
                // in that case the token stays in the output as literal text.
                if (dataFormat.Contains(ExportStrings.bui()) && !displayValue.Equals(ExportStrings.auj()))//If multi column is found, replace lookup display value
                {
                    dataFormat = dataFormat.Replace(ExportStrings.bui(), displayValue);
                }
                if (string.IsNullOrEmpty(dataFormat) && !displayValue.Equals(ExportStrings.auj()))
                {
                    dataFormat = dataFormat.Replace(ExportStrings.aiy(), string.Empty);
                    dataFormat = dataFormat.Replace(ExportStrings.bui(), string.Empty);
                }
                // If the mapping call reported an error, one note is added for the column and the
                // output falls back to the raw column value, replacing any tokens already filled.
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    if (!errorNotes.ToString().Contains(ExportRootPath))
                    {
                        errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, errorMessage, Environment.NewLine);
                    }
                }
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    dataFormat = perColumn;
                }
            }
            catch (Exception ex)
            {
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                // An exception also returns the raw column value, after the note and a log entry.
                dataFormat = perColumn;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.buj(), ex.Message);
            }
            return dataFormat;

        }

        /// <summary>
        /// Frames date metadata column output format
        /// </summary>
        /// <param name="dataFormat">string - Holds metadata format name</param>
        /// <param name="perColumn">string - Holds process wise metadta value</param>
        /// <returns>Returns framed date metadat column value</returns>
        private string FormatDateValue(string dataFormat, string perColumn)
        {
            try
            {
                // The initial DateTime.Now is replaced by TryParse in every case; only the isDate
                // flag decides whether the value is reformatted.
                DateTime dtTimeStamp = DateTime.Now;
                // Parsing uses the current culture, so the same text can parse differently on
                // machines with different regional settings.
                bool isDate = DateTime.TryParse(perColumn, out dtTimeStamp);
                if (isDate && !string.IsNullOrEmpty(dtTimeStamp.ToString()))
                {
                    // The custom format is applied as a .NET format string; for example
                    // "yyyy-MM-dd" turns a parsed 5 March 2021 into "2021-03-05". An invalid
                    // format string throws and is caught below, which returns the original text.
                    perColumn = dtTimeStamp.ToString(dataFormat);
                }
            }
            catch (Exception ex)
            {
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.buh(), ex.Message);
            }
            // Text that does not parse as a date is returned unchanged, without adding a note.
            return perColumn;
        }

        /// <summary>
        /// Frames hyperlink and user metadata column output format
        /// </summary>
        /// <param name="dataFormat">string - Holds metadata format name</param>
        /// <param name="perColumn">string - Holds process wise metadta value</param>
        /// <returns>Returns framed metadata value</returns>
        private string ResolveDirectoryTokens(string dataFormat, string perColumn)
        {
            try
            {
                // When the value contains ExportStrings.bhk(), everything up to and including the
                // first '#' is removed before parsing.
                if (perColumn.Contains(ExportStrings.bhk()))
                {
                    perColumn = perColumn.Substring(perColumn.IndexOf('#') + 1);
                }
                // ExportLicense.YigWt turns the value into a dictionary; the four keys read below
                // must all be present, because a missing key makes the indexer throw and the catch
                // returns the original value.
                Dictionary<string, string> hybaseDictionary = ExportLicense.YigWt(perColumn);
                string url = string.Empty;
                string title = string.Empty;
                string description = string.Empty;
                string fieldvalue = string.Empty;
                string email = string.Empty;
                // A null or empty dictionary skips all token work and goes to the else branch,
                // which returns the value unchanged.
                if (hybaseDictionary != null && hybaseDictionary.Count > 0)
                {
                    url = hybaseDictionary[ExportStrings.abl()].ToString();
                    title = hybaseDictionary[ExportStrings.bty()].ToString();
                    description = hybaseDictionary[ExportStrings.btz()].ToString();
                    email = hybaseDictionary[ExportStrings.ato()].ToString();
                    // Tokens are replaced one after another in a fixed order: title (after
                    // TrimRulePrefix), e-mail, URL and description; the directory token is handled
                    // last.
                    if (dataFormat != null)
                    {
                        if (dataFormat.Contains(ExportStrings.bty()))
                        {
                            dataFormat = dataFormat.Replace(ExportStrings.bty(), TrimRulePrefix(title));
                        }
                        if (dataFormat.Contains(ExportStrings.ato()))
                        {
                            dataFormat = dataFormat.Replace(ExportStrings.ato(), email);
                        }
                        if (dataFormat.Contains(ExportStrings.bua()))
                        {
                            dataFormat = dataFormat.Replace(ExportStrings.bua(), url);
                        }
                        if (dataFormat.Contains(ExportStrings.bub()))
                        {
                            dataFormat = dataFormat.Replace(ExportStrings.bub(), description);
                        }
                        // The ExportStrings.baz() token is filled with the account's user
                        // principal name, looked up in Active Directory with credentials read from
                        // a settings file.
                        if (dataFormat.Contains(ExportStrings.baz()))
                        {
                            System.DirectoryServices.AccountManagement.PrincipalContext principalContext = null;
                            // Settings come from a file in the export settings folder; if the
                            // loader returns null, the else branch below adds a note and falls
                            // back to the original value.
                            ADSettings ADAuthSettings = ExportContracts.AdSettingsLoader<ADSettings>.LoadFromFile(ExportContracts.ExportPaths.GetSettingsFolder() + ExportStrings.buc());
                            if (ADAuthSettings != null)
                            {
                                DomainNameFilter domainFilter = new DomainNameFilter();
                                // The domain used for filtering is the part of the title before
                                // the ExportStrings.ι() separator, passed through TrimRulePrefix
                                // and upper-cased. If the separator is missing, IndexOf returns -1
                                // and Substring throws, which the outer catch handles.
                                domainFilter.yn = title.Substring(0, title.IndexOf(ExportStrings.ι()));
                                domainFilter.yn = TrimRulePrefix(domainFilter.yn).ToUpper();
                                // Fetch Active Directory (AD) Credentials
                                List<ADCredentialsInformaitons> activeDirectories = ADAuthSettings.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(domainFilter.MatchesDomain).ToList();
                                // Only entries that pass the domain filter are used, and the
                                // credential comes from the profile named by the first of them.
                                if (activeDirectories.Count > 0)
                                {
                                    // Get Username And Password From AD Credentials
                                    System.Net.NetworkCredential newtworkCrendetial = (System.Net.NetworkCredential)ExportContracts.CredentialResolver.GetProfileCredential(activeDirectories[0].ProfileName);

                                    // The loop connects with the first entry's server and
                                    // credential, looks the title up as an identity, substitutes
                                    // the principal name, and breaks after that first attempt.
                                    foreach (ADCredentialsInformaitons ADCredential in activeDirectories)
                                    {
                                        // Connecting To Active Directory
                                        using (principalContext = new System.DirectoryServices.AccountManagement.PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Domain, activeDirectories[0].ServerName, newtworkCrendetial.UserName, newtworkCrendetial.Password))
                                        {
                                            // Fetch UPN Using Login Name
                                            System.DirectoryServices.AccountManagement.Principal principalUser = System.DirectoryServices.AccountManagement.Principal.FindByIdentity(principalContext, title);
                                            fieldvalue = dataFormat.Replace(ExportStrings.baz(), principalUser.UserPrincipalName);
                                            dataFormat = fieldvalue;
                                            break;
                                        }
                                    }
                                    // If the lookup left fieldvalue empty, a note is added and the
                                    // original value is returned instead of the half-filled
                                    // format.
                                    if (string.IsNullOrEmpty(fieldvalue))
                                    {
                                        if (!errorNotes.ToString().Contains(ExportRootPath))
                                        {
                                            errorNotes.AppendFormat(ExportStrings.bud(), cl, ExportRootPath, cm, Environment.NewLine);
                                        }
                                        dataFormat = perColumn;
                                    }
                                }
                                else
                                {
                                    // No settings entry matched the title's domain, so the token
                                    // cannot be resolved; one note is added and the original value
                                    // is returned.
                                    if (!errorNotes.ToString().Contains(ExportRootPath))
                                    {
                                        errorNotes.AppendFormat(ExportStrings.bud(), cl, ExportRootPath, cm, Environment.NewLine);
                                    }
                                    dataFormat = perColumn;
                                }
                            }
                            else
                            {
                                if (!errorNotes.ToString().Contains(ExportRootPath))
                                {
                                    errorNotes.AppendFormat(ExportStrings.bud(), cl, ExportRootPath, cm, Environment.NewLine);
                                }
                                dataFormat = perColumn;
                            }
                        }

                    }
                }
                else
                {
                    // Without parsed parts the original value is returned, and a note is added
                    // only when the string from ExportLicense.__nb6820a6e474150e3f1e1ae2f()
                    // contains ExportStrings.bue().
                    dataFormat = perColumn;
                    if (!errorNotes.ToString().Contains(ExportRootPath) && ExportLicense.__nb6820a6e474150e3f1e1ae2f().Contains(ExportStrings.bue()))
                    {
                        errorNotes.AppendFormat(ExportStrings.buf(), cl, ExportRootPath, cm, Environment.NewLine);
                    }
                }

            }
            catch (Exception ex)
            {
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                // Any exception, including a failed directory connection or lookup, returns the
                // original value with one note and a log entry.
                dataFormat = perColumn;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.bug(), ex.Message);
            }
            return dataFormat;
        }

        /// <summary>
        /// Frames managed metadata column output format
        /// </summary>
        /// <param name="perColumn">string - Holds process wise metadata value</param>
        /// <param name="dataFormat">string - Holds metadata format name</param>
        /// <returns>Returns framed managed metadat column value</returns>
        private string ResolveTermValue(string perColumn, string dataFormat)
        {
            // errorMessage is filled through the ref argument of the resolve call; when it is
            // non-empty, the formatted variants are not read.
            string errorMessage = string.Empty;
            try
            {
                // perColumn is replaced by the resolve result first, so this resolved text is
                // returned unchanged when the format matches none of the three branches below.
                perColumn = requestManager.MFcEb().rcq6mZ(ExportLicense.__n1953fde343b39b9acb0f4be5(), requestManager, perColumn, ExportConfig, ref errorMessage);
                // The three formats each read a different result from requestManager.MFcEb() after
                // the resolve call succeeds, with leading semicolons trimmed from the result.
                if (string.IsNullOrEmpty(errorMessage))
                {
                    if (dataFormat == ExportStrings.btw())
                    {
                        perColumn = requestManager.MFcEb().xz42C().TrimStart(new char[] { ';' });
                    }
                    else if (dataFormat == ExportStrings.agr())
                    {
                        perColumn = requestManager.MFcEb().B1F6u().TrimStart(new char[] { ';' });
                    }
                    else if (dataFormat == ExportStrings.aiy())
                    {
                        perColumn = requestManager.MFcEb().Vr9RTZ().TrimStart(new char[] { ';' });
                    }
                }
                else
                {
                    // On a reported error the resolved text from the first call is still returned;
                    // the note strips periods from both ends of the message.
                    if (!errorNotes.ToString().Contains(ExportRootPath))
                    {
                        errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, errorMessage.Trim(new char[]{'.'}), Environment.NewLine);
                    }
                }
            }
            catch (Exception ex)
            {
                if (!errorNotes.ToString().Contains(ExportRootPath))
                {
                    errorNotes.AppendFormat(ExportStrings.btm(), cl, ExportRootPath, cm, ex.Message, Environment.NewLine);
                }
                // If the resolve call itself threw, perColumn still holds the original value,
                // which is returned after the note and log entry.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.btx(), ex.Message);
            }
            return perColumn;
        }

        /// <summary>
        /// Gets selected metadata format based on the type name and format name
        /// </summary>
        /// <param name="objType">string - Holds type name</param>
        /// <param name="format">string - Holds metadata custom format name</param>
        /// <returns>Returns custom format settings</returns>
        private Pelvera.SPListX.Exporting.Model.MetadataFormats FindCustomFormat(string objType, string format)
        {
            // The filter carries the requested format name in yp, and each branch passes a
            // different one of its predicates to List.Find.
            ColumnTypeFilter filter = new ColumnTypeFilter();
            filter.yp = format;
            Pelvera.SPListX.Exporting.Model.MetadataFormats metaFormat = null;
            try
            {
                // The type names are grouped as in WriteFieldValue, except that
                // ExportStrings.abv() shares a group with brs() and btu(), and acb() is tested
                // alone here.
                if (objType == ExportStrings.acb())
                {
                    // List.Find returns the first entry that matches the predicate, or null when
                    // none does.
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind1);
                }
                else if (objType == ExportStrings.aca() || objType == ExportStrings.ayk())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind2);
                }
                else if (objType == ExportStrings.aic() || objType == ExportStrings.µ())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind3);
                }
                else if (objType == ExportStrings.abz() || objType == ExportStrings.aym())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind4);
                }
                else if (objType == ExportStrings.aby() || objType == ExportStrings.aid())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind5);
                }
                else if (objType == ExportStrings.aie() || objType == ExportStrings.brr() || objType == ExportStrings.abx())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind6);
                }
                else if (objType == ExportStrings.abw() || objType == ExportStrings.btt())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind7);
                }
                else if (objType == ExportStrings.brs() || objType == ExportStrings.btu() || objType == ExportStrings.abv())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind8);
                }
                else if (objType == ExportStrings.abu())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind9);
                }
                else if (objType == ExportStrings.bgs())
                {
                    metaFormat = ExportSettings.Metadata.MetadataCustomFormats.Find(filter.MatchesColumnKind10);
                }
            }
            catch(Exception ex)
            {
                // On an exception the error is only logged and null is returned, the same result
                // as a type name outside every group, so callers must handle a null format.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.btj(), ExportStrings.btv(), ex.Message);
            }
            return metaFormat;
        }
    }
}
