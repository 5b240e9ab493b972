/*
 * Compiles the site stylesheet from Content/SoW.less after substituting values from one theme, and
 * stores the CSS plus the product name, logo and favicon in application state. The theme is the
 * first row ordered by ThemeIsDefault descending, then ThemeID ascending. The Get methods read
 * those stored entries back by building the same key names that SetApplicationTheme writes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using dotless.Core;
using dotless.Core.configuration;

namespace SELDEVEX
{
    public class ThemeHelper
    {
        public static void SetApplicationTheme()
        {
            var dotlessConfiguration = DotlessConfiguration.GetDefault();
            string SoWCSSPath = HttpContext.Current.Server.MapPath("~/Content/SoW.less");

            string lessString = string.Empty;

            //get the less content as a string
            using (StreamReader streamReader = new StreamReader(SoWCSSPath))
            {
                lessString = streamReader.ReadToEnd();
            }

            // Caching and web mode are off and output is minified, because the CSS is compiled
            // once and kept in application state rather than served per request.
            dotlessConfiguration.CacheEnabled = false;
            dotlessConfiguration.DisableUrlRewriting = false;
            dotlessConfiguration.Web = false;
            dotlessConfiguration.MinifyOutput = true;

            List<vThemeValueView> rows = new DataHelper() { SQLQuery = @"SELECT TV.* 
                                        FROM vThemeValue TV 
                                        INNER JOIN (SELECT TOP 1 * FROM Theme ORDER BY ThemeIsDefault DESC, ThemeID ASC) T ON TV.ThemeID = T.ThemeID"}.CreateList<vThemeValueView>();

            StringBuilder sb = new StringBuilder(lessString);
            foreach (vThemeValueView rowTheme in rows)
            {
                // Each theme item is located at its first occurrence in the less text, and
                // everything up to the next newline is rewritten. For example, "@primary: #000;"
                // with value "#123" becomes "@primary:#123;\r", followed by the original newline.
                // A code at position 0 or not found is left unchanged.
                int startIndex = lessString.IndexOf(rowTheme.ThemeItemCode);
                if (startIndex > 0)
                {
                    int endIndex = lessString.IndexOf("\n", startIndex);
                    string findText = lessString.Substring(startIndex, endIndex - startIndex);
                    // The start and count limit the replacement to that one span. lessString is
                    // then resynced from the builder so the next IndexOf positions match the
                    // builder's text.
                    sb.Replace(findText, rowTheme.ThemeItemCode + ":" + rowTheme.ThemeValue + ";\r", startIndex, (endIndex - startIndex));
                    lessString = sb.ToString();
                }
            }

            var engine = new EngineFactory(dotlessConfiguration).GetEngine();
            ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.ThemeCSS, engine.TransformToCss(lessString, null));
            // First() requires rows with the codes OneGradeName, OneGradeLogo and OneGradeFavicon;
            // a missing one throws and leaves the later values unset.
            ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.ThemeOneGradeName, rows.Where(a => a.ThemeItemCode == "OneGradeName").First().ThemeValue);
            ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.ThemeOneGradeLogo, rows.Where(a => a.ThemeItemCode == "OneGradeLogo").First().ThemeValue);
            ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.ThemeOneGradeFavicon, rows.Where(a => a.ThemeItemCode == "OneGradeFavicon").First().ThemeValue);
        }

        public static string GetProductName(string Product)
        {
            // Spaces are stripped so "One Grade" and "OneGrade" both form the key
            // "ThemeOneGradeName".
            return ApplicationHelper.GetApplicationValue("Theme" + Product.Replace(" ", string.Empty) + "Name");
        }

        public static string GetProductLogo(string Product)
        {
            string fileurl = ApplicationHelper.GetApplicationValue("Theme" + Product.Replace(" ", string.Empty) + "Logo");

            if (fileurl.StartsWith("http", StringComparison.CurrentCultureIgnoreCase))
                return fileurl;
            else
                return URLHelper.GetBaseUrl().TrimEnd('/') + fileurl;
        }

        /// <summary>
        /// Builds the favicon URL with the same absolute-or-relative rule as GetProductLogo.
        /// </summary>
        public static string GetProductFavicon(string Product)
        {
            string fileurl = ApplicationHelper.GetApplicationValue("Theme" + Product.Replace(" ", string.Empty) + "Favicon");

            if (fileurl.StartsWith("http", StringComparison.CurrentCultureIgnoreCase))
                return fileurl;
            else
                return URLHelper.GetBaseUrl().TrimEnd('/') + fileurl;
        }

    }
}
