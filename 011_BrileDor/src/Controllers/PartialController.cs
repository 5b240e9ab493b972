/*
 * Builds the skills-period list for a child-action partial view. It sets up the request context,
 * then clears and reloads the skills periods for the selected reporting year. It keeps only
 * entries that have a description, and for students only the editable ones. Each kept entry's
 * display text is tagged as editable or not, and the list reaches the view through ViewData only
 * if retrieval reported success.
 */
using Kendo.Mvc.UI;
using System;
using System.Diagnostics;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;

namespace BrileDor.Controllers
{
    public class PartialController : Controller
    {
        /// <summary>
        /// Worked out once per type from the stack frame's declaring type and shortened; it feeds
        /// PathGet to name the procedure for init.
        /// </summary>
        private static string _ClassName = new StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();

        #region Partial
        
        /// <summary>
        /// Reachable only from a parent view render, never as a direct request.
        /// </summary>
        [ChildActionOnly]
        public PartialViewResult StudentsSkillsCoursePeriod()
        {
            string procName = this.PathGet(_ClassName);
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            // Add/Remove appropriate SkillsPeriods elements in Session:
            string reportingYear = SystemCache.GetSelectedYear();
            bool IsStudent = ScriptCache.IsStudent(ctx);

            // Clearing runs before retrieval, both for the same context and reporting year.
            DataHelper.ClearSkillsPeriods(ctx, reportingYear);
            SkillsPeriodsListDTO dtos = DataHelper.RetrieveSkillsPeriods(ctx, reportingYear);

            // Filter out which parts of SkillsPeriods we plan to show the user:
            SkillsPeriodsListDTO skillsPeriodsParts = new SkillsPeriodsListDTO();
            foreach (var skillsPeriod in dtos.DTOlist)
            {
                bool ShowElement = true;

                // Example: a described, non-editable period is hidden for a student but shown as
                // Non-Editable to anyone else.
                if (String.IsNullOrEmpty(skillsPeriod.SkillsPeriodDescription))
                {
                    ShowElement = false;
                }
                else if (IsStudent)
                {
                    if (skillsPeriod.IsEditable)
                    {
                        ShowElement = true;
                    }
                    else
                    {
                        ShowElement = false;
                    }
                }

                if (ShowElement)
                {
                    // The suffix is added to the retrieved DTO itself; a null description becomes
                    // just the suffix.
                    if (skillsPeriod.IsEditable)
                    {
                        skillsPeriod.FullDisplayDescription += " [Editable]";
                    }
                    else
                    {
                        skillsPeriod.FullDisplayDescription += " [Non-Editable]";
                    }
                    skillsPeriodsParts.DTOlist.Add(skillsPeriod);
                }
            }

            // On failure the key stays unset, yet the view is still returned.
            if (dtos.Success)
            {
                this.ViewData["SkillsPeriodData"] = skillsPeriodsParts.DTOlist;
            }

            return PartialView("~/Views/Partial/StudentsSkillsCoursePeriod.cshtml");
        }

        #endregion

        public PartialController()
        {
        }
    }
}
