/*
 * Decides which sections of a group page the view should load by setting Boolean ViewBag flags for
 * a delta, skills and markbook section and five in-year sections. The two student modes switch on
 * a fixed set and return early. Every other mode first clears the flags, then picks sections from
 * the requested tab and falls back to the landing tab when the tab is missing or unrecognised.
 * Mode, tab and landing tab are compared case-insensitively through ToUpper, while the product
 * type is matched exactly against "VA".
 */
using System;
using System.Web;
using System.Linq.Expressions;
using System.Web.Mvc;
using Newtonsoft.Json.Linq;
using System.Net.Mail;
using System.Web.UI;
using System.Runtime.Serialization.Json;

using Newtonsoft.Json;

using System.Web.UI.WebControls;
using Kendo.Mvc.UI;
using OfficeOpenXml;
using OfficeOpenXml.Table;
using System.Net.Http.Headers;
using System.Net.Http;
using Kendo.Mvc.Extensions;

using BrileDor;
using BrileDor.Helpers;
using BrileDor.Controllers;
using BrileDor.Models;


namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Mode must be non-null because ToUpper is called on it directly, while tab and landingTab
        /// may be null or empty.
        /// </summary>
        private void UpdateOnDemandViewbagForMode(string prodType, string mode, string tab, string landingTab)
        {
            // update common/standard items
            if (mode.ToUpper() == "STUDENTMODE" || mode.ToUpper() == "STUDENT")
            {
                ViewBag.LoadDeltaSection = true;
                ViewBag.LoadSkillsSection = true;
                ViewBag.LoadMarkbookSection = true;

                // Both student modes set identical in-year flags, so only the first in-year
                // section loads.
                if (mode.ToUpper() == "STUDENT")
                {
                    ViewBag.LoadInyearSection1 = true;
                    ViewBag.LoadInyearSection2 = false;
                    ViewBag.LoadInyearSection3 = false;
                    ViewBag.LoadInyearSection4 = false;
                    ViewBag.LoadInyearSection5 = false;
                }
                else if (mode.ToUpper() == "STUDENTMODE")
                {
                    ViewBag.LoadInyearSection1 = true;
                    ViewBag.LoadInyearSection2 = false;
                    ViewBag.LoadInyearSection3 = false;
                    ViewBag.LoadInyearSection4 = false;
                    ViewBag.LoadInyearSection5 = false;
                }

                // Returning here skips all tab and landing-tab handling, so those arguments have
                // no effect in student modes.
                return;
            }


            // Every flag is reset before the tab is examined, so only the branches below can
            // switch a section on.
            ViewBag.LoadInyearSection2 = false;
            ViewBag.LoadInyearSection3 = false;
            ViewBag.LoadInyearSection4 = false;
            ViewBag.LoadInyearSection5 = false;

            // standard items
            ViewBag.LoadDeltaSection = false;
            ViewBag.LoadSkillsSection = false;
            ViewBag.LoadMarkbookSection = false;

            // first load inyear tab as this is obviously default
            if (prodType == "VA")
            {
                // The product type match is exact and case-sensitive, and for "VA" the first
                // in-year section stays off unless the in-year fallback below turns it back on.
                ViewBag.LoadInyearSection1 = false;
            }
            else
            {
                ViewBag.LoadInyearSection1 = true;
            }

            // A null tab becomes empty so the ToUpper calls below cannot throw.
            tab = tab ?? string.Empty;

            // A recognised tab name adds exactly one section on top of the first in-year flag
            // chosen above.
            if (tab.ToUpper() == "DELTA")
            {
                ViewBag.LoadDeltaSection = true;
            }
            else if (tab.ToUpper() == "SKILLS")
            {
                ViewBag.LoadSkillsSection = true;
            }
            else if (tab.ToUpper() == "MARKBOOK")
            {
                ViewBag.LoadMarkbookSection = true;
            }
            else if (tab.ToUpper() == "GROUPEDREPORTING")
            {
                ViewBag.LoadInyearSection2 = true;
            }
            else if (tab.ToUpper() == "TARGETCHART")
            {
                ViewBag.LoadInyearSection3 = true;
            }
            else if (tab.ToUpper() == "FINALCHART")
            {
                ViewBag.LoadInyearSection4 = true;
            }
            else if (tab.ToUpper() == "GROUPDETAILS")
            {
                ViewBag.LoadInyearSection5 = true;
            }
            else
            {
                bool InYearBlock = true;

                // With no tab, the landing tab decides: an empty landing tab or "INYEAR" counts as
                // in-year, and anything else does not.
                if (string.IsNullOrEmpty(tab))
                {
                    if (string.IsNullOrEmpty(landingTab))
                        InYearBlock = true;
                    else if (landingTab.ToUpper() == "INYEAR")
                        InYearBlock = true;
                    else
                        InYearBlock = false;
                }
                else
                {
                    // Any non-empty tab other than "INYEAR" or "DEFAULT" counts as not in-year.
                    if (tab.ToUpper() == "INYEAR" || tab.ToUpper() == "DEFAULT")
                        InYearBlock = true;
                    else
                        InYearBlock = false;
                }

                // An unknown tab with an empty landing tab falls through to the in-year branch, so
                // tab "FOO", landingTab null and prodType "X" load all five in-year sections.
                if (InYearBlock == false && string.IsNullOrEmpty(landingTab) == false)
                {
                    // Landing tabs other than these three add nothing, which leaves only the
                    // earlier first in-year flag, and that flag is false for "VA".
                    if (landingTab.ToUpper() == "DELTA")
                    {
                        ViewBag.LoadDeltaSection = true;
                    }
                    else if (landingTab.ToUpper() == "SKILLS")
                    {
                        ViewBag.LoadSkillsSection = true;
                    }
                    else if (landingTab.ToUpper() == "MARKBOOK")
                    {
                        ViewBag.LoadMarkbookSection = true;
                    }
                }
                else
                {

                    // For example, prodType "VA" with tab "INYEAR" loads only section 1, while any
                    // other product with tab "DEFAULT" loads all five in-year sections.
                    if (prodType == "VA")
                    {
                        ViewBag.LoadInyearSection1 = true;
                    }
                    else
                    {
                        ViewBag.LoadInyearSection1 = true;
                        ViewBag.LoadInyearSection2 = true;
                        ViewBag.LoadInyearSection3 = true;
                        ViewBag.LoadInyearSection4 = true;
                        ViewBag.LoadInyearSection5 = true;
                    }
                }
            }
        }
    }
}
