/*
 * Parses a date field's stored text and shifts it from UTC into a target time zone before
 * formatting. ResolveDateTime does the parsing and conversion. ResolveWithFormat formats the
 * result with the requested pattern, and GetDefaultMetadataValue uses DateTime's default ToString,
 * which follows the current culture.
 */
using System;
using System.Linq;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    internal class DateTimeMetadata : MetadataResolver
    {
        int dateFormat;
        TimeZoneInfo timeZone;
        string timeZoneName = string.Empty;

        internal DateTimeMetadata(ExportApi.ExportContext2 context, string value, int dateFormat, TimeZoneInfo timeZone, string timeZoneName, Guid taskId) : base(context, value, taskId)
        {
            this.dateFormat = dateFormat;
            this.timeZone = timeZone;
            this.timeZoneName = timeZoneName;
        }

        internal override string ResolveWithFormat(MetadataFormats customFormat)
        {
            return ResolveDateTime().ToString(customFormat.customFormat);
        }

        protected override string GetDefaultMetadataValue()
        {
            return ResolveDateTime().ToString();
        }

        internal DateTime ResolveDateTime()
        {
            DateTime date = DateTime.MinValue;
            try
            {
                // The task-level parser is tried first with the configured dateFormat, and
                // DateTime.Parse runs only if it fails. A failure in DateTime.Parse jumps to the
                // catch, which returns whatever date holds at that point.
                if (!ExportTasks.ExportTaskBase.TryParseDate(DefaultValue, dateFormat, out date, Guid.NewGuid()))
                {
                    date = DateTime.Parse(DefaultValue);
                }

                var zone = timeZone;

                // An explicit TimeZoneInfo wins. Otherwise the zone is found by matching
                // timeZoneName case-insensitively against the display names of the system zones.
                // With no match, the parsed date is returned unconverted.
                if (zone == null)
                {
                    var displayName = timeZoneName;
                    var systemZones = TimeZoneInfo.GetSystemTimeZones();
                    if (!string.IsNullOrWhiteSpace(displayName))
                    {
                        zone = systemZones.FirstOrDefault(candidate => string.Equals(candidate.DisplayName, displayName, System.StringComparison.InvariantCultureIgnoreCase));
                    }
                }

                if (zone == null)
                {
                    return date;
                }

                return TimeZoneInfo.ConvertTimeFromUtc(date, zone);
            }
            catch (System.Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(TaskId, Field.GetInternalName(), StringTable.DecodeAt32424Len40(), new string[] { StringTable.DecodeAt20586Len32(), ex.Message }); }
            return date;
        }
    }
}
