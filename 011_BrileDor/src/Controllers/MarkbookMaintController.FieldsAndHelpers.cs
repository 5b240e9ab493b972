using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;

namespace BrileDor.Controllers
{
    /// <summary>The markbook structure levels; the values are the element type IDs (1 UNIT, 2 ASSESSMENT, 3 CRITERIA).</summary>
    public enum MarkBookElementType
    {
        Unit = 1,
        Assessment = 2,
        ProgressCriterion = 3
    }

    /// <summary>
    /// Fields and shared helpers of markbook maintenance: the grade options and a course's answers, the element levels
    /// and types, the element tree, the copy-from matching and the help-text names.
    /// </summary>
    public partial class MarkbookMaintController : Controller
    {
        private static string _ClassName = StringUtils.ShortenFullNamespace(typeof(MarkbookMaintController).FullName);
        private Permission _StaffPermission = Permission.Staff;
        private static Permission _AdminPermission = Permission.Admin;
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";

        private static MarkBookMaintMGR Manager(HttpContext context) => new MarkBookMaintMGR(SessionHelper.GetSessionParams(context));

        private static MarkbookMaintGradeOptionListDTO GetMarkbookOptions(HttpContext context) => Manager(context).LoadOptionData();

        /// <summary>The answers of one option; addNone puts a "None" answer (ID 0) first.</summary>
        private static MarkbookMaintGradeOptionListDTO GetMarkbookOptionDetails(HttpContext context, int optionID, bool addNone)
        {
            MarkbookMaintGradeOptionListDTO list = Manager(context).LoadOptionDetailData(optionID);
            if (addNone) list.DTOlist.Insert(0, new MarkbookMaintGradeOptionDTO { ID = 0, OptionName = "None" });
            return list;
        }

        /// <summary>The answer the course has saved for the option, or 0 when none.</summary>
        private static int GetMarkbookCourseOption(HttpContext context, int optionID, int courseID)
        {
            BaseDTO dto = Manager(context).LoadCourseOptionData(optionID, courseID);
            return dto.Success ? dto.ResultID : 0;
        }

        private static BaseDTO SaveMarkbookCourseOption(HttpContext context, int staffID, int courseID, int optionID, int answerID, int option1ID, int selected1ID, int option2ID, int selected2ID)
            => Manager(context).SaveCourseOptionData(staffID, courseID, optionID, answerID, option1ID, selected1ID, option2ID, selected2ID);

        private static MarkBookMaintElementLevelListDTO GetNVQElementLevels(HttpContext context, bool includeAll) => Manager(context).LoadElementLevelData();

        /// <summary>The element types that may sit under a parent of the given type: UNIT at the top, then ASSESSMENT, then CRITERIA.</summary>
        private static List<MarkbookMaintTypeViewModel> GetElementTypesForParent(string parentElementType)
        {
            var order = new[] { "", "UNIT", "ASSESSMENT", "CRITERIA" };
            int level = Array.IndexOf(order, (parentElementType ?? "").ToUpper()) + 1;
            if (level <= 0 || level >= order.Length) return new List<MarkbookMaintTypeViewModel>();
            return Manager(System.Web.HttpContext.Current).LoadTypeData().DTOlist.Where(t => (t.Description ?? "").ToUpper() == order[level])
                .Select(t => new MarkbookMaintTypeViewModel { ElementTypeID = t.ID, ElementType = t.Description, ElementTypeName = string.IsNullOrEmpty(t.AltName) ? t.Description : t.AltName, ElementBackgroundColour = t.BackgroundColour }).ToList();
        }

        /// <summary>The children of one node (or the top level when id is null); the image URL's token is the element type ID.</summary>
        private static IEnumerable<MarkbookMaintElementTreeViewModel> GetMarkbookMaintTreeviewData(MarkbookMaintCourseElementListDTO dto, int? id, string imageURL)
        {
            var all = dto?.DTOlist ?? new List<MarkbookMaintCourseElementDTO>();
            return all.Where(e => id.HasValue ? e.DirectParentID == id.Value : e.DirectParentID <= 0).Select(e => new MarkbookMaintElementTreeViewModel
            {
                ID = e.ID, ParentID = e.DirectParentID > 0 ? e.DirectParentID : (int?)null, Name = e.ElementCode + " " + e.Description,
                HasChildren = all.Any(c => c.DirectParentID == e.ID), ImageUrl = imageURL.Replace("ELEMENT_TYPE_TOKEN", e.ElementTypeID.ToString()),
                ElementTypeName = e.ElementTypeName, ElementLevel = e.ElementTypeID, ParentElementTypeName = e.ParentElementTypeName
            }).ToList();
        }

        private static MarkbookMaintCourseElementDTO GetSourceElement(List<MarkbookMaintCourseElementDTO> elements, string id)
            => elements.FirstOrDefault(e => e.ID.ToString() == id);

        private static MarkbookMaintCourseElementDTO GetTargetElementByNameType(List<MarkbookMaintCourseElementDTO> elements, string code, int typeID)
            => elements.FirstOrDefault(e => e.ElementTypeID == typeID && string.Equals(e.ElementCode, code, StringComparison.OrdinalIgnoreCase));

        /// <summary>The target element that already has this code and type under the same parent.</summary>
        private static MarkbookMaintCourseElementDTO GetTargetParentElement(List<MarkbookMaintCourseElementDTO> elements, string code, int typeID, int directParentID)
            => elements.FirstOrDefault(e => e.ElementTypeID == typeID && (directParentID <= 0 || e.DirectParentID == directParentID) && string.Equals(e.ElementCode, code, StringComparison.OrdinalIgnoreCase));

        /// <summary>Where new elements are added: this group only, or every active group of its course.</summary>
        private static List<ListItemViewModel> LoadActiveGroupsOptions(string groupCode)
        {
            return new List<ListItemViewModel>
            {
                new ListItemViewModel { IdValue = 1, TextValue = "Add to this group only", Cargo1 = groupCode },
                new ListItemViewModel { IdValue = 2, TextValue = "Add to all active groups of the course", Cargo1 = groupCode }
            };
        }

        /// <summary>The leading number of an academic year ("24/25" gives 24, "2024" gives 2024), so years of one form compare.</summary>
        private static int GetYearNumber(string year)
        {
            int.TryParse(new string((year ?? "").TakeWhile(char.IsDigit).ToArray()), out int n);
            return n;
        }

        private static string Pluralise(string name)
        {
            if (string.IsNullOrEmpty(name)) return name;
            string lower = name.ToLower();
            if (lower.EndsWith("y") && !"aeiou".Contains(lower[lower.Length - 2 < 0 ? 0 : lower.Length - 2])) return name.Substring(0, name.Length - 1) + "ies";
            if (lower.EndsWith("s") || lower.EndsWith("x") || lower.EndsWith("ch") || lower.EndsWith("sh")) return name + "es";
            return name + "s";
        }

        /// <summary>Puts the school's element names in place of {unit}, {assessment}, {criteria} and their {...plural} forms.</summary>
        private static string ReplaceHelpTextElementNames(string text, string unit, string assessment, string criteria, string unitPlural, string assessmentPlural, string criteriaPlural)
        {
            return (text ?? "").Replace("{unitplural}", unitPlural).Replace("{assessmentplural}", assessmentPlural).Replace("{criteriaplural}", criteriaPlural)
                .Replace("{unit}", unit).Replace("{assessment}", assessment).Replace("{criteria}", criteria);
        }

        /// <summary>A date posted by the grid as text (dd/MM/yyyy, with or without a time, or ISO); empty or unreadable gives null.</summary>
        private static DateTime? UnConvertSpecialDateString(string value)
        {
            if (string.IsNullOrWhiteSpace(value)) return null;
            string[] formats = { "dd/MM/yyyy", "dd/MM/yyyy HH:mm", "dd/MM/yyyy HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fffZ" };
            if (DateTime.TryParseExact(value.Trim(), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime d)) return d;
            return DateTime.TryParse(value, CultureInfo.GetCultureInfo("en-GB"), DateTimeStyles.None, out d) ? d : (DateTime?)null;
        }
    }
}
