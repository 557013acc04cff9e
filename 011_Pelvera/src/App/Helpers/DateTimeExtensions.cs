using System;

namespace App.Helpers
{
    /// <summary>
    /// برای اعمال هوشمندی خاص زمنی استفاده می شود
    /// </summary>
    public static class DateTimeExtensions
    {
        /// <summary>
        /// زمان را بدون مللی ثانیه نشان می دهد
        /// </summary>
        public static DateTime TruncateToSeconds(this DateTime value)
        {
            // Drops the sub-second part. Kind is not passed, so the result always has
            // DateTimeKind.Unspecified.
            return new DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, value.Second, 0);
        }

        /// <summary>
        /// زمان را بدون ثانیه و مللی ثانیه نشان می دهد
        /// </summary>
        public static DateTime TruncateToMinutes(this DateTime value)
        {
            // Drops seconds and milliseconds. As above, the result's Kind is always Unspecified.
            return new DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, 0, 0);
        }
    }

}
