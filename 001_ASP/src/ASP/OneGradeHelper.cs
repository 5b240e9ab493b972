/*
 * Builds small pieces of page output as helper results, which write into the writer they are
 * handed only when rendered. One writes a CSS string built from two fixed colours. Two write
 * output only when debugging is enabled for the current request: a script block for the session's
 * error strings, and a red banner. One writes an absolute address for the UserAdmin action of the
 * Login controller. The last three read the current HTTP context at render time, so they need a
 * live request.
 */
using System;
using System.Web;
using System.Linq;
using System.Web.Mvc;
using System.Web.WebPages;
using System.Web.Helpers;
using System.Web.Security;
using System.Web.UI;

#pragma warning disable 1591

namespace ASP
{
    public class OneGradeHelper : System.Web.WebPages.HelperPage
    {
/// <summary>
/// Both colours are non-empty constants, so both branches run on every call, and the output is one
/// CSS string that starts with a space.
/// </summary>
public static System.Web.WebPages.HelperResult ThemeColoursFromCache() {
        return new System.Web.WebPages.HelperResult(__razor_helper_writer => {
    const String themeColour = "blue";
    const String topMenuColor = "white";
    var cssStr = new System.Text.StringBuilder(" ");
    if (!string.IsNullOrEmpty(themeColour))
    {
        cssStr.Append(".k-button{background-color:" + themeColour + ";}");
        // Disabled buttons swap colours: the text takes the theme colour and the background is
        // forced to white.
        cssStr.Append(".k-button[disabled]{color:" + themeColour + "!important;}");
        cssStr.Append(".k-button[disabled]{background-color: white !important; }");
    }
    if (!string.IsNullOrEmpty(topMenuColor))
    {
        cssStr.Append(".k-button { color:white!important; }, .k-multiselect{ color:white!important; }");
    }

    var themeCols = cssStr.ToString();
    System.Web.WebPages.HelperPage.WriteTo(__razor_helper_writer, themeCols);
});
}
/// <summary>
/// Writes nothing unless debugging is enabled; otherwise it wraps one log call per session error
/// string in a jQuery ready handler.
/// </summary>
public static System.Web.WebPages.HelperResult ErrorsDebug() {
        return new System.Web.WebPages.HelperResult(__razor_helper_writer => {

    if (System.Web.HttpContext.Current.IsDebuggingEnabled)
    {
        var errs = BrileDor.Helpers.SessionHelper.GetSessionErrors();
        if (errs.Count <= 0)
        {
            try
            {
                throw new System.Exception("test err");
            }
            catch(Exception err)
            {
                BrileDor.Helpers.SessionHelper.AddToErrorList(BrileDor.Helpers.ErrorHelper.FormatErrorString(err));
            }
        }

        // With an empty list, no script tag is written at all.
        if (errs.Count > 0)
        {
            System.Web.WebPages.HelperPage.WriteLiteralTo(__razor_helper_writer, "            <script>\r\n\t\t\t\t$(function () {\r\n");
        foreach (var err in errs)
        {
            System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, "\t\t\t\t\t\t");

System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, "log(\"%cError: ");

// Each error string sits inside a double-quoted script argument, after the Error prefix.
System.Web.WebPages.HelperPage.WriteTo(__razor_helper_writer, err);

System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, "\", \'background: #222; color: #bada55\');");

System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, "\r\n");


        }
            System.Web.WebPages.HelperPage.WriteLiteralTo(__razor_helper_writer, "\t\t\t\t});\r\n            </script>\r\n");
        }
    }
});
}
public static System.Web.WebPages.HelperResult DebugWarning() {
        return new System.Web.WebPages.HelperResult(__razor_helper_writer => {
    // Writes a full-width, absolutely positioned red Debug Mode banner, only when debugging is
    // enabled.
    if (System.Web.HttpContext.Current.IsDebuggingEnabled) {
        System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, "        <div");

System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, " style=\"position:absolute;text-align:center;width:100%;top:1px;color:red;\"");

System.Web.WebPages.HelperPage.WriteLiteralTo( __razor_helper_writer, ">Debug Mode</div>\r\n");


    }
});
}
public static System.Web.WebPages.HelperResult GetUserAdminURL() {
        return new System.Web.WebPages.HelperResult(__razor_helper_writer => {
    // The helper uses the current request's routing context, so Action resolves the route the same
    // way the running app does.
    UrlHelper u = new UrlHelper(System.Web.HttpContext.Current.Request.RequestContext);
    var targetPath = u.Action("UserAdmin", "Login");
    var currentUrl = System.Web.HttpContext.Current.Request.Url;  
    // Resolving the relative action path against the request URL keeps the request's scheme, host
    // and port, which turns it into an absolute address.
    var result = new Uri(currentUrl, targetPath).ToString();
    System.Web.WebPages.HelperPage.WriteTo( __razor_helper_writer, result);
});
}
        /// <summary>
        /// Gives derived pages the HttpApplication object of the helper page's context.
        /// </summary>
        protected static System.Web.HttpApplication ApplicationInstance
        {
            get
            {
                return Context.ApplicationInstance;
            }
        }
    }

}
#pragma warning restore 1591
