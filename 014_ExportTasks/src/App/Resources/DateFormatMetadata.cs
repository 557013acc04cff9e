/*
 * Translates a stored date-format setting into another form, chosen by the requested custom
 * format. ResolveWithFormat passes DefaultValue and customFormat to the static MapFormatCode and,
 * after logging any error, falls back to DefaultValue. MapFormatCode picks one of five
 * table-defined formats. Within that format it picks one of two outputs, depending on whether the
 * value matches a set of table strings.
 */
using System;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class DateFormatMetadata : MetadataResolver
    {
        internal DateFormatMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            try
            {
                return MapFormatCode(DefaultValue, customFormat.customFormat);
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt7054Len38(), new string[] { StringTable.DecodeAt1042Len22(), ex.Message }); }
            return DefaultValue;
        }

        internal static string MapFormatCode(string value, string customFormat)
        {
            try
            {
                // Each branch is a two-way choice: a value in the branch's match set maps to one
                // output, and every other value, including unknown text, maps to the other. A
                // customFormat that matches none of the five branches leaves value unchanged.
                if (customFormat == StringTable.Џ())
                {
                    if (value == StringTable.DecodeAt3786Len8() || value == StringTable.DecodeAt1734Len6())
                    {
                        value = StringTable.DecodeAt1734Len6();
                    }
                    else
                    {
                        value = StringTable.DecodeAt132Len4();
                    }
                }
                else if (customFormat == StringTable.DecodeAt5726Len6())
                {
                    if (value == StringTable.DecodeAt3786Len8() || value == StringTable.DecodeAt1734Len6())
                    {
                        value = StringTable.Ε();
                    }
                    else
                    {
                        value = StringTable.ReadText365();
                    }
                }
                else if (customFormat == StringTable.DecodeAt30326Len20())
                {
                    if (value == StringTable.DecodeAt3786Len8() || value == StringTable.DecodeAt1734Len6())
                    {
                        value = StringTable.DecodeAt3786Len8();
                    }
                    else
                    {
                        value = StringTable.DecodeAt3700Len10();
                    }
                }
                else if (customFormat == StringTable.DecodeAt5092Len24())
                {
                    // These last two branches test four table strings instead of two, and they
                    // call Equals on value. A null value therefore throws here, is logged, and
                    // null is returned. The earlier branches compare with ==, which does not throw
                    // on null.
                    if (value.Equals(StringTable.Ε()) || value.Equals(StringTable.DecodeAt3786Len8()) || value.Equals(StringTable.DecodeAt1734Len6()) || value.Equals(StringTable.DecodeAt3122Len16()))
                    {
                        value = StringTable.DecodeAt2662Len14();
                    }
                    else
                    {
                        value = StringTable.DecodeAt2300Len8();
                    }
                }
                else if (customFormat == StringTable.DecodeAt4592Len40())
                {
                    if (value.Equals(StringTable.Ε()) || value.Equals(StringTable.DecodeAt3786Len8()) || value.Equals(StringTable.DecodeAt1734Len6()) || value.Equals(StringTable.DecodeAt3122Len16()))
                    {
                        value = StringTable.DecodeAt3122Len16();
                    }
                    else
                    {
                        value = StringTable.DecodeAt2080Len20();
                    }
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt7054Len38(), StringTable.DecodeAt1728Len30(), new string[] { ex.Message }); }
            // Errors are logged with an empty task id because this static method has no TaskId to
            // report.
            return value;
        }
    }
}
