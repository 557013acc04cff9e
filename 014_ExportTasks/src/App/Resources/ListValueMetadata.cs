/*
 * Normalises a list field value. The id prefix is stripped and, when the owning web reports locale
 * id 171, two table-defined values are swapped for replacements. ResolveWithFormat and
 * GetDefaultMetadataValue run the same steps and differ only in their log arguments; the formatted
 * path ignores the requested format.
 */
using System;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class ListValueMetadata : MetadataResolver
    {
        internal ListValueMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            try
            {
                string value = DefaultValue;
                value = Converters.TextConverter.StripIdPrefix(value);
                // The web's locale id is fetched by blocking on the async call's Result, so the
                // calling thread waits. A failure there surfaces as an exception, which the catch
                // logs before returning DefaultValue.
                var localeId = Field.GetOwnerList().GetWebLocaleIdAsync().Result;
                // Only locale 171 changes values, and only the two matched strings. Any other
                // value, and every value under other locales, is returned stripped but otherwise
                // unchanged.
                if (localeId == 171)
                {
                    if (value == StringTable.Ε())
                    {
                        return StringTable.DecodeAt1734Len6();
                    }
                    else if (value == StringTable.ReadText365())
                    {
                        return StringTable.DecodeAt132Len4();
                    }
                    else
                    {
                        return value;
                    }
                }
                else
                {
                    return value;
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt1252Len44(), new string[] { StringTable.DecodeAt1042Len22(), ex.Message }); }
            return DefaultValue;
        }

        protected override string GetDefaultMetadataValue()
        {
            try
            {
                string value = DefaultValue;
                value = Converters.TextConverter.StripIdPrefix(value);
                // Keep this block in step with ResolveWithFormat, which repeats it line for line.
                var localeId = Field.GetOwnerList().GetWebLocaleIdAsync().Result;
                if (localeId == 171)
                {
                    if (value == StringTable.Ε())
                    {
                        return StringTable.DecodeAt1734Len6();
                    }
                    else if (value == StringTable.ReadText365())
                    {
                        return StringTable.DecodeAt132Len4();
                    }
                    else
                    {
                        return value;
                    }
                }
                else
                {
                    return value;
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt1252Len44(), new string[] { StringTable.DecodeAt356Len46(), ex.Message }); }
            return DefaultValue;
        }
    }
}
