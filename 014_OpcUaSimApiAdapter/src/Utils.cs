using System;
using System.Collections.Generic;
using System.Linq;
using OpcUaSimApi.Base;

namespace OpcUaSimApi.Adapter
{
    public static class Utils
    {
        /// <summary>
        /// Unix epoch that is taken as reference or "start" of the [Unix] timestamp system.
        /// </summary>
        private static readonly DateTime epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        /// <summary>
        /// Checks if a Unix time is in a valid state. 
        /// Returns true if the given argument is a valid Unix time and false if it is not a valid state.
        /// </summary>
        /// <param name="timeUnix">[in] Unix time to check.</param>
        /// <returns>true, if the given time is a decent state. False, if not.</returns>
        private static bool IsValidUnixTime(long timeUnix)
        {
            // Zero, the epoch itself, counts as valid; only negative values are rejected.
            return timeUnix >= 0;
        }

        /// <summary>
        /// Checks if a Unix time is in a valid state. 
        /// Returns true if the given argument is a valid Unix time and false if it is not a valid state.
        /// </summary>
        /// <param name="timeUnix">[in] Unix time to check.</param>
        /// <returns>true, if the given time is a decent state. False, if not.</returns>
        private static bool IsValidUnixTime(long? timeUnix)
        {
            return timeUnix != null && IsValidUnixTime(timeUnix.Value);
        }

        /// <summary>
        /// Converts a seconds based unix timestamp to a managed time.
        /// </summary>
        /// <param name="timeUnix">time in seconds to convert</param>
        /// <returns>managed time converted from unix timestamp</returns>
        public static DateTime UnixTimeToManagedTime(long timeUnix)
        {
            if (!IsValidUnixTime(timeUnix))
            {
                // An invalid input returns DateTime ticks 0 (year 1), not null, so the
                // non-nullable overload never signals failure any other way.
                return new DateTime(0, DateTimeKind.Utc);
            }

            // The multiplication is unchecked, so a very large input can overflow, and a result
            // past DateTime.MaxValue makes AddTicks throw.
            return epoch.AddTicks(timeUnix * TimeSpan.TicksPerSecond);
        }

        /// <summary>
        /// Converts a seconds based unix timestamp to a managed time.
        /// </summary>
        /// <param name="timeUnix">time in seconds to convert</param>
        /// <returns>managed time converted from unix timestamp</returns>
        public static DateTime? UnixTimeToManagedTime(long? timeUnix)
        {
            if (!IsValidUnixTime(timeUnix))
            {
                return null;
            }

            // The null case is already handled, so a negative value yields null here rather than
            // the year-1 value of the other overload.
            return UnixTimeToManagedTime(timeUnix.Value);
        }

        /// <summary>
        /// Checks if a ManagedTime is in a valid state. 
        /// Returns true if the given time is a decent state and false if it is not.
        /// </summary>
        /// <param name="timeManaged">[in] .NET managed timestamp.</param>
        /// <returns>true, if the given time is a decent state. False, if not.</returns>
        private static bool IsValidManagedTime(DateTime timeManaged)
        {
            // DateTime.MinValue and DateTime.MaxValue are both treated as unset markers rather
            // than real times.
            return timeManaged.Ticks > 0 && timeManaged != DateTime.MaxValue;
        }

        /// <summary>
        /// Checks if a ManagedTime is in a valid state. 
        /// Returns true if the given time is a decent state and false if it is not.
        /// </summary>
        /// <param name="timeManaged">[in] .NET managed timestamp.</param>
        /// <returns>true, if the given time is a decent state. False, if not.</returns>
        private static bool IsValidManagedTime(DateTime? timeManaged)
        {
            return timeManaged != null && IsValidManagedTime(timeManaged.Value);
        }

        /// <summary>
        /// Converts managed .NET time to seconds based Unix time format.
        /// </summary>
        /// <param name="timeManaged">[in] <see cref="DateTime"/> instance to be converted into unix timestamp.</param>
        /// <returns>Converted value to unix time</returns>
        public static long ManagedTimeToUnixTime(DateTime timeManaged)
        {
            if (!IsValidManagedTime(timeManaged))
            {
                // -1 marks an invalid input; it cannot come from a valid input at or after the
                // epoch.
                return -1;
            }

            // Unspecified-kind values are treated as local by ToUniversalTime, so the result
            // depends on the machine's time zone.
            var difference = timeManaged.ToUniversalTime() - epoch;
            // Integer division truncates toward zero: 1.9 s after the epoch gives 1, and times
            // before 1970 give negative numbers instead of -1.
            return difference.Ticks / TimeSpan.TicksPerSecond;
        }

        /// <summary>
        /// Converts managed .NET time to seconds based Unix time format.
        /// </summary>
        /// <param name="timeManaged">[in] <see cref="DateTime"/> instance to be converted into unix timestamp.</param>
        /// <returns>Converted value to unix time</returns>
        public static long? ManagedTimeToUnixTime(DateTime? timeManaged)
        {
            if (!IsValidManagedTime(timeManaged))
            {
                return null;
            }

            return ManagedTimeToUnixTime(timeManaged.Value);
        }

        public static string FormatTags<TTag>(IEnumerable<TTag> tags) where TTag : ITag
        {
            return string.Join(", ", tags);
        }

        /// <summary>
        /// The int in each pair is dropped; only the tag names are formatted.
        /// </summary>
        public static string FormatTags<TTag>(IEnumerable<(TTag, int)> tags) where TTag : ITag
        {
            return FormatTags(tags.Select(t => t.Item1));
        }

        public static object? GetValueOrFirst(object? value)
        {
            // An empty array is returned as it is, not as null, so callers still see an array.
            if (value is Array arr && arr.Length > 0)
            {
                // use first value from array
                return arr.GetValue(0);
            }

            return value;
        }

        /// <summary>
        /// Works on IList by index, so it avoids enumerating, and empty input throws like
        /// Enumerable.First.
        /// </summary>
        public static T First<T>(this IList<T> list)
        {
            if (list is null)
            {
                throw new ArgumentNullException(nameof(list));
            }

            if (list.Count <= 0)
            {
                throw new InvalidOperationException();
            }

            return list[0];
        }

        public static T Last<T>(this IList<T> list)
        {
            if (list is null)
            {
                throw new ArgumentNullException(nameof(list));
            }

            var count = list.Count;

            if (count <= 0)
            {
                throw new InvalidOperationException();
            }

            return list[count - 1];
        }
    }
}
