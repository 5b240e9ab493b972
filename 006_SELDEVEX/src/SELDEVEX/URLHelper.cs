/*
 * Builds and reads URLs for the current HTTP request, with a focus on carrying the academic year
 * code from page to page. The appending helpers add name=value pairs using '?' or '&', and
 * AddParameter also finishes with the academic year code. The reading helpers look in the current
 * request and, for POSTs, fall back to the referring page's query string. Other members derive the
 * page name, the app root and client-side redirect scripts from HttpContext.Current, so nearly all
 * members need a live request.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Routing;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class URLHelper
    {
        /// <summary>
        /// Member names double as request keys through ToString.
        /// </summary>
        public enum RequestParameter
        {
            AcademicYearCode,
            RecordID,
        }

        /// <summary>
        /// '?' starts the query and '&amp;' joins each later pair, and names and values are
        /// appended as given. For example, "Report" with a=1 and b=2 becomes
        /// "Report?a=1&amp;b=2&amp;AcademicYearCode=...".
        /// </summary>
        public static string AddParameter(string url, params URLParameter[] URLParameters)
        {
            foreach (var param in URLParameters)
            {
                if (!url.Contains("?"))
                {
                    url += "?";
                }
                else
                {
                    url += "&";
                }

                url += param.ParameterName + "=" + param.ParameterValue;
            }
            return AddAcademicYearCodeParameter(url);
        }

        /// <summary>
        /// Uses the same joining as AddParameter but adds no academic year; this overload takes an
        /// array and the next one takes a list.
        /// </summary>
        public static string AddParameterNoAcademicYear(string url, URLParameter[] URLParameters)
        {
            foreach (var param in URLParameters)
            {
                if (!url.Contains("?"))
                {
                    url += "?";
                }
                else
                {
                    url += "&";
                }

                url += param.ParameterName + "=" + param.ParameterValue;
            }
            return url;
        }

        public static string AddParameterNoAcademicYear(string url, List<URLParameter> URLParameters)
        {
            foreach (var param in URLParameters)
            {
                if (!url.Contains("?"))
                {
                    url += "?";
                }
                else
                {
                    url += "&";
                }

                url += param.ParameterName + "=" + param.ParameterValue;
            }
            return url;
        }

        /// <summary>
        /// A raw request value wins even when it is empty. Only when it is absent does
        /// GetViewedAcademicYearCode supply the code, with its referrer and current-year fallbacks.
        /// In both cases the value is URL-encoded.
        /// </summary>
        public static string AddAcademicYearCodeParameter(string url)
        {
            if (!url.Contains("?"))
            {
                url += "?";
            }
            else
            {
                url += "&";
            }

            if (HttpContext.Current.Request["AcademicYearCode"] != null)
            {
                url += "AcademicYearCode=" + HttpUtility.UrlEncode(HttpContext.Current.Request["AcademicYearCode"]);
            }
            else
            {
                url += "AcademicYearCode=" + HttpUtility.UrlEncode(GetViewedAcademicYearCode());
            }

            return url;
        }

        /// <summary>
        /// Uses the request value, or the POST referrer's value, when it is non-empty; otherwise it
        /// uses CodeLibrary's current academic year code.
        /// </summary>
        public static string GetViewedAcademicYearCode()
        {
            if (!string.IsNullOrEmpty(GetRequestValue(RequestParameter.AcademicYearCode)))
            {
                return GetRequestValue(RequestParameter.AcademicYearCode);
            }
            else
            {
                return CodeLibrary.GetCurrentAcademicYearCode();
            }
        }

        /// <summary>
        /// Resolves the viewed code to its numeric ID through the academic year cache, which does
        /// not catch lookup errors.
        /// </summary>
        public static int GetViewedAcademicYearID()
        {
            CacheAcademicYear cacheAcademicYear = new CacheAcademicYear();
            return cacheAcademicYear.AcademicYearID(GetViewedAcademicYearCode());
        }

        /// <summary>
        /// Request[...] searches the query string, form, cookies and server variables. When that
        /// gives nothing and the request is a POST with a referrer, the referrer's query string is
        /// used; for example, posting from Edit?RecordID=5 yields "5". Only the first of any
        /// repeated values is returned, and every other case returns null.
        /// </summary>
        public static string GetRequestValue(RequestParameter requestParameter)
        {
            if (!string.IsNullOrEmpty(HttpContext.Current.Request[requestParameter.ToString()]))
            {
                return HttpContext.Current.Request[requestParameter.ToString()];
            }
            else
            {
                if (HttpContext.Current.Request.UrlReferrer != null && HttpContext.Current.Request.HttpMethod == "POST")
                {
                    if (System.Web.HttpUtility.ParseQueryString(HttpContext.Current.Request.UrlReferrer.Query).GetValues(requestParameter.ToString()) != null)
                    {
                        return System.Web.HttpUtility.ParseQueryString(HttpContext.Current.Request.UrlReferrer.Query).GetValues(requestParameter.ToString()).FirstOrDefault();
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Performs the same lookup as the enum overload, keyed by any string.
        /// </summary>
        public static string GetRequestValue(string requestParameter)
        {
            if (!string.IsNullOrEmpty(HttpContext.Current.Request[requestParameter.ToString()]))
            {
                return HttpContext.Current.Request[requestParameter];
            }
            else
            {
                if (HttpContext.Current.Request.UrlReferrer != null && HttpContext.Current.Request.HttpMethod == "POST")
                {
                    if (System.Web.HttpUtility.ParseQueryString(HttpContext.Current.Request.UrlReferrer.Query).GetValues(requestParameter) != null)
                    {
                        return System.Web.HttpUtility.ParseQueryString(HttpContext.Current.Request.UrlReferrer.Query).GetValues(requestParameter).FirstOrDefault();
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }

        public static string RecordID()
        {
            return GetRequestValue(RequestParameter.RecordID);
        }

        /// <summary>
        /// Convert.ToInt32 turns a null value into 0 and throws FormatException on non-numeric
        /// text.
        /// </summary>
        public static int RecordIntID()
        {
            return Convert.ToInt32(GetRequestValue(RequestParameter.RecordID));
        }

        public static string RecordIDDecrypt(string Passphrase)
        {
            // A '+' in a query string decodes to a space, so spaces are turned back into '+'
            // before decrypting. A missing RecordID makes Replace throw NullReferenceException.
            return Encryption.Decrypt(GetRequestValue(RequestParameter.RecordID).Replace(" ", "+"), Passphrase);
        }

        /// <summary>
        /// Keys come from the query string, but values come from Request.Params. Params merges the
        /// query string, form, cookies and server variables, and joins repeated values with commas.
        /// </summary>
        public static RouteValueDictionary RequestParametersAnonymousType()
        {
            RouteValueDictionary routeValueDictionary = new RouteValueDictionary();
            foreach (var requestKey in HttpContext.Current.Request.QueryString)
            {
                routeValueDictionary.Add(requestKey.ToString(), HttpContext.Current.Request.Params[requestKey.ToString()]);
            }

            return routeValueDictionary;
        }

        /// <summary>
        /// Redirects on the client by writing a script that sets window.location, with the URL
        /// prefixed by the app root. For example, if the root is "/app/", then "Home/Index" becomes
        /// "/app/Home/Index". JavaScriptStringEncode escapes quotes so the URL stays inside the
        /// script string.
        /// </summary>
        public static void ServerTransfer(string url)
        {
            HttpContext.Current.Response.Write("<SCRIPT LANGUAGE='JavaScript'>");
            HttpContext.Current.Response.Write("window.location.href = '" + HttpUtility.JavaScriptStringEncode(GetBaseUrl() + url) + "'");
            HttpContext.Current.Response.Write("</SCRIPT>");
        }

        /// <summary>
        /// Works like ServerTransfer but uses the URL exactly as given, without the app root.
        /// </summary>
        public static void ServerTransferAbsolute(string url)
        {
            HttpContext.Current.Response.Write("<SCRIPT LANGUAGE='JavaScript'>");
            HttpContext.Current.Response.Write("window.location.assign('" + HttpUtility.JavaScriptStringEncode(url) + "')");
            HttpContext.Current.Response.Write("</SCRIPT>");
        }

        public static string GetBaseUrl()
        {
            UrlHelper urlHelper = new UrlHelper(HttpContext.Current.Request.RequestContext);
            // Content("~") resolves to the application's virtual root path.
            return urlHelper.Content("~");
        }

        public static string CurrentPageName()
        {
            //NOTE: BE CAREFUL WITH THIS FUNCTION ON VIEW PAGES... IF THE VIEW WAS LOADED DYNAMICALLY USING JAVASCRIPT OR IS IN A PARTIAL PAGE, YOU WILL GET THE PARENT PAGE NAME

            if (IsAjaxRequest())
            {
                // For AJAX calls the page that issued the call is the referrer, so its last path
                // segment is used; for example, "/Admin/Users/Edit" gives "Edit".
                return HttpContext.Current.Request.UrlReferrer.LocalPath.Split('/').Last();
            } 
            else
                if (HttpContext.Current.Request.UrlReferrer != null && HttpContext.Current.Request.HttpMethod == "POST")
                {
                    // A form POST also reports the page it came from rather than the action it
                    // posted to.
                    return HttpContext.Current.Request.UrlReferrer.LocalPath.Split('/').Last();
                }
                else
                {
                    if (HttpContext.Current.Request.Url != null)
                    {
                        return HttpContext.Current.Request.Url.LocalPath.Split('/').Last();
                    }
                    else
                    {
                        return "";
                    }
                }
        }

        public static bool CurrentRequestContainsString(string ValueToCheck)
        {
            // Returns true if either the referring path or the current path contains the text;
            // string.Contains is case-sensitive here.
            if ((HttpContext.Current.Request.UrlReferrer != null && HttpContext.Current.Request.UrlReferrer.AbsolutePath.Contains(ValueToCheck)) || HttpContext.Current.Request.Path.Contains(ValueToCheck))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public static bool IsAjaxRequest()
        {          
            // Only the exact header value "XMLHttpRequest" marks a request as AJAX.
            return (HttpContext.Current.Request.Headers["X-Requested-With"] != null && HttpContext.Current.Request.Headers["X-Requested-With"] == "XMLHttpRequest");
        }

        public static string GenerateATag(string Label, string URL, string ToolTip)
        {
            // With no URL the label is returned as plain text. Otherwise the link opens in a new
            // window, with the tooltip as its title.
            if (string.IsNullOrEmpty(URL))
            {
                return Label;
            }
            else
            {
                return "<a target='_blank' href='" + URL + "' title='" + ToolTip + "'>" + Label + "</a>";
            }
        }
    }
}
