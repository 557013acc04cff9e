/*
 * Resolves a currency field's value for export. The default form puts the currency symbol of the
 * field's locale id in front of DefaultValue. The formatted form ignores the requested format and
 * returns DefaultValue unchanged.
 */
using System;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;
using System.Globalization;

namespace App.Resources
{
    internal class CurrencyMetadata : MetadataResolver
    {
        internal CurrencyMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            return DefaultValue;
        }

        protected override string GetDefaultMetadataValue()
        {
            var result = string.Empty;
            try
            {
                var currencySymbol = string.Empty;
                string value = DefaultValue;
                // A locale id of 0 skips the symbol lookup, so the value passes through bare. With
                // a culture whose symbol is "$", "10" becomes "$10".
                if (Field.GetCurrencyLocaleId() != 0)
                {
                    currencySymbol = new CultureInfo(Field.GetCurrencyLocaleId()).NumberFormat.CurrencySymbol;
                }

                if (!string.IsNullOrEmpty(currencySymbol))
                {
                    result = string.Concat(currencySymbol, value);
                }
                else
                {
                    result = value;
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt33318Len40(), new string[] { StringTable.DecodeAt356Len46(), ex.Message }); }
            // If building the culture or reading the field throws, the error is logged and the
            // empty string set at the start is returned, not DefaultValue.
            return result;
        }
    }
}
