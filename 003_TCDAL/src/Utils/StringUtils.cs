/*
 * Small string helpers for shortening type names in logs and choosing between two strings.
 */
namespace TC.DAL.Utils
{
    using System;

    public static class StringUtils
    {
         public static string ShortenFullNamespace(string fullNamespace)
        {
            // The specific prefixes are replaced before the bare one is removed; reversing the
            // order would leave "Controllers." and "Helpers." in place of "UI.". Replace matches
            // anywhere in the text, not only at its start, and a null argument throws.
            return fullNamespace.Replace("BrileDor.Helpers.", "UI.")
                .Replace("BrileDor.Controllers.", "UI.")
                .Replace("TC.DAL.", "DAL.")
                .Replace("BrileDor.", "");
        }

        /// <summary>
        /// Both strings are evaluated by the caller before the choice, unlike an inline conditional
        /// expression.
        /// </summary>
        public static string IIf(bool expression, string truePart, string falsePart)
        {
            return expression ? truePart : falsePart;
        }
    }
}
