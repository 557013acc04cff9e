/*
 * Formats a choice field's value by putting two things into a custom format: the value's 1-based
 * position among the field's choices and the value itself. ResolveWithFormat computes the position
 * and hands it to the static ReplaceTokens. If anything throws, it returns DefaultValue.
 */
using System;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class IndexMetadata : MetadataResolver
    {
        internal IndexMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            try
            {
                int position = 0;
                string value = DefaultValue;
                // If no choice matches, position is 0, as for a multi-choice value that is not
                // among the choices; the choices count from 1.
                foreach (var choice in Field.GetChoices())
                {
                    // Counting before the comparison makes positions 1-based. With choices A, B,
                    // C, value B stops the loop at 2, while value D runs on to 3 and is reset to 0
                    // below.
                    position++;
                    if (value == choice)
                    {
                        break;
                    }
                }
                if (!Field.GetChoices().Contains(value)) position = 0;
                return ReplaceTokens(position.ToString(), value, customFormat.customFormat);
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt35440Len36(), new string[] { StringTable.DecodeAt1042Len22(), ex.Message }); }
            return DefaultValue;
        }

        internal static string ReplaceTokens(string index, string value, string format)
        {
            try
            {
                // The index token is replaced before the value token. A null format throws on
                // Contains, is logged, and comes back as null. A format with neither token is
                // returned unchanged.
                if (format.Contains(StringTable.DecodeAt2338Len14()))
                {
                    format = format.Replace(StringTable.DecodeAt2338Len14(), index);
                }
                if (format.Contains(StringTable.ReadText306()))
                {
                    format = format.Replace(StringTable.ReadText306(), value);
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt35440Len36(), StringTable.DecodeAt33876Len28(), new string[] { ex.Message }); }
            return format;
        }
    }
}
