/*
 * Builds and parses dropdown element ids that pair a display text with a numeric id.
 * FormatDDIDString output is meant to be read back by ExtractDDId.
 */
using System;
using System.Web;
using TC.DAL;
using TC.DAL.DataMGT;

namespace BrileDor.Helpers
{
    public static class DropdownGridHelper
    {
        public static string FormatDDIDString(this int id, string inputString)
        {
            // Replacing spaces with dashes because spaces are incompatible with CSS selectors, apparently...
            var spaceReplacedStr = inputString.Replace(" ", "-");
            return String.Format("{0}_{1}", spaceReplacedStr, id);
        }

        public static int ExtractDDId(this string formattedString)
        {
            var splitted = formattedString.Split('_');
            // Only the text after the last underscore is parsed, so underscores inside the label
            // are harmless. For example, 5.FormatDDIDString("Maths A_B") gives "Maths-A_B_5",
            // which reads back as 5. A non-numeric tail makes int.Parse throw.
            return int.Parse(splitted[splitted.Length - 1]);
        }
    }
}
