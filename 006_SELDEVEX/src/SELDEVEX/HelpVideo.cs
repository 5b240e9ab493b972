using System;
using System.IO;


namespace SELDEVEX
{
    /// <summary>
    /// Class to help identify if a video exists for a particular page
    /// </summary>
    public class HelpVideo
    {
        /// <summary>
        /// Get the vide location as a string
        /// </summary>
        /// <returns></returns>
        public static String VideoURL()
        {
            return URLHelper.GetBaseUrl() + "/Help/Video/" + URLHelper.CurrentPageName() + ".mp4";
        }

        /// <summary>
        /// Does the video exist
        /// </summary>
        /// <returns></returns>
        public static Boolean DoesVideoExist()
        {
            String MapPath = "~/Help/Video/" + URLHelper.CurrentPageName() + ".mp4";
            if (System.IO.File.Exists(System.Web.HttpContext.Current.Server.MapPath(MapPath)))
            {
                return true;
            }

            return false;
        }
    }
}
