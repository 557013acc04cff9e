/*
 * Passes a value through for export. The formatted form returns DefaultValue as is, while the
 * default form strips the id prefix.
 */
using System;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class PassThroughMetadata : MetadataResolver
    {
        internal PassThroughMetadata(ExportApi.ExportContext2 context, string value, Guid taskId) : base(context, value, taskId) { }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            return DefaultValue;
        }

        protected override string GetDefaultMetadataValue()
        {
            return Converters.TextConverter.StripIdPrefix(DefaultValue);
        }
    }
}
