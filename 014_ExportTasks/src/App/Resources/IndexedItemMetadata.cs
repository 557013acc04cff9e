/*
 * Turns a stored numeric index into the text of the matching field choice, with the id prefix
 * stripped. Unlike in IndexMetadata, the index here is 0-based and used directly as a list
 * position. The formatted form ignores the format and returns DefaultValue.
 */
using System;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class IndexedItemMetadata : MetadataResolver
    {
        internal IndexedItemMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            return DefaultValue;
        }

        protected override string GetDefaultMetadataValue()
        {
            try
            {
                int index = 0;
                // Text that does not parse returns the raw value. An index out of range
                // throws, is logged, and the raw value is returned.
                if (!int.TryParse(DefaultValue, out index)) return DefaultValue;

                // An empty choice list, or a null entry at that position, falls through to
                // DefaultValue. For example, "1" with choices A, B, C yields the stripped form of
                // B.
                if (Field.GetChoices().Count > 0 && Field.GetChoices()[index] != null)
                {
                    return Converters.TextConverter.StripIdPrefix(Field.GetChoices()[index]);
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt30648Len50(), new string[] { StringTable.DecodeAt356Len46(), ex.Message }); }
            return DefaultValue;
        }
    }
}
