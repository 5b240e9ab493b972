/*
 * View models for markbook statistics: student counts by completion status, per-enrolment progress
 * figures, and a summary row that fills itself from a System.Data.DataRow. The summary model has
 * two entry points, CopyValues_Enrolment for enrolment-level rows and CopyValues_Group for
 * group-level rows. Each sets ID and CountEnrols, copies its own columns, then calls the private
 * CopyValues_Common for year, level counts, percentages and group and course details. Both entry
 * points catch every exception, so a caller learns of failure only through IsSuccess, ErrorMsg and
 * FriendlyMsg, never through a thrown error.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Web;

namespace BrileDor.Models
{
    /// <summary>
    /// Public fields, not properties, in three sets of status counts marked by the suffixes Tot, IY
    /// and F; only the IY and F sets have a NoData count.
    /// </summary>
    public class InYearCountsViewModel : BaseViewModel
    {
        public Int32 StudentContinuingCountTot;
        public Int32 StudentCompletedCountTot;
        public Int32 StudentWithdrawnCountTot;
        public Int32 StudentTempWithdrawnCountTot;
        public Int32 StudentTransferredCountTot;

        public Int32 StudentContinuingCountIY;
        public Int32 StudentCompletedCountIY;
        public Int32 StudentWithdrawnCountIY;
        public Int32 StudentTempWithdrawnCountIY;
        public Int32 StudentTransferredCountIY;
        public Int32 StudentNoDataCountIY;

        public Int32 StudentContinuingCountF;
        public Int32 StudentCompletedCountF;
        public Int32 StudentWithdrawnCountF;
        public Int32 StudentTempWithdrawnCountF;
        public Int32 StudentTransferredCountF;
        public Int32 StudentNoDataCountF;
        /// <summary>
        /// Starts as an empty string rather than null, so it can be compared or shown without a
        /// null check.
        /// </summary>
        public String VAorEM = "";
    }

    public class MarkbookStatsGroupEnrolmentViewModel
    {
        /// <summary>
        /// Sets the text properties to "" and the numbers to zero, so a new instance holds no null
        /// property text; the Sum, CountOfAvailable and Progress fields keep their defaults, zero
        /// for the ints and null for the Progress strings.
        /// </summary>
        public MarkbookStatsGroupEnrolmentViewModel()
        {
            ID = 0;
            StudentRef = "";
            GroupCode = "";
            GroupTitle = "";
            EnrolmentName = "";
            UnitValue = 0;
            AssessmentValue = 0;
            CriteriaValue = 0;
            Year = "";
        }

        public int ID { get; set; }
        public string StudentRef { get; set; }
        public string GroupCode { get; set; }
        public string GroupTitle { get; set; }
        public string EnrolmentName { get; set; }
        public decimal UnitValue { get; set; }
        public decimal AssessmentValue { get; set; }
        public decimal CriteriaValue { get; set; }
        public string Year { get; set; }
        /// <summary>
        /// Each of the unit, assessment and criteria levels has a completed count, an available
        /// count and a Progress string, all as plain fields.
        /// </summary>
        public int UnitSumComplete;
        public int UnitCountOfAvailable;
        public string UnitProgress;
        public int AssessmentSumComplete;
        public int AssessmentCountOfAvailable;
        public string AssessmentProgress;

        public int CriteriaSumComplete;
        public int CriteriaCountOfAvailable;
        public string CriteriaProgress;

    }


    public class MarkbookStatsSummaryViewModel : BaseViewModel
    {
        /// <summary>
        /// Empties the text fields up front because the copy methods assign a column only when it
        /// is not DBNull, so a null column leaves "" in place. AcademicYearID and
        /// CompletionDescription are not set here and stay null when their column is DBNull.
        /// </summary>
        public MarkbookStatsSummaryViewModel()
        {
            ID = 0;
            GroupCode = "";
            GroupTitle = "";
            StudentRef = "";
            Surname = "";
            Forenames = "";
            CourseCode = "";
            CourseTitle = "";
            CollegeStructure = "";
            LearnAimGLH = "";
        }

        public string AcademicYearID { get; set; }
        public int ID { get; set; }
        public int ParentID { get; set; }

        public string GroupCode { get; set; }
        public string GroupTitle { get; set; }

        public string CourseCode { get; set; }
        public string CourseTitle { get; set; }

        public string CollegeStructure { get; set; }

        public string LearnAimGLH { get; set; }

        public string StudentRef { get; set; }

        public string Surname { get; set; }

        public string Forenames { get; set; }

        public string CompletionDescription { get; set; }

        public int CountEnrols { get; set; }

        public int CompletionID { get; set; }
        
        public int Lvl1_SumSizePerEnrol { get; set; }

        public int Lvl1_Allocated { get; set; }

        public int Lvl1_Complete { get; set; }

        public Decimal Lvl1_CompletePercent { get; set; }

        public int Lvl1_Late { get; set; }

        public int Lvl1_MissingExpDate { get; set; }

        public int Lvl1_Due { get; set; }

        public int Lvl2_Allocated { get; set; }

        public int Lvl2_Complete { get; set; }

        public Decimal Lvl2_CompletePercent { get; set; }

        public int Lvl2_Late { get; set; }

        public int Lvl2_MissingExpDate { get; set; }

        public int Lvl2_Due { get; set; }

        public int Lvl3_Allocated { get; set; }

        public int Lvl3_Complete { get; set; }

        public Decimal Lvl3_CompletePercent { get; set; }


        /// <summary>
        /// Fills the model from an enrolment-level row. The row must contain every column named
        /// here and in CopyValues_Common; a missing column makes the DataRow indexer throw, and the
        /// catch below turns that into IsSuccess = false.
        /// </summary>
        public void CopyValues_Enrolment(System.Data.DataRow row)
        {
            try
            {
                // The key is converted without a DBNull check, so a null OGP_EnrolmentID throws
                // and the call reports failure.
                ID = Convert.ToInt32( row["OGP_EnrolmentID"]);
                // Enrolment rows carry no enrolment count, so the count is reset to zero.
                CountEnrols = 0;

                // StudentRef is not cleared first, so a DBNull value keeps whatever it held
                // before, "" on a new instance.
                if (!Convert.IsDBNull(row["StudentRef"]))
                {
                    StudentRef = Convert.ToString(row["StudentRef"]);
                }

                // Surname and Forenames are cleared before the check, so reusing an instance for
                // another row does not carry old names over when the new row has DBNull.
                Surname = "";
                if (!Convert.IsDBNull(row["Surname"]))
                {
                    Surname = Convert.ToString(row["Surname"]);
                }

                Forenames = "";
                if (!Convert.IsDBNull(row["Forenames"]))
                {
                    Forenames = Convert.ToString(row["Forenames"]);
                }

                // When OverallCompletionID is DBNull, CompletionID keeps its prior value, zero on
                // a new instance.
                if (!Convert.IsDBNull(row["OverallCompletionID"]))
                {
                    CompletionID = Convert.ToInt32(row["OverallCompletionID"]);
                }

                if (!Convert.IsDBNull(row["CompletionDescription"]))
                {
                    CompletionDescription = Convert.ToString(row["CompletionDescription"]);
                }

                // Shared columns are copied last; if that step throws, the fields assigned above
                // keep their new values even though IsSuccess becomes false.
                CopyValues_Common(row);

                // Reached only when every lookup and conversion, including those in
                // CopyValues_Common, succeeded.
                IsSuccess = true;
            }
            catch (Exception ex)
            {
                // The exception is swallowed here: its message goes to ErrorMsg and a fixed text
                // goes to FriendlyMsg.
                IsSuccess = false;
                ErrorMsg = ex.Message;
                FriendlyMsg = "Error from MarkbookStatsSummaryViewModel.CopyValuesEnrolment()";
            }
        }

        /// <summary>
        /// Fills the model from a group-level row: ID comes from OGP_GroupID and CountEnrols from
        /// the row, while the student name and completion fields are left untouched.
        /// </summary>
        public void CopyValues_Group(System.Data.DataRow row)
        {
            try
            {

                // As on the enrolment path, a DBNull group key throws and the call reports
                // failure.
                ID = Convert.ToInt32(row["OGP_GroupID"]);

                // Reset before the check so a DBNull count reads as zero rather than a value left
                // from an earlier row.
                CountEnrols = 0;
                if (!Convert.IsDBNull(row["CountEnrols"]))
                {
                    CountEnrols = Convert.ToInt32(row["CountEnrols"]);
                }

                CopyValues_Common(row);

                IsSuccess = true;
            }
            catch (Exception ex)
            {
                IsSuccess = false;
                ErrorMsg = ex.Message;
                FriendlyMsg = "Error from MarkbookStatsSummaryViewModel.CopyValuesEnrolment()";
            }
        }


        /// <summary>
        /// Copies the columns both row kinds share. Each assignment is guarded by a DBNull check,
        /// so a null column leaves the field as it was: zero for the counts, "" for the text set by
        /// the constructor, null for AcademicYearID.
        /// </summary>
        private void CopyValues_Common(System.Data.DataRow row)
        {
            if (!Convert.IsDBNull(row["AcademicYearID"]))
            {
                AcademicYearID = Convert.ToString(row["AcademicYearID"]);
            }

            if (!Convert.IsDBNull(row["LAim_GLH"]))
            {
                LearnAimGLH = Convert.ToString(row["LAim_GLH"]);
            }

            // Only level 1 has a sum-size-per-enrolment figure; levels 2 and 3 have no such
            // column.
            if (!Convert.IsDBNull(row["Allocated_Level1_SumSizePerEnrol"]))
            {
                Lvl1_SumSizePerEnrol = Convert.ToInt32(row["Allocated_Level1_SumSizePerEnrol"]);
            }

            if (!Convert.IsDBNull(row["Allocated_Level1"]))
            {
                Lvl1_Allocated = Convert.ToInt32(row["Allocated_Level1"]);
            }

            if (!Convert.IsDBNull(row["Allocated_Level2"]))
            {
                Lvl2_Allocated = Convert.ToInt32(row["Allocated_Level2"]);
            }

            if (!Convert.IsDBNull(row["Allocated_Level3"]))
            {
                Lvl3_Allocated = Convert.ToInt32(row["Allocated_Level3"]);
            }


            if (!Convert.IsDBNull(row["Complete_Level1"]))
            {
                Lvl1_Complete = Convert.ToInt32(row["Complete_Level1"]);
            }

            if (!Convert.IsDBNull(row["Complete_Level2"]))
            {
                Lvl2_Complete = Convert.ToInt32(row["Complete_Level2"]);
            }

            if (!Convert.IsDBNull(row["Complete_Level3"]))
            {
                Lvl3_Complete = Convert.ToInt32(row["Complete_Level3"]);
            }


            // For a numeric column, Convert.ToInt32 rounds a fractional percentage to a whole
            // number, halves to even, before it reaches the Decimal property: 62.5 becomes 62 and
            // 63.5 becomes 64.
            if (!Convert.IsDBNull(row["Complete_Level1_Percent"]))
            {
                Lvl1_CompletePercent = Convert.ToInt32(row["Complete_Level1_Percent"]);
            }

            if (!Convert.IsDBNull(row["Complete_Level2_Percent"]))
            {
                Lvl2_CompletePercent = Convert.ToInt32(row["Complete_Level2_Percent"]);
            }

            if (!Convert.IsDBNull(row["Complete_Level3_Percent"]))
            {
                Lvl3_CompletePercent = Convert.ToInt32(row["Complete_Level3_Percent"]);
            }


            // Late, missing expected date and due counts exist only for levels 1 and 2; level 3
            // has allocated, complete and percent only.
            if (!Convert.IsDBNull(row["Late_Level1"]))
            {
                Lvl1_Late = Convert.ToInt32(row["Late_Level1"]);
            }

            if (!Convert.IsDBNull(row["Late_Level2"]))
            {
                Lvl2_Late = Convert.ToInt32(row["Late_Level2"]);
            }

            if (!Convert.IsDBNull(row["MissingExpDate_Level1"]))
            {
                Lvl1_MissingExpDate = Convert.ToInt32(row["MissingExpDate_Level1"]);
            }

            if (!Convert.IsDBNull(row["MissingExpDate_Level2"]))
            {
                Lvl2_MissingExpDate = Convert.ToInt32(row["MissingExpDate_Level2"]);
            }


            if (!Convert.IsDBNull(row["Due_Level1"]))
            {
                Lvl1_Due = Convert.ToInt32(row["Due_Level1"]);
            }

            if (!Convert.IsDBNull(row["Due_Level2"]))
            {
                Lvl2_Due = Convert.ToInt32(row["Due_Level2"]);
            }


            // Group code and title are read from the OGP_ prefixed columns, which both row kinds
            // must supply.
            if (!Convert.IsDBNull(row["OGP_GroupCode"]))
            {
                GroupCode = Convert.ToString(row["OGP_GroupCode"]);
            }
            if (!Convert.IsDBNull(row["OGP_GroupTitle"]))
            {
                GroupTitle = Convert.ToString(row["OGP_GroupTitle"]);
            }

            if (!Convert.IsDBNull(row["CourseCode"]))
            {
                CourseCode = Convert.ToString(row["CourseCode"]);
            }
            if (!Convert.IsDBNull(row["CourseTitle"]))
            {
                CourseTitle = Convert.ToString(row["CourseTitle"]);
            }

            if (!Convert.IsDBNull(row["CollegeStructure"]))
            {
                CollegeStructure = Convert.ToString(row["CollegeStructure"]);
            }
        }
    }
}
