/*
 * Loads and shapes data for pages and dropdowns: the signed-in staff id, a course's teaching
 * groups, academic years, checks against the user's cached groups, reporting grouping and filter
 * lists, effort grades, skills periods and markbook element types. The dropdown builders share one
 * pattern. They add an optional placeholder with ID -1 first, then one entry per usable row. On a
 * failed load they add a single entry with ID -2 carrying FriendlyMsg. Managers created here take
 * session parameters from SessionHelper with the data-load timeout; the reporting and grade
 * builders use a manager passed in. Skills periods are cached per session and year, element types
 * application-wide.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;
using BrileDor.Cache;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Helpers
{
    public static class DataHelper
    {
        public static int GetLoggedOnStaffId(HttpContext context)
        {
            // The staff code comes from the login details. An empty code gives -1, and a
            // non-numeric one makes Convert.ToInt32 throw; for example, "42" returns 42.
            UserDetsDTO loginUserDetails = SecurityHelper.GetUserLoginDetails(context);
            int staffId = -1;
            string sStaffCode = loginUserDetails.StaffID;
            bool admin = loginUserDetails.IsAdmin;
            if (!string.IsNullOrEmpty(sStaffCode))
            {
                staffId = Convert.ToInt32(sStaffCode);
            }
            return staffId;
        }

        public static List<TC.DAL.DataMGT.DTO.TeachingGroupDTO> LoadGroupsForCourse(HttpContext context, int courseID)
        {
            List<TeachingGroupDTO> StaffGroupsForCourse = new List<TC.DAL.DataMGT.DTO.TeachingGroupDTO>();
            SessionParams SessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.TimeoutDataLoad);
            TeachingGroupsMGR mgr = new TeachingGroupsMGR(SessionParams);
            // Groups are looked up in the session's academic year by COURSEID. A failed load
            // yields an empty list, with no error entry or trace.
            TeachingGroupListDTO dtoList = mgr.LoadGroupsForModeID(SessionParams.AcademicYear, "COURSEID", courseID, "");
            if (dtoList.Success)
            {
                foreach (TeachingGroupDTO dto in dtoList.DTOlist)
                {
                    // Each DTO from the manager is added as is, so the returned list shares those
                    // objects.
                    StaffGroupsForCourse.Add(dto);
                }
            }
            return StaffGroupsForCourse;
        }

        public static List<SystemYear> LoadAcademicYears(HttpContext context, bool addPleaseSelect, string pleaseSelectCaption = "")
        {
            List<SystemYear> yearList = new List<SystemYear>();
            // Entries are copied into a new list, so the placeholder insert below leaves the
            // cached collection unchanged.
            foreach (SystemYear item in SystemCache.GetAcademicYearValues())
            {
                yearList.Add(item);
            }
            if (addPleaseSelect)
            {
                // The placeholder (ID -1, with captions from pleaseSelectCaption) is inserted at
                // the top only if no year already has ID -1, so it is never duplicated.
                SystemYear found = yearList.Find(x => x.ID == -1);
                if (found == null)
                {
                    yearList.Insert(0, new SystemYear { ID = -1, YearValue = pleaseSelectCaption, YearName = pleaseSelectCaption, IsCurrent = false });
                }
            }
            return yearList;
        }

        public static bool IsStaffAssignedToGroup(HttpContext context, int groupID, int staffID)
        {
            bool isAssigned = false;
            // Returns true on the first cached group whose GroupID equals groupID; an empty group
            // list gives false. The groups come from DataCache for this context.
            List<TeachingGroupDTO> groupsList = DataCache.Groups.GetAllMyGroups(context);
            foreach (TeachingGroupDTO dto in groupsList)
            {
                if (dto.GroupID == groupID)
                {
                    isAssigned = true;
                    break;
                }
            }
            return isAssigned;
        }

        /// <summary>
        /// Loads the course's groups, then looks for any one of them among the user's cached
        /// groups. For example, course groups {5, 7} and cached groups {7, 9} return true at 7. The
        /// flag check after the inner loop ends the outer loop too.
        /// </summary>
        public static bool IsStaffAssignedToCourse(HttpContext context, int courseID, int staffID)
        {
            bool isAssigned = false;
            List<TeachingGroupDTO> Groups = DataCache.Groups.GetAllMyGroups(context);
            List<TeachingGroupDTO> groupsToCheck = LoadGroupsForCourse(context, courseID);
            foreach (TeachingGroupDTO dto in groupsToCheck)
            {
                int groupID = dto.GroupID;
                foreach (TeachingGroupDTO teachingGroupDTO in Groups)
                {
                    if (teachingGroupDTO.GroupID == groupID)
                    {
                        isAssigned = true;
                        break;
                    }
                }
                if (isAssigned)
                {
                    break;
                }
            }
            return isAssigned;
        }

        public static List<GroupingDataViewModel> RetrieveHeadlineStatsGroupingData(HttpContext context, ReportingMGR mgrReporting, string groupType, bool addPleaseSelect = true)
        {
            List<GroupingDataViewModel> groupingList = new List<GroupingDataViewModel>();
            // The placeholder is added before loading, so on failure the list holds -1 followed by
            // the -2 error entry.
            if (addPleaseSelect)
            {
                // The placeholder's FieldName repeats its caption, so a selected placeholder still
                // carries a non-empty field name.
                GroupingDataViewModel pleaseSelect = new GroupingDataViewModel();
                pleaseSelect.ID = -1;
                pleaseSelect.DisplayName = "No Grouping Chosen, Please Select...";
                pleaseSelect.FieldName = "No Grouping Chosen, Please Select...";
                groupingList.Add(pleaseSelect);
            }
            TCDataSet tmpData = mgrReporting.LoadHeadlineStatsGroupingsData(groupType);
            if (tmpData.Success)
            {
                // IDs here are running positions, not database keys. cnt advances only for rows
                // with a non-null Value, so rows a, null, b get IDs 1 and 2.
                int cnt = 0;
                foreach (DataRow r in tmpData.Tables[0].Rows)
                {
                    // Rows with a null Value are skipped; FieldName takes Value and DisplayName
                    // takes Description.
                    if (!Convert.IsDBNull(r["Value"]))
                    {
                        cnt++;
                        GroupingDataViewModel grouping = new GroupingDataViewModel();
                        grouping.ID = cnt;
                        grouping.DisplayName = Convert.ToString(r["Description"]);
                        grouping.FieldName = Convert.ToString(r["Value"]);
                        grouping.IsUserDefinedField = false;
                        groupingList.Add(grouping);
                    }
                }
            }
            else
            {
                // The error entry has ID -2 and FriendlyMsg as its text; its FieldName is left
                // unset.
                GroupingDataViewModel errHolder = new GroupingDataViewModel();
                errHolder.ID = -2;
                errHolder.DisplayName = tmpData.FriendlyMsg;
                groupingList.Add(errHolder);
            }
            return groupingList;
        }

        public static List<GroupingDataViewModel> RetrieveGroupedGroupingData(HttpContext context, ReportingMGR mgrReporting, bool addPleaseSelect = true)
        {
            List<GroupingDataViewModel> groupingList = new List<GroupingDataViewModel>();
            if (addPleaseSelect)
            {
                GroupingDataViewModel pleaseSelect = new GroupingDataViewModel();
                pleaseSelect.ID = -1;
                pleaseSelect.DisplayName = "Please Select...";
                pleaseSelect.FieldName = "Please Select...";
                groupingList.Add(pleaseSelect);
            }
            TCDataSet tmpData = mgrReporting.LoadGroupedReportingGroupingsData();
            if (tmpData.Success)
            {
                foreach (DataRow r in tmpData.Tables[0].Rows)
                {
                    if (!Convert.IsDBNull(r["FieldName"]))
                    {
                        GroupingDataViewModel grouping = new GroupingDataViewModel();
                        // ID comes from the row, and UserDefinedField is converted to bool; rows
                        // with a null FieldName are skipped before these conversions.
                        grouping.ID = Convert.ToInt32(r["ID"]);
                        grouping.DisplayName = Convert.ToString(r["DisplayName"]);
                        grouping.FieldName = Convert.ToString(r["FieldName"]);
                        grouping.IsUserDefinedField = Convert.ToBoolean(r["UserDefinedField"]);
                        groupingList.Add(grouping);
                    }
                }
            }
            else
            {
                GroupingDataViewModel errHolder = new GroupingDataViewModel();
                errHolder.ID = -2;
                errHolder.DisplayName = tmpData.FriendlyMsg;
                groupingList.Add(errHolder);
            }
            return groupingList;
        }

        public static List<GroupedFilterDataViewModel> RetrieveGroupedFilterItems(HttpContext context, ReportingMGR mgrReporting, int filterID)
        {
            List<GroupedFilterDataViewModel> filterDataList = new List<GroupedFilterDataViewModel>();
            // There is no placeholder here: one entry is added per row with a non-null Expression,
            // using the row's ID.
            TCDataSet tmpData = mgrReporting.LoadGroupedReportingFilterItems(filterID);
            if (tmpData.Success)
            {
                foreach (DataRow r in tmpData.Tables[0].Rows)
                {
                    if (!Convert.IsDBNull(r["Expression"]))
                    {
                        GroupedFilterDataViewModel item = new GroupedFilterDataViewModel();
                        item.ID = Convert.ToInt32(r["ID"]);
                        item.DisplayName = Convert.ToString(r["Expression"]);
                        filterDataList.Add(item);
                    }
                }
            }
            else
            {
                GroupedFilterDataViewModel errHolder = new GroupedFilterDataViewModel();
                errHolder.ID = -2;
                errHolder.DisplayName = tmpData.FriendlyMsg;
                filterDataList.Add(errHolder);
            }
            return filterDataList;
        }

        public static List<GroupedFilterDataViewModel> RetrieveGroupedFilterData(HttpContext context, ReportingMGR mgrReporting, bool addPleaseSelect = true)
        {
            List<GroupedFilterDataViewModel> filterDataList = new List<GroupedFilterDataViewModel>();
            if (addPleaseSelect)
            {
                GroupedFilterDataViewModel pleaseSelect = new GroupedFilterDataViewModel();
                pleaseSelect.ID = -1;
                pleaseSelect.DisplayName = "No Filter Chosen, Please Select...";
                filterDataList.Add(pleaseSelect);
            }
            TCDataSet tmpData = mgrReporting.LoadGroupedReportingFilterData();
            if (tmpData.Success)
            {
                foreach (DataRow r in tmpData.Tables[0].Rows)
                {
                    // Rows with a null Name are skipped; DisplayName comes from Name and ID from
                    // the row.
                    if (!Convert.IsDBNull(r["Name"]))
                    {
                        GroupedFilterDataViewModel filter = new GroupedFilterDataViewModel();
                        filter.ID = Convert.ToInt32(r["ID"]);
                        filter.DisplayName = Convert.ToString(r["Name"]);
                        filterDataList.Add(filter);
                    }
                }
            }
            else
            {
                GroupedFilterDataViewModel errHolder = new GroupedFilterDataViewModel();
                errHolder.ID = -2;
                errHolder.DisplayName = tmpData.FriendlyMsg;
                filterDataList.Add(errHolder);
            }
            return filterDataList;
        }

        public static List<StudentGradeViewModel> RetrieveEffortGrades(HttpContext context, GradesMGR mgr, bool addBlank = true)
        {
            List<StudentGradeViewModel> effortGradeList = new List<StudentGradeViewModel>();
            GradeListDTO dtoList = mgr.LoadEffortGrades();
            if (dtoList.Success)
            {
                // The blank grade (ID -999, 0 points) is added only when loading succeeds, so a
                // failed load returns an empty list.
                if (addBlank)
                {
                    StudentGradeViewModel blankGrade = new StudentGradeViewModel();
                    blankGrade.GradeID = -999;
                    blankGrade.GradeName = "";
                    blankGrade.DisplayGradeName = "";
                    blankGrade.Points = 0;
                    blankGrade.L2Points = "";
                    effortGradeList.Add(blankGrade);
                }
                foreach (GradeDTO dto in dtoList.DTOlist)
                {
                    StudentGradeViewModel effortGrade = new StudentGradeViewModel();
                    effortGrade.GradeID = dto.ID;
                    effortGrade.GradeName = dto.Grade;
                    effortGrade.DisplayGradeName = dto.Grade;
                    // Every real effort grade gets Points 1, while the blank one has 0.
                    effortGrade.Points = 1;
                    effortGrade.L2Points = "";
                    effortGradeList.Add(effortGrade);
                }
            }
            else
            {
                // Failure is traced as a non-error instead of adding a -2 error entry, unlike the
                // reporting lists.
                TraceHelper.TraceNonError(context, "RetrieveEffortGrades", "Error Loading EffortGrades (" + dtoList.FriendlyMsg + " " + dtoList.ErrMsg + ")");
            }
            return effortGradeList;
        }

        public static List<GroupedFilterDataViewModel> RetrieveEnglishMathsFilters(HttpContext context, bool addPleaseSelect = true)
        {
            // This is a fixed list not read from the database: an optional -1 placeholder, then 1
            // English and 2 Maths.
            List<GroupedFilterDataViewModel> filterDataList = new List<GroupedFilterDataViewModel>();
            if (addPleaseSelect)
            {
                GroupedFilterDataViewModel pleaseSelect = new GroupedFilterDataViewModel();
                pleaseSelect.ID = -1;
                pleaseSelect.DisplayName = "No Filter Chosen, Please Select...";
                filterDataList.Add(pleaseSelect);
            }
            GroupedFilterDataViewModel filter1 = new GroupedFilterDataViewModel();
            filter1.ID = 1;
            filter1.DisplayName = "English";
            filterDataList.Add(filter1);
            GroupedFilterDataViewModel filter2 = new GroupedFilterDataViewModel();
            filter2.ID = 2;
            filter2.DisplayName = "Maths";
            filterDataList.Add(filter2);
            return filterDataList;
        }

        public static List<GroupedFilterDataViewModel> RetrieveDeltaScoresStudentsFilterData(HttpContext context, bool addPleaseSelect = true)
        {
            // This is a fixed list: an optional -1 placeholder, then 1 All Students, 2 students in
            // My Groups and 3 students in My WatchList.
            List<GroupedFilterDataViewModel> studentsList = new List<GroupedFilterDataViewModel>();
            if (addPleaseSelect)
            {
                GroupedFilterDataViewModel pleaseSelect = new GroupedFilterDataViewModel();
                pleaseSelect.ID = -1;
                pleaseSelect.DisplayName = "Please Select...";
                studentsList.Add(pleaseSelect);
            }
            GroupedFilterDataViewModel filter1 = new GroupedFilterDataViewModel();
            filter1.ID = 1;
            filter1.DisplayName = "All Students";
            studentsList.Add(filter1);
            GroupedFilterDataViewModel filter2 = new GroupedFilterDataViewModel();
            filter2.ID = 2;
            filter2.DisplayName = "Students in 'My Groups'";
            studentsList.Add(filter2);
            GroupedFilterDataViewModel filter3 = new GroupedFilterDataViewModel();
            filter3.ID = 3;
            filter3.DisplayName = "Students in 'My WatchList'";
            studentsList.Add(filter3);
            return studentsList;
        }

        public static SkillsPeriodsListDTO RetrieveSkillsPeriods(HttpContext context, string selectedYear)
        {
            SkillsPeriodsListDTO SectionsDTO;
            // One session entry is kept per year, keyed SESSION_SKILLS_PERIODS_ plus the year, so
            // years are cached independently.
            string AppItemName = "SESSION_SKILLS_PERIODS_" + selectedYear;
            object objectAppItem = context.Session[AppItemName];
            // A null session entry means the year has not been loaded yet or has been cleared.
            if (objectAppItem == null)
            {
                SectionsDTO = new SkillsQuestionsMGR(SessionHelper.GetSessionParams(context, TimeoutTypes.TimeoutDataLoad)).LoadSkillsPeriods(selectedYear);
                // The loaded result is stored whatever its Success value and is reused until
                // ClearSkillsPeriods removes it.
                context.Session[AppItemName] = SectionsDTO;
            }
            else
            {
                // The cast assumes only a SkillsPeriodsListDTO is stored under this key.
                SectionsDTO = (SkillsPeriodsListDTO)objectAppItem;
            }
            return SectionsDTO;
        }

        public static void ClearSkillsPeriods(HttpContext context, string selectedYear)
        {
            string AppItemName = "SESSION_SKILLS_PERIODS_" + selectedYear;
            // Setting the key to null makes the next RetrieveSkillsPeriods call for that year
            // reload from SkillsQuestionsMGR.
            context.Session[AppItemName] = null;
        }

        public static void StoreMarkbookStructureLevels(HttpContext context, MarkBookMaintElementTypeListDTO dtoList)
        {
            // Application state is shared by every user, so this replaces the element types for
            // all sessions. RetrieveMarkbookStructureLevels then returns this object as given,
            // without adding its placeholder.
            context.Application["MARKBOOKMAINT_ELEMENTTYPE_DATA"] = dtoList;
        }

        public static MarkBookMaintElementTypeListDTO RetrieveMarkbookStructureLevels(HttpContext context)
        {
            // The result starts as an unsuccessful empty result and is replaced by either the
            // cached object or the loaded one.
            MarkBookMaintElementTypeListDTO dtoList = new MarkBookMaintElementTypeListDTO();
            dtoList.Success = false;
            object result = context.Application["MARKBOOKMAINT_ELEMENTTYPE_DATA"];
            // On a miss the types are loaded, a placeholder with ID 0 is put first, and the list
            // is cached only on success. A failed load is returned uncached, so the next call
            // tries again.
            if (result == null)
            {
                MarkBookMaintMGR mgr = new MarkBookMaintMGR(SessionHelper.GetSessionParams(context, TimeoutTypes.TimeoutDataLoad));
                dtoList = mgr.LoadTypeData();
                if (dtoList.Success)
                {
                    MarkbookMaintElementTypeDTO dtoEmpty = new MarkbookMaintElementTypeDTO();
                    dtoEmpty.ID = 0;
                    dtoEmpty.Description = "Select Element Type...";
                    dtoEmpty.AltName = "Select Element Type...";
                    dtoList.DTOlist.Insert(0, dtoEmpty);
                    dtoList.Success = true;
                    context.Application["MARKBOOKMAINT_ELEMENTTYPE_DATA"] = dtoList;
                }
            }
            else
            {
                // A cached object is cast back directly; anything else stored under this key would
                // make the cast throw InvalidCastException.
                dtoList = (MarkBookMaintElementTypeListDTO)result;
            }
            return dtoList;
        }

        public static string ConvertToBase64(byte[] imageData)
        {
            // Null or empty input returns null rather than an empty Base64 string.
            if (imageData == null || imageData.Length == 0)
            {
                return null;
            }
            return Convert.ToBase64String(imageData);
        }

        public static string GetDatabaseTimezone(HttpContext context)
        {
            // Asks SystemMGR for the database's timezone on each call; nothing is cached.
            SystemMGR mgr = new SystemMGR(SessionHelper.GetSessionParams(context, TimeoutTypes.TimeoutDataLoad));
            return mgr.GetDatabaseTimezone();
        }
    }
}
