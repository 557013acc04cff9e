/*
 * Rebuilds a DateTime from its fields to drop its milliseconds, or both its seconds and
 * milliseconds.
 */
using System;

namespace Pelvera.SharePoint.Core.Extensions
{
    public static class DateTimeExtensions
    {
        public static DateTime TrimMilliseconds(this DateTime dt)
        {
            // The rebuilt value's Kind is Unspecified.
            return new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second, 0);
        }

        public static DateTime TrimSeconds(this DateTime dt)
        {
            return new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0, 0);
        }
    }
}
