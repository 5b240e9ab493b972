/*
 * Sends the user to the Home/NoAccess page with a header and message in the query string. The same
 * redirect is used when a looked-up record is missing.
 */
using System;
using System.Text.RegularExpressions;
using System.Web;

namespace SELDEVEX
{
    public class NoAccess
    {
        public string MessageHeader { get; set; }
        public String MessageText { get; set; }

        public void RedirectToNoAccessPage()
        {
            // Tabs and line breaks are removed from MessageText only, and both values are joined
            // straight into the URL.
            HttpContext.Current.Response.Redirect("~/Home/NoAccess?MessageHeader=" + this.MessageHeader + "&MessageText=" + Regex.Replace(this.MessageText, @"\t|\n|\r", ""));
        }

        /// <summary>
        /// Reads the property named PrimaryKey by reflection. A value whose text is "0" counts as
        /// not found, which redirects and returns false.
        /// </summary>
        public static Boolean CheckRecordExists(baseView DataView, String PrimaryKey)
        {
            if (DataView.GetType().GetProperty(PrimaryKey).GetValue(DataView).ToString() != "0")
            {
                return true;
            }
            else
            {
                new NoAccess() { 
                    MessageHeader = "The record you are trying to access does not exist.", 
                    MessageText = "The record may have subsequently been deleted or you have selected an incorrect URL." 
                }.RedirectToNoAccessPage();
                return false;
            }
        }
    }
}
