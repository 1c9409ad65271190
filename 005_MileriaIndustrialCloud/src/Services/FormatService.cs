/*
 * Builds a display name from a surname and given name through the NameFormat resource. Null is
 * treated as empty, and "-" is returned when both are blank.
 */
using System.Diagnostics.CodeAnalysis;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal static class FormatService
    {
        internal static string NameFormat(string? surname, string? givenName)
        {
            string surnameConverted = surname ?? string.Empty;
            string givenNameConverted = givenName ?? string.Empty;

            if(string.IsNullOrWhiteSpace(surnameConverted) && string.IsNullOrEmpty(givenNameConverted))
            {
                return "-";
            }

            return string.Format(Properties.Resources.NameFormat, surnameConverted, givenNameConverted);
        }
    }
}
