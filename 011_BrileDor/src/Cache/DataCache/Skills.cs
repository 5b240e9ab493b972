/*
 * Settings and visibility rules for skills views. The period helpers take HttpContext.Current and
 * the selected year from SystemCache, fetch that year's periods through
 * DataHelper.RetrieveSkillsPeriods, and look each period up by sequence. The user's role comes
 * from ScriptCache, and it decides both who may edit answers and which buttons, titles and period
 * columns are hidden. SkillsColumnClass builds on IsSkillPeriodHidden to number only the visible
 * period columns.
 */
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Web;
using System.Web.Caching;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Cache.DataCache
{
    public class Skills
    {
        /// <summary>
        /// True when the WebPlusSkillsDisplay setting matches "SHOW" according to
        /// SystemSettingsHelper.IsSettingValue.
        /// </summary>
        public static bool IsSkillsAllowed()
        {
            return SystemSettingsHelper.IsSettingValue(SystemSettingsHelper.SystemSettingName.WebPlusSkillsDisplay.ToString(), "SHOW");
        }

        /// <summary>
        /// Starts from the built-in label "Answer Your Questions", which SettingValue or else
        /// DefaultValue of WebPlusSkillsStudentQandAButton replaces when either is non-empty.
        /// </summary>
        public static string SkillsStudentQandAButtonLabel()
        {
            string retStudentQandA = "Answer Your Questions";
            SystemFlagDTO getData = SystemSettingsHelper.GetSystemValueByName("WebPlusSkillsStudentQandAButton");
            if (getData != null)
            {
                if (!String.IsNullOrEmpty(getData.SettingValue))
                {
                    retStudentQandA = getData.SettingValue;
                }
                else if (!String.IsNullOrEmpty(getData.DefaultValue))
                {
                    retStudentQandA = getData.DefaultValue;
                }
            }
            return retStudentQandA;
        }

        /// <summary>
        /// Students are read-only when only STAFF may record answers, and everyone else is
        /// read-only when only STUDENT may. BOTH, or any other value, leaves answers editable for
        /// all.
        /// </summary>
        public static bool IsSkillsQuestionsReadonly(HttpContext context)
        {
            bool retVal = false;
            string whoCanRecord = SkillsWhoCanRecordAnswers();
            if (ScriptCache.IsStudent(context))
            {
                if (whoCanRecord == "STAFF")
                {
                    retVal = true;
                }
            }
            else
            {
                if (whoCanRecord == "STUDENT")
                {
                    retVal = true;
                }
            }
            return retVal;
        }

        /// <summary>
        /// An empty or missing setting becomes "BOTH", and the result is upper-cased so that a
        /// stored "staff" still matches "STAFF" in IsSkillsQuestionsReadonly.
        /// </summary>
        public static string SkillsWhoCanRecordAnswers()
        {
            string retWhoCanRecord = "";
            SystemFlagDTO getData = SystemSettingsHelper.GetSystemValueByName("WebPlusSkillsWhoCanRecordAnswers");
            if (getData != null)
            {
                if (!String.IsNullOrEmpty(getData.SettingValue))
                {
                    retWhoCanRecord = getData.SettingValue;
                }
                else if (!String.IsNullOrEmpty(getData.DefaultValue))
                {
                    retWhoCanRecord = getData.DefaultValue;
                }
            }
            if (String.IsNullOrEmpty(retWhoCanRecord))
            {
                retWhoCanRecord = "BOTH";
            }

            return retWhoCanRecord.ToUpper();
        }

        /// <summary>
        /// Returns an empty string for a hidden period or a failed retrieval. Otherwise the class
        /// comes from the period's position among visible periods. For example, if periods 1 and 3
        /// are visible and 2 is hidden, period 3 counts 1 plus one visible earlier period, giving 2
        /// and the even class.
        /// </summary>
        public static string SkillsColumnClass(int periodSeq)
        {
            string colClass = "";

            HttpContext context = HttpContext.Current;
            string selectedYearID = SystemCache.GetSelectedYear();
            SkillsPeriodsListDTO allPeriods = DataHelper.RetrieveSkillsPeriods(context, selectedYearID);
            if (allPeriods.Success)
            {
                if (!IsSkillPeriodHidden(periodSeq))
                {
                    // Get current number of displayed period columns.
                    int currentPeriodCols = 1; // start with 1
                    // Each IsSkillPeriodHidden call fetches the periods again, so this loop
                    // fetches once for every earlier sequence.
                    for (int skillSeq = 1; skillSeq < periodSeq; skillSeq++)
                    {
                        if (!IsSkillPeriodHidden(skillSeq))
                        {
                            currentPeriodCols += 1;
                        }
                    }

                    // Only the positions 1, 3, 5, 7 and 9 get the odd class; every other count
                    // gets the even class.
                    if ((currentPeriodCols == 1) || (currentPeriodCols == 3) || (currentPeriodCols == 5) || (currentPeriodCols == 7) || (currentPeriodCols == 9))
                    {
                        colClass = "grid-column-Skills-odd";
                    }
                    else
                    {
                        colClass = "grid-column-Skills-even";
                    }
                }
            }

            return colClass;
        }

        /// <summary>
        /// For sequence 2 the result is "Show or Hide ‘Period 2’ Columns".
        /// </summary>
        public static string SkillsPeriodButtonTitle(int periodSeq)
        {
            string retVal = "Period " + periodSeq.ToString();
            return "Show or Hide ‘[PERIOD]’ Columns".Replace("[PERIOD]", retVal);
        }

        /// <summary>
        /// Returns the period's FullDisplayDescription, or an empty string when the retrieval fails
        /// or no period has that sequence.
        /// </summary>
        public static string SkillsPeriodTitle(int periodSeq)
        {
            string retVal = "";

            HttpContext context = HttpContext.Current;
            string selectedYearID = SystemCache.GetSelectedYear();
            SkillsPeriodsListDTO allPeriods = DataHelper.RetrieveSkillsPeriods(context, selectedYearID);
            if (allPeriods.Success)
            {
                SkillsPeriodDTO setPeriod = allPeriods.GetPeriodBySeq(periodSeq);
                if (setPeriod != null)
                {
                    retVal = setPeriod.FullDisplayDescription;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Defaults to hidden. A period is hidden when missing, when its description is blank or
        /// when either date is unset. In student mode it is shown only if IsEditable. For others it
        /// is shown only while today's date falls within the start and end dates inclusive,
        /// comparing dates without times, so the end date itself still shows.
        /// </summary>
        public static bool IsSkillPeriodHidden(int periodSeq)
        {
            bool retVal = true;
            HttpContext context = HttpContext.Current;
            string selectedYearID = SystemCache.GetSelectedYear();
            bool isStudentMode = ScriptCache.IsStudent(context);
            SkillsPeriodsListDTO allPeriods = DataHelper.RetrieveSkillsPeriods(context, selectedYearID);
            if (allPeriods.Success)
            {
                SkillsPeriodDTO setPeriod = allPeriods.GetPeriodBySeq(periodSeq);
                if (setPeriod != null)
                {
                    if (!String.IsNullOrEmpty(setPeriod.SkillsPeriodDescription))
                    {
                        if ((setPeriod.StartDate.HasValue) && (setPeriod.EndDate.HasValue))
                        {
                            if (isStudentMode)
                            {
                                if (setPeriod.IsEditable)
                                {
                                    retVal = false;
                                }
                                else
                                {
                                    retVal = true;
                                }
                            }
                            else
                            {
                                DateTime startDate = setPeriod.StartDate.Value;
                                DateTime endDate = setPeriod.EndDate.Value;
                                DateTime now = DateTime.Now;
                                if ((now.Date >= startDate.Date) && (now.Date <= endDate.Date))
                                {
                                    retVal = false;
                                }
                            }
                        }
                        else
                        {
                            retVal = true;
                        }
                    }
                    else
                    {
                        retVal = true;
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// A period counts as used when it exists and has a non-empty description; its dates and
        /// editability are not checked.
        /// </summary>
        public static bool IsSkillPeriodUsed(int periodSeq)
        {
            bool retVal = false;
            HttpContext context = HttpContext.Current;
            string selectedYearID = SystemCache.GetSelectedYear();
            SkillsPeriodsListDTO allPeriods = DataHelper.RetrieveSkillsPeriods(context, selectedYearID);
            if (allPeriods.Success)
            {
                SkillsPeriodDTO setPeriod = allPeriods.GetPeriodBySeq(periodSeq);
                if (setPeriod != null)
                {
                    if (!String.IsNullOrEmpty(setPeriod.SkillsPeriodDescription))
                    {
                        retVal = true;
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// True only for a user who is not in student mode and is an admin.
        /// </summary>
        public static bool IsSkillsCourseButtonAllowed(HttpContext context)
        {
            bool retVal = false;

            bool isStudentMode = ScriptCache.IsStudent(context);
            bool isAdmin = ScriptCache.IsAdmin(context);
            if (isStudentMode)
            {
                retVal = false;
            }
            else
            {
                if (isAdmin)
                {
                    retVal = true;
                }
                else
                {
                    retVal = false;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Period buttons are hidden for students and shown for everyone else.
        /// </summary>
        public static bool IsSkillPeriodButtonsHidden()
        {
            bool retVal = false;

            HttpContext context = HttpContext.Current;
            bool isStudentMode = ScriptCache.IsStudent(context);
            if (isStudentMode)
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Course questions are hidden for students and shown for everyone else.
        /// </summary>
        public static bool IsSkillCourseQuestionsHidden()
        {
            bool retVal = false;

            HttpContext context = HttpContext.Current;
            bool isStudentMode = ScriptCache.IsStudent(context);
            if (isStudentMode)
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// The reverse of the two methods above: the course title is hidden unless the user is in
        /// student mode.
        /// </summary>
        public static bool IsSkillCourseTitleHidden()
        {
            bool retVal = true;

            HttpContext context = HttpContext.Current;
            bool isStudentMode = ScriptCache.IsStudent(context);
            if (isStudentMode)
            {
                retVal = false;
            }

            return retVal;
        }

    }
}
