/*
 * Converts a span of DateTime ticks to seconds for timing traces.
 */
namespace TC.DAL.Utils
{
    using System;

    /// <summary>
    /// Manipulate date time values
    /// </summary>
    public static class DateTimeUtils
    {
        /// <summary>
        /// Integer division first truncates to whole milliseconds, so 15,500 ticks gives 1 ms,
        /// returned as 0.001.
        /// </summary>
        public static double DifferenceInSeconds(long startTicks, long endTicks)
        {
            return ((endTicks - startTicks)/(TimeSpan.TicksPerMillisecond))/1000.0;
        }

    }
}
