/*
 * Defines one shared DateTime constant with zero ticks.
 */
using System;

namespace OpcUaSimApi.Base
{
    internal static class Constants
    {
        /// <summary>
        /// Kind is Utc, yet it compares equal to DateTime.MinValue because equality ignores Kind.
        /// </summary>
        public static readonly DateTime EmptyDateTime = new DateTime(0, DateTimeKind.Utc);
    }
}
