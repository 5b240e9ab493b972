/*
 * Copies one DataRow into the flat public fields of a StudentDTO, with a Copy routine for each
 * result-set shape (VA, EM, Skills and Delta rows). Most fields are first reset to -1, "" or null
 * and then overwritten only when their column is not DBNull. Columns read without a
 * Columns.Contains guard must exist, or the DataRow indexer throws. The Delta enrolment and
 * student routines map numbered Cat and Flag slots to columns through a SystemName taken from the
 * category and flag lists passed in. Indicator sort keys append 1000 minus a progress value,
 * zero-padded by PadLeadZero, and string properties format the dates.
 */
using System;
using System.Linq;
using System.Data.SqlClient;
using System.Data;


using TC.DAL.Extensions;


namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// Plain data holder whose members are all public fields, written straight into by the Copy
    /// methods. A field that a given Copy method does not assign keeps its earlier value, which on
    /// a new instance is null, 0, false or DateTime.MinValue. Refilling one instance from rows of
    /// different shapes therefore leaves untouched fields showing whatever an earlier copy put
    /// there.
    /// </summary>
    public class StudentDTO : BaseDTO
    {
        #region Functions

        /// <summary>
        /// Convenience overload. Passing -1 as the group lets the main overload take GroupID from a
        /// TeachingGroupID column when the row has one. Mode stays at "", so the non-ILP block is
        /// read in full.
        /// </summary>
        public void CopyDataRowVA(DataRow row, string academicYear = "")
        {
            // Delegates with groupID -1, so this overload and the four-argument one produce
            // identical results whenever the caller would otherwise have passed -1.
            this.CopyDataRowVA(row, -1, academicYear);
        }

        /// <summary>
        /// Reads one VA row. Most columns are read without a Columns.Contains check and must be
        /// present. Only IsStudentInSync, TeachingGroupID, CourseID, CollegeStructure, the two
        /// qualification-description columns and the two AboveBelowOnTargetIndicator columns are
        /// optional. With mode "ILP" the second block is skipped, so only the identity, group,
        /// course, aim and completion columns are needed, and the fields assigned in that block
        /// keep their earlier values.
        /// </summary>
        public void CopyDataRowVA(DataRow row, int groupID, string academicYear = "", string mode = "")
        {
            // Base of the indicator sort keys built at the end of the non-ILP block. Each key
            // appends 1000 minus a value from the row: InYearValueAdded 12.5 becomes 987.5 and
            // then "0987.5".
            const int MAX_GRADE_POINTS = 1000;

            // Taken from the parameter, not from the row. The short overload passes "" unless the
            // caller supplies a year.
            AcademicYear = academicYear;

            // -1 stands in for a missing integer key here and in every other Copy method, because
            // these int fields cannot hold null; 0 would look like an ordinary ID.
            ID = -1;
            // A database NULL arrives as DBNull.Value, and Convert.ToInt32 on DBNull throws
            // InvalidCastException. That is why the numeric, date and boolean conversions in this
            // file sit behind an IsDBNull test.
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            // EnrolmentID is read unguarded here, so the VA result set must carry the column. The
            // EM copies check for it first.
            EnrolmentID = -1;
            if (!Convert.IsDBNull(row["EnrolmentID"]))
                EnrolmentID = Convert.ToInt32(row["EnrolmentID"]);

            // Starts at true, so a result set without IsStudentInSync, or with NULL in it, reports
            // the student as in sync rather than out of sync.
            IsStudentInSync = true;
            if (row.Table.Columns.Contains("IsStudentInSync"))
            {
                if (!Convert.IsDBNull(row["IsStudentInSync"]))
                    IsStudentInSync = Convert.ToBoolean(row["IsStudentInSync"]);
            }

            // A groupID from the caller wins; only the -1 sentinel lets the row fill it. For
            // example, groupID 42 keeps 42 whatever the row says. With -1 and TeachingGroupID 7
            // the result is 7. With -1 and no such column, or a NULL in it, GroupID stays -1.
            GroupID = groupID;
            if (groupID == -1)
            {
                // The column is optional, so the Contains test comes before the indexer, which
                // would otherwise throw ArgumentException for a missing column.
                if (row.Table.Columns.Contains("TeachingGroupID"))
                {
                    if (!Convert.IsDBNull(row["TeachingGroupID"]))
                        GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                }
            }

            // CourseID is optional in this shape; an absent column or a NULL leaves -1.
            CourseID = -1;
            if (row.Table.Columns.Contains("CourseID"))
            {
                if (!Convert.IsDBNull(row["CourseID"]))
                    CourseID = Convert.ToInt32(row["CourseID"]);
            }

            // DepartmentName is fed from the CollegeStructure column. Without that column it stays
            // "", matching the field's initializer.
            DepartmentName = "";
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
            }

            // From here on, text columns follow one pattern: reset to "" and copy the column text
            // only when it is not NULL. A NULL and an empty value therefore look the same to
            // callers.
            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            // Age keeps the column's text form; an integer 17 becomes "17", so callers compare it
            // as a string.
            Age = "";
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                Age = Convert.ToString(row["AgeOn31Aug"]);

            // DOB is not reset first. A NULL leaves the earlier value, which is null on a new
            // instance and renders as "" through DOBstring.
            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);
            
            // Forenames, Surname, Gender and Ethnicity are all required columns in this shape, ILP
            // mode included.
            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);
            
            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);

            Ethnicity = "";
            if (!Convert.IsDBNull(row["Ethnicity"]))
                Ethnicity = Convert.ToString(row["Ethnicity"]);

            // TeachingGroupCode and TeachingGroupTitle are read without a Contains check, unlike
            // TeachingGroupID above. They are required even when the caller supplied groupID.
            GroupCode = "";
            if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                GroupCode = Convert.ToString(row["TeachingGroupCode"]);

            GroupTitle = "";
            if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);

            // Course code and title are required here. The EM copies treat them as optional.
            CourseCode = "";
            if (!Convert.IsDBNull(row["CourseCode"]))
                CourseCode = Convert.ToString(row["CourseCode"]);

            CourseTitle = "";
            if (!Convert.IsDBNull(row["CourseTitle"]))
                CourseTitle = Convert.ToString(row["CourseTitle"]);

            // LearningAimRef and LearningAimTitle are required in this shape, ILP mode included.
            LearningAimRef = "";
            if (!Convert.IsDBNull(row["LearningAimRef"]))
                LearningAimRef = Convert.ToString(row["LearningAimRef"]);

            LearningAimTitle = "";
            if (!Convert.IsDBNull(row["LearningAimTitle"]))
                LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);
                        
            // Completion text is read in both modes. Its companion CompletionID is always "" for
            // VA rows.
            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionDescription"]))
                CompletionDescription = Convert.ToString(row["CompletionDescription"]);

            // No CompletionID column is read in this method; only the EM copies fill it from the
            // row.
            CompletionID = "";

            #region Not on ILP
            // Ordinal, case-sensitive test: only exactly "ILP" skips the block, so "ilp" or the
            // default "" read every column in it. When the block is skipped, the fields assigned
            // inside are left as they were, which on a new instance means null strings and null
            // decimals rather than "".
            if (mode != "ILP")
            {

                // Qualification is required outside ILP mode.
                Qualification = "";
                if (!Convert.IsDBNull(row["Qualification"]))
                        Qualification = Convert.ToString(row["Qualification"]);                
                
                // QualificationCodeandName wins whenever that column exists, even if its value is
                // NULL. QualificationDescription is consulted only when the first column is
                // absent, so a row with both columns and a NULL in the first yields "".
                QualificationDescription = "";
                if (row.Table.Columns.Contains("QualificationCodeandName"))
                {
                    if (!Convert.IsDBNull(row["QualificationCodeandName"]))
                        QualificationDescription = Convert.ToString(row["QualificationCodeandName"]);
                }
                else if (row.Table.Columns.Contains("QualificationDescription"))
                {
                    if (!Convert.IsDBNull(row["QualificationDescription"]))
                        QualificationDescription = Convert.ToString(row["QualificationDescription"]);
                }
                
                // Routing through decimal gives one text form whatever numeric type the column
                // has. A stored decimal keeps its scale, so 42.50 prints as "42.50", formatted in
                // the current culture. A non-numeric string value throws FormatException.
                QOEPoints = "";
                if (!Convert.IsDBNull(row["QOEPoints"]))
                        QOEPoints = Convert.ToString(Convert.ToDecimal(row["QOEPoints"]));

                // CountOfMappedQOE is copied as text without parsing, so a count of 3 becomes "3".
                CountOfMappedQOE = "";
                if (!Convert.IsDBNull(row["CountOfMappedQOE"]))
                    CountOfMappedQOE = Convert.ToString(row["CountOfMappedQOE"]);

                // The plain and Inflated MostRecentCollegeEstGrade columns are read independently;
                // a NULL in one does not affect the other.
                MostRecentCollegeEstGrade = "";
                if (!Convert.IsDBNull(row["MostRecentCollegeEstGrade"]))
                    MostRecentCollegeEstGrade = Convert.ToString(row["MostRecentCollegeEstGrade"]);

                MostRecentCollegeEstGradeInflated = "";
                if (!Convert.IsDBNull(row["MostRecentCollegeEstGradeInflated"]))
                    MostRecentCollegeEstGradeInflated = Convert.ToString(row["MostRecentCollegeEstGradeInflated"]);

                // PersonalTargetGrade is stored as text exactly as the column gives it.
                PersonalTargetGrade = "";
                if (!Convert.IsDBNull(row["PersonalTargetGrade"]))
                        PersonalTargetGrade = Convert.ToString(row["PersonalTargetGrade"]);


                // Twelve numbered slots map one to one: GradeN from PointN_Grade, NotesN from
                // PointN_Notes and EffortGradeN from PointN_EffortDescription. All 36 columns are
                // required outside ILP mode, and each slot is blank when its column is NULL.
                Grade1 = "";
                if (!Convert.IsDBNull(row["Point1_Grade"]))
                        Grade1 = Convert.ToString(row["Point1_Grade"]);

                Grade2 = "";
                if (!Convert.IsDBNull(row["Point2_Grade"]))
                        Grade2 = Convert.ToString(row["Point2_Grade"]);

                Grade3 = "";
                if (!Convert.IsDBNull(row["Point3_Grade"]))
                        Grade3 = Convert.ToString(row["Point3_Grade"]);

                Grade4 = "";
                if (!Convert.IsDBNull(row["Point4_Grade"]))
                        Grade4 = Convert.ToString(row["Point4_Grade"]);

                Grade5 = "";
                if (!Convert.IsDBNull(row["Point5_Grade"]))
                        Grade5 = Convert.ToString(row["Point5_Grade"]);

                Grade6 = "";
                if (!Convert.IsDBNull(row["Point6_Grade"]))
                        Grade6 = Convert.ToString(row["Point6_Grade"]);

                Grade7 = "";
                if (!Convert.IsDBNull(row["Point7_Grade"]))
                        Grade7 = Convert.ToString(row["Point7_Grade"]);

                Grade8 = "";
                if (!Convert.IsDBNull(row["Point8_Grade"]))
                        Grade8 = Convert.ToString(row["Point8_Grade"]);

                Grade9 = "";
                if (!Convert.IsDBNull(row["Point9_Grade"]))
                        Grade9 = Convert.ToString(row["Point9_Grade"]);

                Grade10 = "";
                if (!Convert.IsDBNull(row["Point10_Grade"]))
                        Grade10 = Convert.ToString(row["Point10_Grade"]);

                Grade11 = "";
                if (!Convert.IsDBNull(row["Point11_Grade"]))
                        Grade11 = Convert.ToString(row["Point11_Grade"]);

                Grade12 = "";
                if (!Convert.IsDBNull(row["Point12_Grade"]))
                        Grade12 = Convert.ToString(row["Point12_Grade"]);


                // Notes are copied verbatim. Unlike the popup texts further down, no pipe
                // replacement is applied to them.
                Notes1 = "";
                if (!Convert.IsDBNull(row["Point1_Notes"]))
                        Notes1 = Convert.ToString(row["Point1_Notes"]);

                Notes2 = "";
                if (!Convert.IsDBNull(row["Point2_Notes"]))
                        Notes2 = Convert.ToString(row["Point2_Notes"]);

                Notes3 = "";
                if (!Convert.IsDBNull(row["Point3_Notes"]))
                        Notes3 = Convert.ToString(row["Point3_Notes"]);

                Notes4 = "";
                if (!Convert.IsDBNull(row["Point4_Notes"]))
                        Notes4 = Convert.ToString(row["Point4_Notes"]);

                Notes5 = "";
                if (!Convert.IsDBNull(row["Point5_Notes"]))
                        Notes5 = Convert.ToString(row["Point5_Notes"]);

                Notes6 = "";
                if (!Convert.IsDBNull(row["Point6_Notes"]))
                        Notes6 = Convert.ToString(row["Point6_Notes"]);

                Notes7 = "";
                if (!Convert.IsDBNull(row["Point7_Notes"]))
                        Notes7 = Convert.ToString(row["Point7_Notes"]);

                Notes8 = "";
                if (!Convert.IsDBNull(row["Point8_Notes"]))
                        Notes8 = Convert.ToString(row["Point8_Notes"]);

                Notes9 = "";
                if (!Convert.IsDBNull(row["Point9_Notes"]))
                        Notes9 = Convert.ToString(row["Point9_Notes"]);

                Notes10 = "";
                if (!Convert.IsDBNull(row["Point10_Notes"]))
                        Notes10 = Convert.ToString(row["Point10_Notes"]);

                Notes11 = "";
                if (!Convert.IsDBNull(row["Point11_Notes"]))
                        Notes11 = Convert.ToString(row["Point11_Notes"]);

                Notes12 = "";
                if (!Convert.IsDBNull(row["Point12_Notes"]))
                        Notes12 = Convert.ToString(row["Point12_Notes"]);


                // EffortGradeN receives the description text from PointN_EffortDescription, not a
                // code or a number.
                EffortGrade1 = "";
                if (!Convert.IsDBNull(row["Point1_EffortDescription"]))
                        EffortGrade1 = Convert.ToString(row["Point1_EffortDescription"]);

                EffortGrade2 = "";
                if (!Convert.IsDBNull(row["Point2_EffortDescription"]))
                        EffortGrade2 = Convert.ToString(row["Point2_EffortDescription"]);

                EffortGrade3 = "";
                if (!Convert.IsDBNull(row["Point3_EffortDescription"]))
                        EffortGrade3 = Convert.ToString(row["Point3_EffortDescription"]);

                EffortGrade4 = "";
                if (!Convert.IsDBNull(row["Point4_EffortDescription"]))
                        EffortGrade4 = Convert.ToString(row["Point4_EffortDescription"]);

                EffortGrade5 = "";
                if (!Convert.IsDBNull(row["Point5_EffortDescription"]))
                        EffortGrade5 = Convert.ToString(row["Point5_EffortDescription"]);

                EffortGrade6 = "";
                if (!Convert.IsDBNull(row["Point6_EffortDescription"]))
                        EffortGrade6 = Convert.ToString(row["Point6_EffortDescription"]);

                EffortGrade7 = "";
                if (!Convert.IsDBNull(row["Point7_EffortDescription"]))
                        EffortGrade7 = Convert.ToString(row["Point7_EffortDescription"]);

                EffortGrade8 = "";
                if (!Convert.IsDBNull(row["Point8_EffortDescription"]))
                        EffortGrade8 = Convert.ToString(row["Point8_EffortDescription"]);

                EffortGrade9 = "";
                if (!Convert.IsDBNull(row["Point9_EffortDescription"]))
                        EffortGrade9 = Convert.ToString(row["Point9_EffortDescription"]);

                EffortGrade10 = "";
                if (!Convert.IsDBNull(row["Point10_EffortDescription"]))
                        EffortGrade10 = Convert.ToString(row["Point10_EffortDescription"]);

                EffortGrade11 = "";
                if (!Convert.IsDBNull(row["Point11_EffortDescription"]))
                        EffortGrade11 = Convert.ToString(row["Point11_EffortDescription"]);

                EffortGrade12 = "";
                if (!Convert.IsDBNull(row["Point12_EffortDescription"]))
                        EffortGrade12 = Convert.ToString(row["Point12_EffortDescription"]);


                // The text and decimal forms are reset together and filled together from the same
                // column, so InYearValueAdded is "" exactly when InYearValueAddedDec is null. The
                // indicator code later tests the text and subtracts the decimal, relying on that
                // pairing.
                InYearValueAddedDec = null;
                InYearValueAdded = "";
                if (!Convert.IsDBNull(row["InYearValueAdded"]))
                {
                    // The text is produced from the decimal, so it carries the decimal's scale and
                    // a leading "-" for negatives. The indicator code checks that sign with
                    // StartsWith.
                    InYearValueAdded = Convert.ToDecimal(row["InYearValueAdded"]).ToString();
                    // The column is converted twice; both conversions read the same value, so the
                    // text and the number always agree.
                    InYearValueAddedDec = Convert.ToDecimal(row["InYearValueAdded"]);
                }

                // The vsNat column is printed with the value's own ToString, without a decimal
                // conversion, so whatever type the column has is shown as is.
                InYearValueAdddedvsNat = "";
                if (!Convert.IsDBNull(row["InYearValueAdddedvsNat"]))
                        InYearValueAdddedvsNat = row["InYearValueAdddedvsNat"].ToString();


                // Same pairing as the in-year pair: FinalValueAdded is "" exactly when
                // FinalValueAddedDec is null. The enrolment-grade indicator below depends on this.
                FinalValueAddedDec = null;
                FinalValueAdded = "";
                if (!Convert.IsDBNull(row["FinalValueAdded"]))
                {
                        FinalValueAdded = Convert.ToDecimal(row["FinalValueAdded"]).ToString();
                        FinalValueAddedDec = Convert.ToDecimal(row["FinalValueAdded"]);
                }

                FinalValueAddedvsNat = "";
                if (!Convert.IsDBNull(row["FinalValueAddedvsNat"]))
                        FinalValueAddedvsNat = row["FinalValueAddedvsNat"].ToString();

                // VA_Type is copied as text; the EM copies clear it instead.
                VA_Type = "";
                if (!Convert.IsDBNull(row["VA_Type"]))
                        VA_Type = Convert.ToString(row["VA_Type"]);


                // Size goes through decimal, so a stored 1.0 prints "1.0". Duration, NVQLevel and
                // Cohort below are copied as plain text.
                Size = "";
                if (!Convert.IsDBNull(row["Size"]))
                        Size = Convert.ToDecimal(row["Size"]).ToString();

                Duration = "";
                if (!Convert.IsDBNull(row["Duration"]))
                        Duration = Convert.ToString(row["Duration"]);

                NVQLevel = "";
                if (!Convert.IsDBNull(row["NVQLevel"]))
                        NVQLevel = Convert.ToString(row["NVQLevel"]);

                Cohort = "";
                if (!Convert.IsDBNull(row["Cohort"]))
                        Cohort = Convert.ToString(row["Cohort"]);

                
                // The three dates are not reset. A NULL keeps the earlier value, DateTime.MinValue
                // on a new instance, which the Datestring properties show as "".
                if (!Convert.IsDBNull(row["StartDate"]))
                    StartDate = Convert.ToDateTime(row["StartDate"]);

                if (!Convert.IsDBNull(row["PlannedEndDate"]))
                    PlannedEndDate = Convert.ToDateTime(row["PlannedEndDate"]);

                if (!Convert.IsDBNull(row["ActualEndDate"]))
                    ActualEndDate = Convert.ToDateTime(row["ActualEndDate"]);

                // EnrolmentGrade is required outside ILP mode here, while the EM copies treat it
                // as optional.
                EnrolmentGrade = "";
                if (!Convert.IsDBNull(row["EnrolmentGrade"]))
                        EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);

                // OriginOfQOEText is stored unchanged.
                OriginOfQOEText = "";
                if (!Convert.IsDBNull(row["OriginOfQOEText"]))
                        OriginOfQOEText = Convert.ToString(row["OriginOfQOEText"]);

                // A NULL popup becomes the literal "REQUIRES_LOADING" rather than "", which keeps
                // an unloaded popup distinct from a loaded empty one. One of the two branches
                // always replaces the "" set just above.
                InyearValueAddedPopupInfo = "";
                if (Convert.IsDBNull(row["InyearValueAddedPopupInfo"]))
                {
                        InyearValueAddedPopupInfo = "REQUIRES_LOADING";
                }
                else
                {
                        // Every pipe is replaced, so "Start 3|Target 5" becomes two lines; a
                        // literal "|" cannot survive into the popup text.
                        InyearValueAddedPopupInfo = Convert.ToString(row["InyearValueAddedPopupInfo"]);
                        //Add in line breaks in so that HTML tooltips will show
                        InyearValueAddedPopupInfo = InyearValueAddedPopupInfo.Replace("|", "\n");
                }

                // Handled like the in-year popup: NULL gives "REQUIRES_LOADING", otherwise pipes
                // become newlines.
                FinalValueAddedPopupInfo = "";
                if (Convert.IsDBNull(row["FinalValueAddedPopupInfo"]))
                {
                        FinalValueAddedPopupInfo = "REQUIRES_LOADING";
                }
                else
                {
                        FinalValueAddedPopupInfo = Convert.ToString(row["FinalValueAddedPopupInfo"]);
                        //Add in line breaks in so that HTML tooltips will show
                        FinalValueAddedPopupInfo = FinalValueAddedPopupInfo.Replace("|", "\n");
                }



                // The three MostRecent target columns and the three EnrolmentGrade target columns
                // are copied as text without interpretation. Each is independent, so more than one
                // of them can be non-empty.
                MostRecentBelowTarget = "";
                if (!Convert.IsDBNull(row["MostRecentBelowTarget"]))
                        MostRecentBelowTarget = Convert.ToString(row["MostRecentBelowTarget"]);

                MostRecentAboveTarget = "";
                if (!Convert.IsDBNull(row["MostRecentAboveTarget"]))
                        MostRecentAboveTarget = Convert.ToString(row["MostRecentAboveTarget"]);

                MostRecentAtTarget = "";
                if (!Convert.IsDBNull(row["MostRecentAtTarget"]))
                        MostRecentAtTarget = Convert.ToString(row["MostRecentAtTarget"]);

                // The EnrolmentGrade target columns are required here; this block reads them
                // before building any sort key.
                EnrolmentGradeBelowTarget = "";
                if (!Convert.IsDBNull(row["EnrolmentGradeBelowTarget"]))
                        EnrolmentGradeBelowTarget = Convert.ToString(row["EnrolmentGradeBelowTarget"]);

                EnrolmentGradeAboveTarget = "";
                if (!Convert.IsDBNull(row["EnrolmentGradeAboveTarget"]))
                        EnrolmentGradeAboveTarget = Convert.ToString(row["EnrolmentGradeAboveTarget"]);

                EnrolmentGradeAtTarget = "";
                if (!Convert.IsDBNull(row["EnrolmentGradeAtTarget"]))
                        EnrolmentGradeAtTarget = Convert.ToString(row["EnrolmentGradeAtTarget"]);

                // MostRecentCollegeEstPoints is a nullable decimal read from the 2dp column. It is
                // assigned only when the value is present and is not reset beforehand, so a NULL
                // keeps the earlier value, which is null on a new instance.
                if (!Convert.IsDBNull(row["MostRecentCollegeEstPoints2dp"]))
                    MostRecentCollegeEstPoints = Convert.ToDecimal(row["MostRecentCollegeEstPoints2dp"]);

                // MostRecentNationalDataYear is kept as text, not a number.
                MostRecentNationalDataYear = "";
                if (!Convert.IsDBNull(row["MostRecentNationalDataYear"]))
                        MostRecentNationalDataYear = Convert.ToString(row["MostRecentNationalDataYear"]);

                

                // The indicator column is optional. Its text gets a sort suffix only when both it
                // and InYearValueAdded are non-empty; otherwise it stays as read, or "" when the
                // column is missing or NULL.
                AboveBelowOnTargetIndicator = "";
                if (row.Table.Columns.Contains("AboveBelowOnTargetIndicator"))
                {
                    if (!Convert.IsDBNull(row["AboveBelowOnTargetIndicator"]))
                        AboveBelowOnTargetIndicator = Convert.ToString(row["AboveBelowOnTargetIndicator"]);

                    // InYearValueAdded is "" exactly when InYearValueAddedDec is null, so the
                    // subtraction below only runs with a real decimal.
                    if (!string.IsNullOrEmpty(AboveBelowOnTargetIndicator) && !string.IsNullOrEmpty(InYearValueAdded))
                    {
                        // The underscore separates the indicator text from the numeric key, so
                        // text X becomes X_0987.5.
                        AboveBelowOnTargetIndicator += "_";
                        if (!InYearValueAdded.StartsWith("-"))
                        {
                            // Taking 1000 minus the value reverses the order: a higher
                            // InYearValueAdded gives a smaller key, so an ascending text sort
                            // within one indicator lists higher values first. For example, 12.5
                            // gives "0987.5" and 40 gives "0960". PadLeadZero's four integer
                            // digits keep text order equal to numeric order while the result stays
                            // between 0 and 9999.
                            AboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - InYearValueAddedDec), 4);
                        }
                        else
                        {
                            // For a negative value the key exceeds 1000: -3 gives 1000 - (-3) =
                            // 1003 and "1003", still four integer digits.
                            AboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - InYearValueAddedDec), 4);
                        }
                    }
                }

                // The enrolment-grade indicator uses the same scheme, keyed on FinalValueAdded
                // instead. FinalValueAdded 40 gives "_0960", and no suffix is added when
                // FinalValueAdded is "".
                AboveBelowOnTargetIndicator_EnrolmentGrade = "";
                if (row.Table.Columns.Contains("AboveBelowOnTargetIndicator_EnrolmentGrade"))
                {
                    if (!Convert.IsDBNull(row["AboveBelowOnTargetIndicator_EnrolmentGrade"]))
                        AboveBelowOnTargetIndicator_EnrolmentGrade = Convert.ToString(row["AboveBelowOnTargetIndicator_EnrolmentGrade"]);

                    if (!string.IsNullOrEmpty(AboveBelowOnTargetIndicator_EnrolmentGrade) && !string.IsNullOrEmpty(FinalValueAdded))
                    {
                        AboveBelowOnTargetIndicator_EnrolmentGrade += "_";
                        if (!FinalValueAdded.StartsWith("-"))
                        {
                            // FinalValueAdded 2.25 gives 997.75 and then "0997.75".
                            AboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - FinalValueAddedDec), 4);
                        }
                        else
                        {
                            // A negative FinalValueAdded such as -12 gives 1012, appended as
                            // "1012".
                            AboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - FinalValueAddedDec), 4);
                        }
                    }
                }

            }
            #endregion "Not on ILP"

            // The EM-only fields are cleared on every call, ILP or not. A VA copy therefore shows
            // them as blank instead of leaving text from an earlier EM copy on the same instance.
            EM_Type = "";

            OutcomeDescription = "";
            OutcomeID = "";

            // Start, maximum and potential points are EM figures; VA rows carry none of them.
            StartPoints = "";
            MaximumAvailablePoints = "";
            MaxPotentialProgress = "";

            // Target grade and points are cleared for the same reason: only the EM copies read
            // TargetGrade and TargetPoints columns.
            TargetGrade = "";
            TargetPoints = "";

            PriorAttainmentKS4 = "";

            // Start grade, qualification type and start info also come only from EM rows and are
            // blanked here.
            OverrideStartGrade = "";
            QoEStartGrade = "";
            StartQualType = "";
            StartInfo = "";

            // The last in-year progress and points are EM figures and stay blank for VA rows.
            IYProgressMostRecent = "";
            MostRecentIYPoints = "";
        }


        /// <summary>
        /// Left-pads the integer digits of a number string to integerWidth with zeros, keeping the
        /// sign and fraction. ("987.5", 4) gives "0987.5", ("-3", 4) gives "-0003", and ("12345",
        /// 4) stays "12345" because PadLeft never truncates. It looks only for '.', so "987,5" from
        /// a comma-decimal culture is treated as all integer part and, at five characters, comes
        /// back unchanged.
        /// </summary>
        static string PadLeadZero(string value, int integerWidth)
        {
            // Null, empty or whitespace input returns "" at once instead of reaching Substring and
            // Split.
            if (String.IsNullOrWhiteSpace(value))
                return String.Empty;

            // The sign is stripped before padding and put back in front, so -3 pads as "0003" and
            // returns "-0003" rather than "00-3".
            bool isNegative = value.StartsWith("-");
            // Substring(1) drops exactly one leading minus; the rest is treated as digits and an
            // optional fraction.
            string numericPart = isNegative ? value.Substring(1) : value;

            // Pad integer part only
            string[] parts = numericPart.Split('.');
            // Only the text before the first '.' is padded. With more than one dot, text after the
            // second is dropped, since only parts[0] and parts[1] are used.
            string paddedInt = parts[0].PadLeft(integerWidth, '0');

            // Rebuild with decimal part if it exists
            string decimalPart = (parts.Length > 1) ? "." + parts[1] : "";

            // Reassembles sign, padded integer and optional fraction; not negative, "0987" and
            // ".5" give "0987.5".
            return (isNegative ? "-" : "") + paddedInt + decimalPart;
        }



        /// <summary>
        /// Convenience overload passing -1 as the group, so the row's TeachingGroupID is used when
        /// present.
        /// </summary>
        public void CopySkillsRowVA(DataRow row, string academicYear)
        {
            this.CopySkillsRowVA(row, -1, academicYear);
        }


        /// <summary>
        /// Reads one Skills row in the VA style. It shares the identity, course, qualification and
        /// value fields of CopyDataRowVA but has no ILP switch, no per-point grades, notes or
        /// effort, no popups and no indicator keys. Instead it adds three optional blocks of ten
        /// per-period decimals. Ethnicity, qualification, value and date columns are required.
        /// </summary>
        public void CopySkillsRowVA(DataRow row, int groupID, string academicYear)
        {
            // Each assignment reads its own column, so ID and AcademicYear can come in either
            // order without changing the result.
            ID = -1;
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            AcademicYear = academicYear;

            // EnrolmentID is required here, as in the VA copy.
            EnrolmentID = -1;
            if (!Convert.IsDBNull(row["EnrolmentID"]))
                EnrolmentID = Convert.ToInt32(row["EnrolmentID"]);
                        
            // Same group rule as CopyDataRowVA: a caller value other than -1 wins, -1 falls back
            // to TeachingGroupID, and an absent or NULL column leaves -1.
            GroupID = groupID;
            if (groupID == -1)
            {
                if (row.Table.Columns.Contains("TeachingGroupID"))
                {
                    if (!Convert.IsDBNull(row["TeachingGroupID"]))
                        GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                }
            }

            // CourseID and CollegeStructure are optional, with -1 and "" as the blank values.
            CourseID = -1;
            if (row.Table.Columns.Contains("CourseID"))
            {
                if (!Convert.IsDBNull(row["CourseID"]))
                    CourseID = Convert.ToInt32(row["CourseID"]);
            }

            DepartmentName = "";
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
            }
            
            // StudentRef, AgeOn31Aug, DOB and the name and demographic columns are required and
            // use the usual NULL-to-blank rule.
            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            Age = "";
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                Age = Convert.ToString(row["AgeOn31Aug"]);

            // DOB is assigned only when present and is not reset, so a NULL keeps the earlier
            // value.
            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);

            Ethnicity = "";
            if (!Convert.IsDBNull(row["Ethnicity"]))
                Ethnicity = Convert.ToString(row["Ethnicity"]);

            // Group code and title are required even when the caller supplied groupID.
            GroupCode = "";
            if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                GroupCode = Convert.ToString(row["TeachingGroupCode"]);

            GroupTitle = "";
            if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);

            // Course and aim text columns are required in this shape.
            CourseCode = "";
            if (!Convert.IsDBNull(row["CourseCode"]))
                CourseCode = Convert.ToString(row["CourseCode"]);

            CourseTitle = "";
            if (!Convert.IsDBNull(row["CourseTitle"]))
                CourseTitle = Convert.ToString(row["CourseTitle"]);            
            
            LearningAimRef = "";
            if (!Convert.IsDBNull(row["LearningAimRef"]))
                LearningAimRef = Convert.ToString(row["LearningAimRef"]);

            LearningAimTitle = "";
            if (!Convert.IsDBNull(row["LearningAimTitle"]))
                LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);

            // Unlike the VA copy, Qualification is always required here, because there is no ILP
            // mode to skip it.
            Qualification = "";
            if (!Convert.IsDBNull(row["Qualification"]))
                Qualification = Convert.ToString(row["Qualification"]);
            
            // Same preference as CopyDataRowVA: QualificationCodeandName when that column exists,
            // otherwise QualificationDescription.
            QualificationDescription = "";
            if (row.Table.Columns.Contains("QualificationCodeandName"))
            {
                if (!Convert.IsDBNull(row["QualificationCodeandName"]))
                    QualificationDescription = Convert.ToString(row["QualificationCodeandName"]);
            }
            else if (row.Table.Columns.Contains("QualificationDescription"))
            {
                if (!Convert.IsDBNull(row["QualificationDescription"]))
                    QualificationDescription = Convert.ToString(row["QualificationDescription"]);
            }
            
            // QOEPoints goes through decimal, so a non-numeric text value throws FormatException.
            QOEPoints = "";
            if (!Convert.IsDBNull(row["QOEPoints"]))
                QOEPoints = Convert.ToString(Convert.ToDecimal(row["QOEPoints"]));
                        
            CountOfMappedQOE = "";
            if (!Convert.IsDBNull(row["CountOfMappedQOE"]))
                CountOfMappedQOE = Convert.ToString(row["CountOfMappedQOE"]);
            
            // The college grade columns and PersonalTargetGrade are copied as plain text.
            MostRecentCollegeEstGrade = "";
            if (!Convert.IsDBNull(row["MostRecentCollegeEstGrade"]))
                MostRecentCollegeEstGrade = Convert.ToString(row["MostRecentCollegeEstGrade"]);
                        
            MostRecentCollegeEstGradeInflated = "";
            if (!Convert.IsDBNull(row["MostRecentCollegeEstGradeInflated"]))
                MostRecentCollegeEstGradeInflated = Convert.ToString(row["MostRecentCollegeEstGradeInflated"]);
           
            PersonalTargetGrade = "";
            if (!Convert.IsDBNull(row["PersonalTargetGrade"]))
                PersonalTargetGrade = Convert.ToString(row["PersonalTargetGrade"]);

            // Completion text is read; CompletionID is left blank for this shape.
            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionDescription"]))
                CompletionDescription = Convert.ToString(row["CompletionDescription"]);
            
            CompletionID = "";

            // CountOfSkillsCourseQuestion is nullable and is not reset first. A missing column or
            // a NULL leaves the earlier value, null on a new instance.
            if (row.Table.Columns.Contains("CountOfSkillsCourseQuestion"))
            {
                if (!Convert.IsDBNull(row["CountOfSkillsCourseQuestion"]))
                    CountOfSkillsCourseQuestion = Convert.ToInt32(row["CountOfSkillsCourseQuestion"]);
            }

            // The first column stands for the whole block: once StudentAvg_Period01 exists, all
            // ten StudentAvg and all ten StudentCt columns must exist, or the indexer throws.
            // Column names use two digits (Period01) while the fields use one (Period1).
            if (row.Table.Columns.Contains("StudentAvg_Period01"))
            {
                // Each period is assigned only when its value is not NULL and is never cleared. A
                // NULL period leaves the field's earlier value, null on a new instance.
                if (!Convert.IsDBNull(row["StudentAvg_Period01"]))
                    StudentAvg_Period1 = Convert.ToDecimal(row["StudentAvg_Period01"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period02"]))
                    StudentAvg_Period2 = Convert.ToDecimal(row["StudentAvg_Period02"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period03"]))
                    StudentAvg_Period3 = Convert.ToDecimal(row["StudentAvg_Period03"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period04"]))
                    StudentAvg_Period4 = Convert.ToDecimal(row["StudentAvg_Period04"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period05"]))
                    StudentAvg_Period5 = Convert.ToDecimal(row["StudentAvg_Period05"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period06"]))
                    StudentAvg_Period6 = Convert.ToDecimal(row["StudentAvg_Period06"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period07"]))
                    StudentAvg_Period7 = Convert.ToDecimal(row["StudentAvg_Period07"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period08"]))
                    StudentAvg_Period8 = Convert.ToDecimal(row["StudentAvg_Period08"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period09"]))
                    StudentAvg_Period9 = Convert.ToDecimal(row["StudentAvg_Period09"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period10"]))
                    StudentAvg_Period10 = Convert.ToDecimal(row["StudentAvg_Period10"]);


                // The StudentCt values are held as decimals rather than ints, so a count column of
                // any numeric type converts without loss.
                if (!Convert.IsDBNull(row["StudentCt_Period01"]))
                    StudentCt_Period1 = Convert.ToDecimal(row["StudentCt_Period01"]);

                if (!Convert.IsDBNull(row["StudentCt_Period02"]))
                    StudentCt_Period2 = Convert.ToDecimal(row["StudentCt_Period02"]);

                if (!Convert.IsDBNull(row["StudentCt_Period03"]))
                    StudentCt_Period3 = Convert.ToDecimal(row["StudentCt_Period03"]);

                if (!Convert.IsDBNull(row["StudentCt_Period04"]))
                    StudentCt_Period4 = Convert.ToDecimal(row["StudentCt_Period04"]);

                if (!Convert.IsDBNull(row["StudentCt_Period05"]))
                    StudentCt_Period5 = Convert.ToDecimal(row["StudentCt_Period05"]);

                if (!Convert.IsDBNull(row["StudentCt_Period06"]))
                    StudentCt_Period6 = Convert.ToDecimal(row["StudentCt_Period06"]);

                if (!Convert.IsDBNull(row["StudentCt_Period07"]))
                    StudentCt_Period7 = Convert.ToDecimal(row["StudentCt_Period07"]);

                if (!Convert.IsDBNull(row["StudentCt_Period08"]))
                    StudentCt_Period8 = Convert.ToDecimal(row["StudentCt_Period08"]);

                if (!Convert.IsDBNull(row["StudentCt_Period09"]))
                    StudentCt_Period9 = Convert.ToDecimal(row["StudentCt_Period09"]);

                if (!Convert.IsDBNull(row["StudentCt_Period10"]))
                    StudentCt_Period10 = Convert.ToDecimal(row["StudentCt_Period10"]);
            }

            // The course block has its own gate: if CourseAvg_Period01 is present, all CourseAvg
            // and CourseCt columns for periods 01 to 10 must be present too.
            if (row.Table.Columns.Contains("CourseAvg_Period01"))
            {
                if (!Convert.IsDBNull(row["CourseAvg_Period01"]))
                    CourseAvg_Period1 = Convert.ToDecimal(row["CourseAvg_Period01"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period02"]))
                    CourseAvg_Period2 = Convert.ToDecimal(row["CourseAvg_Period02"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period03"]))
                    CourseAvg_Period3 = Convert.ToDecimal(row["CourseAvg_Period03"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period04"]))
                    CourseAvg_Period4 = Convert.ToDecimal(row["CourseAvg_Period04"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period05"]))
                    CourseAvg_Period5 = Convert.ToDecimal(row["CourseAvg_Period05"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period06"]))
                    CourseAvg_Period6 = Convert.ToDecimal(row["CourseAvg_Period06"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period07"]))
                    CourseAvg_Period7 = Convert.ToDecimal(row["CourseAvg_Period07"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period08"]))
                    CourseAvg_Period8 = Convert.ToDecimal(row["CourseAvg_Period08"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period09"]))
                    CourseAvg_Period9 = Convert.ToDecimal(row["CourseAvg_Period09"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period10"]))
                    CourseAvg_Period10 = Convert.ToDecimal(row["CourseAvg_Period10"]);


                // Course counts follow the same two-digit column to one-digit field mapping,
                // CourseCt_Period01 to CourseCt_Period1.
                if (!Convert.IsDBNull(row["CourseCt_Period01"]))
                    CourseCt_Period1 = Convert.ToDecimal(row["CourseCt_Period01"]);

                if (!Convert.IsDBNull(row["CourseCt_Period02"]))
                    CourseCt_Period2 = Convert.ToDecimal(row["CourseCt_Period02"]);

                if (!Convert.IsDBNull(row["CourseCt_Period03"]))
                    CourseCt_Period3 = Convert.ToDecimal(row["CourseCt_Period03"]);

                if (!Convert.IsDBNull(row["CourseCt_Period04"]))
                    CourseCt_Period4 = Convert.ToDecimal(row["CourseCt_Period04"]);

                if (!Convert.IsDBNull(row["CourseCt_Period05"]))
                    CourseCt_Period5 = Convert.ToDecimal(row["CourseCt_Period05"]);

                if (!Convert.IsDBNull(row["CourseCt_Period06"]))
                    CourseCt_Period6 = Convert.ToDecimal(row["CourseCt_Period06"]);

                if (!Convert.IsDBNull(row["CourseCt_Period07"]))
                    CourseCt_Period7 = Convert.ToDecimal(row["CourseCt_Period07"]);

                if (!Convert.IsDBNull(row["CourseCt_Period08"]))
                    CourseCt_Period8 = Convert.ToDecimal(row["CourseCt_Period08"]);

                if (!Convert.IsDBNull(row["CourseCt_Period09"]))
                    CourseCt_Period9 = Convert.ToDecimal(row["CourseCt_Period09"]);

                if (!Convert.IsDBNull(row["CourseCt_Period10"]))
                    CourseCt_Period10 = Convert.ToDecimal(row["CourseCt_Period10"]);
            }

            // The overall block uses different column names, gated on AvgAnswerValue01:
            // AvgAnswerValueNN fills OverallAvg_PeriodN and CountOfAnswersNN fills
            // OverallCt_PeriodN.
            if (row.Table.Columns.Contains("AvgAnswerValue01"))
            {
                if (!Convert.IsDBNull(row["AvgAnswerValue01"]))
                    OverallAvg_Period1 = Convert.ToDecimal(row["AvgAnswerValue01"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue02"]))
                    OverallAvg_Period2 = Convert.ToDecimal(row["AvgAnswerValue02"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue03"]))
                    OverallAvg_Period3 = Convert.ToDecimal(row["AvgAnswerValue03"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue04"]))
                    OverallAvg_Period4 = Convert.ToDecimal(row["AvgAnswerValue04"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue05"]))
                    OverallAvg_Period5 = Convert.ToDecimal(row["AvgAnswerValue05"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue06"]))
                    OverallAvg_Period6 = Convert.ToDecimal(row["AvgAnswerValue06"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue07"]))
                    OverallAvg_Period7 = Convert.ToDecimal(row["AvgAnswerValue07"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue08"]))
                    OverallAvg_Period8 = Convert.ToDecimal(row["AvgAnswerValue08"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue09"]))
                    OverallAvg_Period9 = Convert.ToDecimal(row["AvgAnswerValue09"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue10"]))
                    OverallAvg_Period10 = Convert.ToDecimal(row["AvgAnswerValue10"]);


                // CountOfAnswers01 to 10 are required once the gate column exists, even though
                // they are not named in the gate test.
                if (!Convert.IsDBNull(row["CountOfAnswers01"]))
                    OverallCt_Period1 = Convert.ToDecimal(row["CountOfAnswers01"]);

                if (!Convert.IsDBNull(row["CountOfAnswers02"]))
                    OverallCt_Period2 = Convert.ToDecimal(row["CountOfAnswers02"]);

                if (!Convert.IsDBNull(row["CountOfAnswers03"]))
                    OverallCt_Period3 = Convert.ToDecimal(row["CountOfAnswers03"]);

                if (!Convert.IsDBNull(row["CountOfAnswers04"]))
                    OverallCt_Period4 = Convert.ToDecimal(row["CountOfAnswers04"]);

                if (!Convert.IsDBNull(row["CountOfAnswers05"]))
                    OverallCt_Period5 = Convert.ToDecimal(row["CountOfAnswers05"]);

                if (!Convert.IsDBNull(row["CountOfAnswers06"]))
                    OverallCt_Period6 = Convert.ToDecimal(row["CountOfAnswers06"]);

                if (!Convert.IsDBNull(row["CountOfAnswers07"]))
                    OverallCt_Period7 = Convert.ToDecimal(row["CountOfAnswers07"]);

                if (!Convert.IsDBNull(row["CountOfAnswers08"]))
                    OverallCt_Period8 = Convert.ToDecimal(row["CountOfAnswers08"]);

                if (!Convert.IsDBNull(row["CountOfAnswers09"]))
                    OverallCt_Period9 = Convert.ToDecimal(row["CountOfAnswers09"]);

                if (!Convert.IsDBNull(row["CountOfAnswers10"]))
                    OverallCt_Period10 = Convert.ToDecimal(row["CountOfAnswers10"]);

            }

            // Same text and decimal pairing as in CopyDataRowVA: InYearValueAdded is "" exactly
            // when the decimal is null.
            InYearValueAddedDec = null;
            InYearValueAdded = "";
            if (!Convert.IsDBNull(row["InYearValueAdded"]))
            {
                InYearValueAdded = Convert.ToDecimal(row["InYearValueAdded"]).ToString();
                InYearValueAddedDec = Convert.ToDecimal(row["InYearValueAdded"]);
            }

            // The vsNat values are printed with the column value's own ToString.
            InYearValueAdddedvsNat = "";
            if (!Convert.IsDBNull(row["InYearValueAdddedvsNat"]))
                InYearValueAdddedvsNat = row["InYearValueAdddedvsNat"].ToString();
            

            // FinalValueAdded and its decimal are likewise reset and filled together.
            FinalValueAddedDec = null;
            FinalValueAdded = "";
            if (!Convert.IsDBNull(row["FinalValueAdded"]))
            {
                FinalValueAdded = Convert.ToDecimal(row["FinalValueAdded"]).ToString();
                FinalValueAddedDec = Convert.ToDecimal(row["FinalValueAdded"]);
            }

            FinalValueAddedvsNat = "";
            if (!Convert.IsDBNull(row["FinalValueAddedvsNat"]))
                    FinalValueAddedvsNat = row["FinalValueAddedvsNat"].ToString();

            VA_Type = "";
            if (!Convert.IsDBNull(row["VA_Type"]))
                VA_Type = Convert.ToString(row["VA_Type"]);

            
            // Size is printed through decimal, while Duration, NVQLevel and Cohort are plain text;
            // all four columns are required.
            Size = "";
            if (!Convert.IsDBNull(row["Size"]))
                Size = Convert.ToDecimal(row["Size"]).ToString();
            
            Duration = "";
            if (!Convert.IsDBNull(row["Duration"]))
                Duration = Convert.ToString(row["Duration"]);

            NVQLevel = "";
            if (!Convert.IsDBNull(row["NVQLevel"]))
                NVQLevel = Convert.ToString(row["NVQLevel"]);

            Cohort = "";
            if (!Convert.IsDBNull(row["Cohort"]))
                Cohort = Convert.ToString(row["Cohort"]);


            // Dates are not reset; a NULL keeps the earlier value, DateTime.MinValue on a new
            // instance.
            if (!Convert.IsDBNull(row["StartDate"]))
                StartDate = Convert.ToDateTime(row["StartDate"]);

            if (!Convert.IsDBNull(row["PlannedEndDate"]))
                PlannedEndDate = Convert.ToDateTime(row["PlannedEndDate"]);

            if (!Convert.IsDBNull(row["ActualEndDate"]))
                ActualEndDate = Convert.ToDateTime(row["ActualEndDate"]);


            // EnrolmentGrade is required in this shape.
            EnrolmentGrade = "";
            if (!Convert.IsDBNull(row["EnrolmentGrade"]))
                EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);


            // The target columns are copied as raw text; this method builds no sort key from them.
            MostRecentBelowTarget = "";
            if (!Convert.IsDBNull(row["MostRecentBelowTarget"]))
                MostRecentBelowTarget = Convert.ToString(row["MostRecentBelowTarget"]);

            MostRecentAboveTarget = "";
            if (!Convert.IsDBNull(row["MostRecentAboveTarget"]))
                MostRecentAboveTarget = Convert.ToString(row["MostRecentAboveTarget"]);

            MostRecentAtTarget = "";
            if (!Convert.IsDBNull(row["MostRecentAtTarget"]))
                MostRecentAtTarget = Convert.ToString(row["MostRecentAtTarget"]);

            EnrolmentGradeBelowTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeBelowTarget"]))
                EnrolmentGradeBelowTarget = Convert.ToString(row["EnrolmentGradeBelowTarget"]);

            EnrolmentGradeAboveTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeAboveTarget"]))
                EnrolmentGradeAboveTarget = Convert.ToString(row["EnrolmentGradeAboveTarget"]);

            EnrolmentGradeAtTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeAtTarget"]))
                EnrolmentGradeAtTarget = Convert.ToString(row["EnrolmentGradeAtTarget"]);
            
            // As in CopyDataRowVA, this field is not reset first: a NULL
            // MostRecentCollegeEstPoints2dp keeps the earlier value.
            if (!Convert.IsDBNull(row["MostRecentCollegeEstPoints2dp"]))
                MostRecentCollegeEstPoints = Convert.ToDecimal(row["MostRecentCollegeEstPoints2dp"]);

            MostRecentNationalDataYear = "";
            if (!Convert.IsDBNull(row["MostRecentNationalDataYear"]))
                MostRecentNationalDataYear = Convert.ToString(row["MostRecentNationalDataYear"]);


            // The EM-only fields are cleared rather than read.
            EM_Type = "";
            OutcomeDescription = "";
            OutcomeID = "";

            //Above / Below Cols not relevant for Skills subject data.

            StartPoints = "";
            // The remaining start, target and in-year fields are EM figures and stay blank for
            // Skills VA rows.
            MaximumAvailablePoints = "";
            MaxPotentialProgress = "";

            TargetGrade = "";
            TargetPoints = "";

            PriorAttainmentKS4 = "";

            OverrideStartGrade = "";
            QoEStartGrade = "";
            StartQualType = "";
            StartInfo = "";
            IYProgressMostRecent = "";
            MostRecentIYPoints = "";
        }

        /// <summary>
        /// Reads one Delta row per enrolment. IDs come from OGP_StudentID and OGP_EnrolmentID,
        /// AcademicYear from the row's AcademicYearID, and completion text from CompletionStatus.
        /// Each of the 20 category slots gets the raw SystemName column as CatN and its _Info
        /// column as CatInfoN; flags 1 to 12 are booleans and 13 to 18 text. Both list arguments
        /// must be non-null, since every slot helper calls them. CatTrendN is not set here.
        /// </summary>
        public void CopyDeltaRowEnrolment(DeltaCategoryListDTO deltaCategoriesDTO, DeltaFlagListDTO deltaFlagsDTO, DataRow row, int groupID = -1)
        {
            // Convert.ToString on DBNull returns "", so a NULL AcademicYearID gives "" without a
            // guard; the column itself must still exist.
            AcademicYear = Convert.ToString(row["AcademicYearID"]);

            ID = -1;
            // The student ID is taken from OGP_StudentID in this shape, with -1 when it is NULL.
            if (!Convert.IsDBNull(row["OGP_StudentID"]))
                ID = Convert.ToInt32(row["OGP_StudentID"]);
                        
            // GroupID is taken only from the parameter. There is no TeachingGroupID fallback, so
            // the default -1 stays -1.
            GroupID = groupID;

            CourseID = -1;
            // CourseID is required here, whereas the VA and EM copies treat it as optional.
            if (!Convert.IsDBNull(row["CourseID"]))
                CourseID = Convert.ToInt32(row["CourseID"]);

            EnrolmentID = -1;
            // EnrolmentID comes from OGP_EnrolmentID, with -1 when it is NULL.
            if (!Convert.IsDBNull(row["OGP_EnrolmentID"]))
                EnrolmentID = Convert.ToInt32(row["OGP_EnrolmentID"]);            

            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            CourseCode = "";
            if (!Convert.IsDBNull(row["CourseCode"]))
                CourseCode = Convert.ToString(row["CourseCode"]);

            CourseTitle = "";
            if (!Convert.IsDBNull(row["CourseTitle"]))
                CourseTitle = Convert.ToString(row["CourseTitle"]);

            // This shape names its completion column CompletionStatus; the value lands in the same
            // CompletionDescription field the other copies use.
            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionStatus"]))
                CompletionDescription = Convert.ToString(row["CompletionStatus"]);

            // IsWatchListed defaults to false. A bit column converts directly, and an integer
            // converts 0 to false and any other value to true.
            IsWatchListed = false;
            if (!Convert.IsDBNull(row["IsInWatchList"]))
                IsWatchListed = Convert.ToBoolean(row["IsInWatchList"]);

            
            // Each slot asks the category list for sequence N. An unknown sequence, an empty
            // SystemName, a missing column or a NULL all give "", so unconfigured slots up to 20
            // render blank instead of throwing. For example, slot 3 with SystemName S sets Cat3
            // from column S and CatInfo3 from S_Info.
            Cat1 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 1);
            CatInfo1 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 1);

            Cat2 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 2);
            CatInfo2 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 2);

            Cat3 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 3);
            CatInfo3 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 3);

            Cat4 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 4);
            CatInfo4 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 4);

            Cat5 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 5);
            CatInfo5 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 5);

            Cat6 =  GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 6);
            CatInfo6 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 6);

            Cat7 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 7);
            CatInfo7 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 7);

            Cat8 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 8);
            CatInfo8 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 8);

            Cat9 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 9);
            CatInfo9 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 9);

            Cat10 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 10);
            CatInfo10 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 10);

            Cat11 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 11);
            CatInfo11 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 11);

            Cat12 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 12);
            CatInfo12 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 12);

            Cat13 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 13);
            CatInfo13 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 13);

            Cat14 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 14);
            CatInfo14 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 14);

            Cat15 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 15);
            CatInfo15 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 15);

            Cat16 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 16);
            CatInfo16 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 16);
            
            Cat17 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 17);
            CatInfo17 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 17);

            Cat18 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 18);
            CatInfo18 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 18);

            Cat19 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 19);
            CatInfo19 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 19);

            Cat20 = GetDeltaCatEnrolValue(deltaCategoriesDTO, row, 20);
            CatInfo20 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 20);


            // Flag1 to Flag12 resolve through GetDeltaFlag and come back as bool; Flag13 to Flag18
            // resolve through GetDeltaTextFlag and stay strings. In both cases a missing flag or
            // column yields false or "".
            Flag1 = GetDeltaFlagValue(deltaFlagsDTO, row, 1);
            Flag2 = GetDeltaFlagValue(deltaFlagsDTO, row, 2);
            Flag3 = GetDeltaFlagValue(deltaFlagsDTO, row, 3);
            Flag4 = GetDeltaFlagValue(deltaFlagsDTO, row, 4);
            Flag5 = GetDeltaFlagValue(deltaFlagsDTO, row, 5);
            Flag6 = GetDeltaFlagValue(deltaFlagsDTO, row, 6);
            Flag7 = GetDeltaFlagValue(deltaFlagsDTO, row, 7);
            Flag8 = GetDeltaFlagValue(deltaFlagsDTO, row, 8);
            Flag9 = GetDeltaFlagValue(deltaFlagsDTO, row, 9);
            Flag10 = GetDeltaFlagValue(deltaFlagsDTO, row, 10);
            Flag11 = GetDeltaFlagValue(deltaFlagsDTO, row, 11);
            Flag12 = GetDeltaFlagValue(deltaFlagsDTO, row, 12);
            Flag13 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 13);
            Flag14 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 14);
            Flag15 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 15);
            Flag16 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 16);
            Flag17 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 17);
            Flag18 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 18);


            // The eight UserDefinedString columns are required and copied verbatim.
            UserDefinedString1 = "";
            if (!Convert.IsDBNull(row["UserDefinedString1"]))
                UserDefinedString1 = Convert.ToString(row["UserDefinedString1"]);

            UserDefinedString2 = "";
            if (!Convert.IsDBNull(row["UserDefinedString2"]))
                UserDefinedString2 = Convert.ToString(row["UserDefinedString2"]);

            UserDefinedString3 = "";
            if (!Convert.IsDBNull(row["UserDefinedString3"]))
                UserDefinedString3 = Convert.ToString(row["UserDefinedString3"]);

            UserDefinedString4 = "";
            if (!Convert.IsDBNull(row["UserDefinedString4"]))
                UserDefinedString4 = Convert.ToString(row["UserDefinedString4"]);

            UserDefinedString5 = "";
            if (!Convert.IsDBNull(row["UserDefinedString5"]))
                UserDefinedString5 = Convert.ToString(row["UserDefinedString5"]);

            UserDefinedString6 = "";
            if (!Convert.IsDBNull(row["UserDefinedString6"]))
                UserDefinedString6 = Convert.ToString(row["UserDefinedString6"]);

            UserDefinedString7 = "";
            if (!Convert.IsDBNull(row["UserDefinedString7"]))
                UserDefinedString7 = Convert.ToString(row["UserDefinedString7"]);

            UserDefinedString8 = "";
            if (!Convert.IsDBNull(row["UserDefinedString8"]))
                UserDefinedString8 = Convert.ToString(row["UserDefinedString8"]);

            // The two numbers are printed through decimal, so a non-numeric string throws
            // FormatException; NULL gives "".
            UserDefinedNumber = "";
            if (!Convert.IsDBNull(row["UserDefinedNumber"]))
                UserDefinedNumber = Convert.ToDecimal(row["UserDefinedNumber"]).ToString();

            UserDefinedNumber2 = "";
            if (!Convert.IsDBNull(row["UserDefinedNumber2"]))
                UserDefinedNumber2 = Convert.ToDecimal(row["UserDefinedNumber2"]).ToString();

            // When the value is present it is stored twice: as a date cut to midnight with .Date,
            // and as display text from the project's date-string extension.
            UserDefinedDateString = "";
            if (!Convert.IsDBNull(row["UserDefinedDate"]))
            {
                UserDefinedDate = Convert.ToDateTime(row["UserDefinedDate"]).Date;
                UserDefinedDateString = Convert.ToDateTime(row["UserDefinedDate"]).ToQuavaroDateString();
            }
        }

        /// <summary>
        /// Reads one Delta row per student. It reads no course, enrolment or academic-year columns;
        /// instead it adds the overall Delta score, its trend, and the latest data date and week.
        /// radioSelected, compared against DeltaViewOptionValuesEnum, chooses which suffixed column
        /// fills each CatN, while CatInfoN and CatTrendN are read in every mode. Both list
        /// arguments must be non-null.
        /// </summary>
        public void CopyDeltaRowStudent(DeltaCategoryListDTO deltaCategoriesDTO, DeltaFlagListDTO deltaFlagsDTO, int radioSelected, DataRow row, int groupID = -1)
        {
            ID = -1;
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            // GroupID comes only from the parameter, -1 by default.
            GroupID = groupID;

            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);
            
            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            IsWatchListed = false;
            if (!Convert.IsDBNull(row["IsInWatchList"]))
                IsWatchListed = Convert.ToBoolean(row["IsInWatchList"]);

            // Completion text comes from CompletionStatus, as in the enrolment copy.
            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionStatus"]))
                CompletionDescription = Convert.ToString(row["CompletionStatus"]);
            
            // The overall score and trend are copied as text, not parsed.
            DeltaOverallScore = "";
            if (!Convert.IsDBNull(row["DeltaScore_Overall"]))
                DeltaOverallScore = Convert.ToString(row["DeltaScore_Overall"]);

            DeltaOverallScoreTrend = "";
            if (!Convert.IsDBNull(row["DeltaScore_Overall_Trend"]))
                DeltaOverallScoreTrend = Convert.ToString(row["DeltaScore_Overall_Trend"]);

            // LatestDataDate is not reset; a NULL keeps the earlier value, DateTime.MinValue on a
            // new instance.
            if (!Convert.IsDBNull(row["Latest_Data_Date"]))
                LatestDataDate = Convert.ToDateTime(row["Latest_Data_Date"]);            

            // Here 0 rather than -1 is the value for a missing week.
            LatestDataWeek = 0;
            if (!Convert.IsDBNull(row["Latest_Data_Week"]))
                LatestDataWeek = Convert.ToInt32(row["Latest_Data_Week"]);

            // The enum values compared are 1, 2 and 3. Value 1 reads SystemName_Score, 2 reads
            // SystemName_Value and 3 reads SystemName_ScoreTrend. Any other value matches no
            // branch and leaves Cat1 to Cat20 as they were, null on a new instance.
            if (radioSelected == (int)DeltaViewOptionValuesEnum.ShowDeltaScores)
            {
                Cat1 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 1);
                Cat2 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 2);
                Cat3 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 3);
                Cat4 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 4);
                Cat5 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 5);
                Cat6 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 6);
                Cat7 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 7);
                Cat8 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 8);
                Cat9 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 9);
                Cat10 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 10);
                Cat11 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 11);
                Cat12 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 12);
                Cat13 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 13);
                Cat14 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 14);
                Cat15 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 15);
                Cat16 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 16);
                Cat17 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 17);
                Cat18 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 18);
                Cat19 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 19);
                Cat20 = GetDeltaCatStudentScore(deltaCategoriesDTO, row, 20);
            }
            else if (radioSelected == (int)DeltaViewOptionValuesEnum.ShowAllCategoryValues)
            {
                // ShowAllCategoryValues reads the _Value columns, so SystemName S gives column
                // S_Value.
                Cat1 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 1);
                Cat2 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 2);
                Cat3 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 3);
                Cat4 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 4);
                Cat5 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 5);
                Cat6 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 6);
                Cat7 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 7);
                Cat8 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 8);
                Cat9 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 9);
                Cat10 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 10);
                Cat11 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 11);
                Cat12 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 12);
                Cat13 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 13);
                Cat14 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 14);
                Cat15 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 15);
                Cat16 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 16);
                Cat17 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 17);
                Cat18 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 18);
                Cat19 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 19);
                Cat20 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 20);
            }
            else if (radioSelected == (int)DeltaViewOptionValuesEnum.ShowChanges)
            {
                // ShowChanges reads the _ScoreTrend column, the same one the CatTrend slots read
                // below, so in this mode CatN and CatTrendN carry the same text.
                Cat1 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 1);
                Cat2 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 2);
                Cat3 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 3);
                Cat4 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 4);
                Cat5 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 5);
                Cat6 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 6);
                Cat7 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 7);
                Cat8 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 8);
                Cat9 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 9);
                Cat10 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 10);
                Cat11 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 11);
                Cat12 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 12);
                Cat13 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 13);
                Cat14 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 14);
                Cat15 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 15);
                Cat16 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 16);
                Cat17 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 17);
                Cat18 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 18);
                Cat19 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 19);
                Cat20 = GetDeltaCatStudentChange(deltaCategoriesDTO, row, 20);
            }
            

            // CatInfoN is filled in every mode from SystemName_Info, independently of
            // radioSelected.
            CatInfo1 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 1);

            CatInfo2 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 2);

            CatInfo3 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 3);

            CatInfo4 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 4);

            CatInfo5 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 5);

            CatInfo6 =  GetDeltaCatInfoValue(deltaCategoriesDTO, row, 6);

            CatInfo7 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 7);

            CatInfo8 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 8);

            CatInfo9 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 9);

            CatInfo10 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 10);

            CatInfo11 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 11);

            CatInfo12 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 12);

            CatInfo13 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 13);

            CatInfo14 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 14);

            CatInfo15 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 15);

            CatInfo16 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 16);
            
            CatInfo17 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 17);

            CatInfo18 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 18);
            
            CatInfo19 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 19);

            CatInfo20 = GetDeltaCatInfoValue(deltaCategoriesDTO, row, 20);



            // CatTrendN is filled in every mode from SystemName_ScoreTrend; the enrolment copy
            // does not set these fields.
            CatTrend1 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 1);

            CatTrend2 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 2);

            CatTrend3 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 3);

            CatTrend4 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 4);

            CatTrend5 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 5);

            CatTrend6 =  GetDeltaCatTrendValue(deltaCategoriesDTO, row, 6);

            CatTrend7 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 7);

            CatTrend8 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 8);

            CatTrend9 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 9);

            CatTrend10 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 10);

            CatTrend11 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 11);

            CatTrend12 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 12);

            CatTrend13 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 13);

            CatTrend14 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 14);

            CatTrend15 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 15);

            CatTrend16 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 16);
            
            CatTrend17 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 17);

            CatTrend18 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 18);
            
            CatTrend19 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 19);

            CatTrend20 = GetDeltaCatTrendValue(deltaCategoriesDTO, row, 20);


            // Flags are read exactly as in CopyDeltaRowEnrolment: bool for 1 to 12, text for 13 to
            // 18.
            Flag1 = GetDeltaFlagValue(deltaFlagsDTO, row, 1);
            Flag2 = GetDeltaFlagValue(deltaFlagsDTO, row, 2);
            Flag3 = GetDeltaFlagValue(deltaFlagsDTO, row, 3);
            Flag4 = GetDeltaFlagValue(deltaFlagsDTO, row, 4);
            Flag5 = GetDeltaFlagValue(deltaFlagsDTO, row, 5);
            Flag6 = GetDeltaFlagValue(deltaFlagsDTO, row, 6);
            Flag7 = GetDeltaFlagValue(deltaFlagsDTO, row, 7);
            Flag8 = GetDeltaFlagValue(deltaFlagsDTO, row, 8);
            Flag9 = GetDeltaFlagValue(deltaFlagsDTO, row, 9);
            Flag10 = GetDeltaFlagValue(deltaFlagsDTO, row, 10);
            Flag11 = GetDeltaFlagValue(deltaFlagsDTO, row, 11);
            Flag12 = GetDeltaFlagValue(deltaFlagsDTO, row, 12);

            Flag13 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 13);
            Flag14 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 14);
            Flag15 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 15);
            Flag16 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 16);
            Flag17 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 17);
            Flag18 = GetDeltaFlagTextValue(deltaFlagsDTO, row, 18);


            // The user-defined strings, numbers and date use the same required columns and
            // conversions as the enrolment copy.
            UserDefinedString1 = "";
            if (!Convert.IsDBNull(row["UserDefinedString1"]))
                UserDefinedString1 = Convert.ToString(row["UserDefinedString1"]);

            UserDefinedString2 = "";
            if (!Convert.IsDBNull(row["UserDefinedString2"]))
                UserDefinedString2 = Convert.ToString(row["UserDefinedString2"]);

            UserDefinedString3 = "";
            if (!Convert.IsDBNull(row["UserDefinedString3"]))
                UserDefinedString3 = Convert.ToString(row["UserDefinedString3"]);

            UserDefinedString4 = "";
            if (!Convert.IsDBNull(row["UserDefinedString4"]))
                UserDefinedString4 = Convert.ToString(row["UserDefinedString4"]);

            UserDefinedString5 = "";
            if (!Convert.IsDBNull(row["UserDefinedString5"]))
                UserDefinedString5 = Convert.ToString(row["UserDefinedString5"]);

            UserDefinedString6 = "";
            if (!Convert.IsDBNull(row["UserDefinedString6"]))
                UserDefinedString6 = Convert.ToString(row["UserDefinedString6"]);

            UserDefinedString7 = "";
            if (!Convert.IsDBNull(row["UserDefinedString7"]))
                UserDefinedString7 = Convert.ToString(row["UserDefinedString7"]);

            UserDefinedString8 = "";
            if (!Convert.IsDBNull(row["UserDefinedString8"]))
                UserDefinedString8 = Convert.ToString(row["UserDefinedString8"]);

            UserDefinedNumber = "";
            if (!Convert.IsDBNull(row["UserDefinedNumber"]))
                UserDefinedNumber = Convert.ToDecimal(row["UserDefinedNumber"]).ToString();

            UserDefinedNumber2 = "";
            if (!Convert.IsDBNull(row["UserDefinedNumber2"]))
                UserDefinedNumber2 = Convert.ToDecimal(row["UserDefinedNumber2"]).ToString();

            // As in the enrolment copy, the date is stored both cut to midnight and as display
            // text.
            UserDefinedDateString = "";
            if (!Convert.IsDBNull(row["UserDefinedDate"]))
            {
                UserDefinedDate = Convert.ToDateTime(row["UserDefinedDate"]).Date;
                UserDefinedDateString = Convert.ToDateTime(row["UserDefinedDate"]).ToQuavaroDateString();
            }

        }
        
        /// <summary>
        /// Reads the identity and course text of a VA row for Delta screens. It reads no value
        /// figures, no dates other than DOB, and neither AcademicYear nor CourseID. It clears
        /// EM_Type and OutcomeDescription and copies VA_Type and Cohort. Every column it reads
        /// except TeachingGroupID is required.
        /// </summary>
        public void CopyDeltaRowVA(DataRow row, int groupID = -1)
        {
            ID = -1;
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            // Same group rule as the other VA copies: -1 falls back to TeachingGroupID when that
            // column exists and is not NULL.
            GroupID = groupID;
            if (groupID == -1)
            {
                if (row.Table.Columns.Contains("TeachingGroupID"))
                {
                    if (!Convert.IsDBNull(row["TeachingGroupID"]))
                        GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                }
            }
            

            // EnrolmentID and StudentRef are required here.
            EnrolmentID = -1;
            if (!Convert.IsDBNull(row["EnrolmentID"]))
                EnrolmentID = Convert.ToInt32(row["EnrolmentID"]);

            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            Age = "";
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                Age = Convert.ToString(row["AgeOn31Aug"]);

            // DOB is not reset; a NULL keeps the earlier value.
            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);

            Ethnicity = "";
            if (!Convert.IsDBNull(row["Ethnicity"]))
                Ethnicity = Convert.ToString(row["Ethnicity"]);

            // Group, course and aim text columns are all required in this shape.
            GroupCode = "";
            if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                GroupCode = Convert.ToString(row["TeachingGroupCode"]);

            GroupTitle = "";
            if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);

            CourseCode = "";
            if (!Convert.IsDBNull(row["CourseCode"]))
                CourseCode = Convert.ToString(row["CourseCode"]);

            CourseTitle = "";
            if (!Convert.IsDBNull(row["CourseTitle"]))
                CourseTitle = Convert.ToString(row["CourseTitle"]);

            LearningAimRef = "";
            if (!Convert.IsDBNull(row["LearningAimRef"]))
                LearningAimRef = Convert.ToString(row["LearningAimRef"]);

            LearningAimTitle = "";
            if (!Convert.IsDBNull(row["LearningAimTitle"]))
                LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);

            // OutcomeDescription is an EM field and is cleared; completion text is read as usual.
            OutcomeDescription = "";
            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionDescription"]))
                CompletionDescription = Convert.ToString(row["CompletionDescription"]);


            // EM_Type is cleared and VA_Type read, the reverse of the EM copies.
            EM_Type = "";
            VA_Type = "";
            if (!Convert.IsDBNull(row["VA_Type"]))
                VA_Type = Convert.ToString(row["VA_Type"]);
            
            // Cohort is required and copied as text.
            Cohort = "";
            if (!Convert.IsDBNull(row["Cohort"]))
                Cohort = Convert.ToString(row["Cohort"]);


        }

        /// <summary>
        /// Convenience overload passing -1 as the group, so TeachingGroupID is used when present.
        /// </summary>
        public void CopyDataRowEM(DataRow row, string academicYear)
        {
            this.CopyDataRowEM(row, -1, academicYear);
        }

        /// <summary>
        /// Reads one EM row. Nearly every column is optional through Columns.Contains, so one
        /// method serves several query shapes. The unguarded ones are ID, CurrentYear, StudentRef,
        /// AgeOn31Aug, DOB, Forenames, Surname, Gender, EngMatType and PriorAttainment_KS4, plus
        /// endpoints when CappedPoints is absent. Several fields have two possible source columns,
        /// chosen by column presence. The four indicator keys at the end use progress values read
        /// earlier, so those reads must stay above the indicator code.
        /// </summary>
        public void CopyDataRowEM(DataRow row, int groupID, string academicYear)
        {
            // Same 1000 base as CopyDataRowVA. Here the four keys subtract IYProgressMostRecent,
            // CumulativeIYProgressMostRecent, CappedProgress and CumulativeCappedProgress.
            const int MAX_GRADE_POINTS = 1000;

            ID = -1;
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            // EnrolmentID is optional in this shape, unlike in the VA copy.
            EnrolmentID = -1;
            if (row.Table.Columns.Contains("EnrolmentID"))
            {
                if (!Convert.IsDBNull(row["EnrolmentID"]))
                    EnrolmentID = Convert.ToInt32(row["EnrolmentID"]);
            }
            
            // Defaults to true when the column is absent or NULL, as in the VA copy.
            IsStudentInSync = true;
            if (row.Table.Columns.Contains("IsStudentInSync"))
            {
                if (!Convert.IsDBNull(row["IsStudentInSync"]))
                    IsStudentInSync = Convert.ToBoolean(row["IsStudentInSync"]);
            }
            
            // A group value other than -1 from the caller wins; otherwise TeachingGroupID fills it
            // when present.
            GroupID = groupID;
            if (groupID == -1)
            {
                if (row.Table.Columns.Contains("TeachingGroupID"))
                {
                    if (!Convert.IsDBNull(row["TeachingGroupID"]))
                        GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                }
            }

            DepartmentName = "";
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
            }
            
            // AcademicYear comes from the parameter.
            AcademicYear = academicYear;

            // Cohort is always "" for EM rows; no column is read for it.
            Cohort = "";

            // CurrentYear is required, and only the EM copies set it.
            CurrentYear = "";
            if (!Convert.IsDBNull(row["CurrentYear"]))
                CurrentYear = Convert.ToString(row["CurrentYear"]);

            // StudentRef, AgeOn31Aug, Forenames, Surname and Gender are required even in this
            // otherwise tolerant method.
            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            Age = "";
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                Age = Convert.ToString(row["AgeOn31Aug"]);

            // DOB is not reset; a NULL keeps the earlier value.
            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);

            // Ethnicity is optional here, though the VA copies require it.
            Ethnicity = "";
            if (row.Table.Columns.Contains("Ethnicity"))
            {
                if (!Convert.IsDBNull(row["Ethnicity"]))
                    Ethnicity = Convert.ToString(row["Ethnicity"]);
            }

            // Dates are optional and not reset. An absent column or a NULL keeps the earlier
            // value, DateTime.MinValue on a new instance.
            if (row.Table.Columns.Contains("StartDate"))
            {
                if (!Convert.IsDBNull(row["StartDate"]))
                    StartDate = Convert.ToDateTime(row["StartDate"]);
            }

            if (row.Table.Columns.Contains("PlannedEndDate"))
            {
                if (!Convert.IsDBNull(row["PlannedEndDate"]))
                    PlannedEndDate = Convert.ToDateTime(row["PlannedEndDate"]);
            }
            
            if (row.Table.Columns.Contains("ActualEndDate"))
            {
                if (!Convert.IsDBNull(row["ActualEndDate"]))
                    ActualEndDate = Convert.ToDateTime(row["ActualEndDate"]);
            }

            // NVQLevel is read from NotionalNVQLevel in this shape, not from an NVQLevel column.
            NVQLevel = "";
            if (row.Table.Columns.Contains("NotionalNVQLevel"))
            {
                if (!Convert.IsDBNull(row["NotionalNVQLevel"]))
                    NVQLevel = Convert.ToString(row["NotionalNVQLevel"]);
            }

            // Group, course and aim columns are each optional, blank or -1 when missing.
            GroupCode = "";
            if (row.Table.Columns.Contains("TeachingGroupCode"))
            {
                if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                    GroupCode = Convert.ToString(row["TeachingGroupCode"]);
            }

            GroupTitle = "";
            if (row.Table.Columns.Contains("TeachingGroupTitle"))
            {
                if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                    GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);
            }

            CourseID = -1;
            if (row.Table.Columns.Contains("CourseID"))
            {
                if (!Convert.IsDBNull(row["CourseID"]))
                    CourseID = Convert.ToInt32(row["CourseID"]);
            }

            CourseCode = "";
            if (row.Table.Columns.Contains("CourseCode"))
            {
                if (!Convert.IsDBNull(row["CourseCode"]))
                    CourseCode = Convert.ToString(row["CourseCode"]);
            }

            CourseTitle = "";
            if (row.Table.Columns.Contains("CourseTitle"))
            {
                if (!Convert.IsDBNull(row["CourseTitle"]))
                    CourseTitle = Convert.ToString(row["CourseTitle"]);
            }

            LearningAimRef = "";
            if (row.Table.Columns.Contains("LearningAimRef"))
            {
                if (!Convert.IsDBNull(row["LearningAimRef"]))
                    LearningAimRef = Convert.ToString(row["LearningAimRef"]);
            }

            LearningAimTitle = "";
            if (row.Table.Columns.Contains("LearningAimTitle"))
            {
                if (!Convert.IsDBNull(row["LearningAimTitle"]))
                    LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);
            }

            // Completion text is optional here.
            CompletionDescription = "";
            if (row.Table.Columns.Contains("CompletionDescription"))
            {
                if (!Convert.IsDBNull(row["CompletionDescription"]))
                    CompletionDescription = Convert.ToString(row["CompletionDescription"]);
            }

            // Only the EM copies fill CompletionID from a column, and they keep it as text.
            CompletionID = "";
            if (row.Table.Columns.Contains("CompletionID"))
            {
                if (!Convert.IsDBNull(row["CompletionID"]))
                    CompletionID = Convert.ToString(row["CompletionID"]);
            }

            // Point figures go through decimal, so a stored 5.00 prints "5.00" in the current
            // culture.
            StartPoints = "";
            if (row.Table.Columns.Contains("StartPoints"))
            {
                if (!Convert.IsDBNull(row["StartPoints"]))
                    StartPoints = Convert.ToDecimal(row["StartPoints"]).ToString();
            }

            // Text and decimal are reset and filled together, so IYProgressMostRecent is ""
            // exactly when IYProgressMostRecentDec is null. The first indicator key below tests
            // the text and subtracts the decimal.
            IYProgressMostRecent = "";
            IYProgressMostRecentDec = null;
            if (row.Table.Columns.Contains("IYProgressMostRecent"))
            {
                if (!Convert.IsDBNull(row["IYProgressMostRecent"]))
                {
                    IYProgressMostRecent = Convert.ToDecimal(row["IYProgressMostRecent"]).ToString();
                    IYProgressMostRecentDec = Convert.ToDecimal(row["IYProgressMostRecent"]);
                }
            }

            // CappedProgress is paired with its decimal the same way, and it feeds the
            // enrolment-grade indicator key.
            CappedProgressDec = null;
            CappedProgress = "";
            if (row.Table.Columns.Contains("CappedProgress"))
            {
                if (!Convert.IsDBNull(row["CappedProgress"]))
                {
                    CappedProgress = Convert.ToDecimal(row["CappedProgress"]).ToString();
                    CappedProgressDec = Convert.ToDecimal(row["CappedProgress"]);
                }
            }

            // InitialStart is a decimal printed as text.
            InitialStart = "";
            if (row.Table.Columns.Contains("InitialStart"))
            {
                if (!Convert.IsDBNull(row["InitialStart"]))
                    InitialStart = Convert.ToDecimal(row["InitialStart"]).ToString();
            }

            // The cumulative start info, grade and qualification type are copied with ToString,
            // without conversion.
            CumulativeStartInfo = "";
            if (row.Table.Columns.Contains("CumulativeStartInfo"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartInfo"]))
                    CumulativeStartInfo = row["CumulativeStartInfo"].ToString();
            }

            CumulativeStartQOE_HighestGrade = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestGrade"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartQOE_HighestGrade"]))
                    CumulativeStartQOE_HighestGrade = row["CumulativeStartQOE_HighestGrade"].ToString();
            }

            CumulativeStartQOE_HighestQualType = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestQualType"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartQOE_HighestQualType"]))
                    CumulativeStartQOE_HighestQualType = row["CumulativeStartQOE_HighestQualType"].ToString();
            }

            // Cumulative progress and maximum potential progress are printed through decimal.
            CumulativeProgress = "";
            if (row.Table.Columns.Contains("CumulativeProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeProgress"]))
                    CumulativeProgress = Convert.ToDecimal(row["CumulativeProgress"]).ToString();
            }

            CumulativeMaxPotentialProgress = "";
            if (row.Table.Columns.Contains("CumulativeMaxPotentialProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeMaxPotentialProgress"]))
                    CumulativeMaxPotentialProgress = Convert.ToDecimal(row["CumulativeMaxPotentialProgress"]).ToString();
            }

            // The text and the decimal are filled together from one value. The cumulative
            // indicator key tests the text and subtracts the decimal.
            CumulativeIYProgressMostRecent = "";
            if (row.Table.Columns.Contains("CumulativeIYProgressMostRecent"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgressMostRecent"]))
                {
                    CumulativeIYProgressMostRecent = Convert.ToDecimal(row["CumulativeIYProgressMostRecent"]).ToString();
                    CumulativeIYProgressMostRecentDec = Convert.ToDecimal(row["CumulativeIYProgressMostRecent"]);
                }
            }

            // The cumulative capped progress follows the same pattern and feeds the cumulative
            // enrolment-grade key.
            CumulativeCappedProgress = "";
            if (row.Table.Columns.Contains("CumulativeCappedProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeCappedProgress"]))
                {
                    CumulativeCappedProgress = Convert.ToDecimal(row["CumulativeCappedProgress"]).ToString();
                    CumulativeCappedProgressDec = Convert.ToDecimal(row["CumulativeCappedProgress"]);
                }
            }

            // CumulativeTargetGrade is copied as text, while target and start points go through
            // decimal.
            CumulativeTargetGrade = "";
            if (row.Table.Columns.Contains("CumulativeTargetGrade"))
            {
                if (!Convert.IsDBNull(row["CumulativeTargetGrade"]))
                    CumulativeTargetGrade = row["CumulativeTargetGrade"].ToString();
            }

            CumulativeTargetPoints = "";
            if (row.Table.Columns.Contains("CumulativeTargetPoints"))
            {
                if (!Convert.IsDBNull(row["CumulativeTargetPoints"]))
                    CumulativeTargetPoints = Convert.ToDecimal(row["CumulativeTargetPoints"]).ToString();
            }

            CumulativeStartPoints = "";
            if (row.Table.Columns.Contains("CumulativeStartPoints"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartPoints"]))
                    CumulativeStartPoints = Convert.ToDecimal(row["CumulativeStartPoints"]).ToString();
            }

            // Each of the twelve CumulativeIYProgressN columns is optional on its own, so a row
            // may carry only some of them. Present values print through decimal, so 3.50 becomes
            // "3.50".
            CumulativeIYProgress1 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress1"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress1"]))
                    CumulativeIYProgress1 = Convert.ToDecimal(row["CumulativeIYProgress1"]).ToString();
            }

            CumulativeIYProgress2 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress2"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress2"]))
                    CumulativeIYProgress2 = Convert.ToDecimal(row["CumulativeIYProgress2"]).ToString();
            }

            CumulativeIYProgress3 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress3"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress3"]))
                    CumulativeIYProgress3 = Convert.ToDecimal(row["CumulativeIYProgress3"]).ToString();
            }

            CumulativeIYProgress4 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress4"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress4"]))
                    CumulativeIYProgress4 = Convert.ToDecimal(row["CumulativeIYProgress4"]).ToString();
            }

            CumulativeIYProgress5 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress5"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress5"]))
                    CumulativeIYProgress5 = Convert.ToDecimal(row["CumulativeIYProgress5"]).ToString();
            }

            CumulativeIYProgress6 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress6"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress6"]))
                    CumulativeIYProgress6 = Convert.ToDecimal(row["CumulativeIYProgress6"]).ToString();
            }

            CumulativeIYProgress7 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress7"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress7"]))
                    CumulativeIYProgress7 = Convert.ToDecimal(row["CumulativeIYProgress7"]).ToString();
            }

            CumulativeIYProgress8 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress8"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress8"]))
                    CumulativeIYProgress8 = Convert.ToDecimal(row["CumulativeIYProgress8"]).ToString();
            }

            CumulativeIYProgress9 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress9"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress9"]))
                    CumulativeIYProgress9 = Convert.ToDecimal(row["CumulativeIYProgress9"]).ToString();
            }

            CumulativeIYProgress10 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress10"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress10"]))
                    CumulativeIYProgress10 = Convert.ToDecimal(row["CumulativeIYProgress10"]).ToString();
            }

            CumulativeIYProgress11 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress11"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress11"]))
                    CumulativeIYProgress11 = Convert.ToDecimal(row["CumulativeIYProgress11"]).ToString();
            }

            CumulativeIYProgress12 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress12"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgress12"]))
                    CumulativeIYProgress12 = Convert.ToDecimal(row["CumulativeIYProgress12"]).ToString();
            }

            // StartPointsInfo is copied with ToString.
            StartPointsInfo = "";
            if (row.Table.Columns.Contains("StartPointsInfo"))
            {
                if (!Convert.IsDBNull(row["StartPointsInfo"]))
                    StartPointsInfo = row["StartPointsInfo"].ToString();
            }
            
            // OverrideStartGrade is read from OGHighestPreviousGCSEGrade, QoEStartGrade from
            // StartQOE_HighestGrade and StartQualType from StartQOE_HighestQualType. Each is
            // optional and copied as text.
            OverrideStartGrade = "";
            if (row.Table.Columns.Contains("OGHighestPreviousGCSEGrade"))
            {
                if (!Convert.IsDBNull(row["OGHighestPreviousGCSEGrade"]))
                    OverrideStartGrade = row["OGHighestPreviousGCSEGrade"].ToString();
            }
            
            QoEStartGrade = "";
            if (row.Table.Columns.Contains("StartQOE_HighestGrade"))
            {
                if (!Convert.IsDBNull(row["StartQOE_HighestGrade"]))
                    QoEStartGrade = row["StartQOE_HighestGrade"].ToString();
            }
            
            
            StartQualType = "";
            if (row.Table.Columns.Contains("StartQOE_HighestQualType"))
            {
                if (!Convert.IsDBNull(row["StartQOE_HighestQualType"]))
                    StartQualType = row["StartQOE_HighestQualType"].ToString();
            }
            
            
            // StartInfo is optional text.
            StartInfo = "";
            if (row.Table.Columns.Contains("StartInfo"))
            {
                if (!Convert.IsDBNull(row["StartInfo"]))
                    StartInfo = Convert.ToString(row["StartInfo"]);
            }

            // MaximumAvailablePoints wins whenever that column exists, even if it is NULL;
            // Enr_MaxPts is consulted only when the first column is absent. A row with
            // MaximumAvailablePoints NULL and Enr_MaxPts 8 yields "".
            MaximumAvailablePoints = "";
            if (row.Table.Columns.Contains("MaximumAvailablePoints"))
            {
                if (!Convert.IsDBNull(row["MaximumAvailablePoints"]))
                    MaximumAvailablePoints = Convert.ToDecimal(row["MaximumAvailablePoints"]).ToString();
            }
            else if (row.Table.Columns.Contains("Enr_MaxPts"))
            {
                if (!Convert.IsDBNull(row["Enr_MaxPts"]))
                    MaximumAvailablePoints = Convert.ToDecimal(row["Enr_MaxPts"]).ToString();
            }


            // MaxPotentialProgress is printed through decimal when present.
            MaxPotentialProgress = "";
            if (row.Table.Columns.Contains("MaxPotentialProgress"))
            {
                if (!Convert.IsDBNull(row["MaxPotentialProgress"]))
                    MaxPotentialProgress = Convert.ToDecimal(row["MaxPotentialProgress"]).ToString();
            }
 
            // TargetGrade is text, while TargetPoints below goes through decimal.
            TargetGrade = "";
            if (row.Table.Columns.Contains("TargetGrade"))
            {
                if (!Convert.IsDBNull(row["TargetGrade"]))
                    TargetGrade = row["TargetGrade"].ToString();
            }
            
            TargetPoints = "";
            if (row.Table.Columns.Contains("TargetPoints"))
            {
                if (!Convert.IsDBNull(row["TargetPoints"]))
                    TargetPoints = Convert.ToDecimal(row["TargetPoints"]).ToString();
            }
                        
            // Grades come from IYGradeN here, not PointN_Grade as in the VA copy; each of the
            // twelve columns is optional.
            Grade1 = "";
            if (row.Table.Columns.Contains("IYGrade1"))
            {
                if (!Convert.IsDBNull(row["IYGrade1"]))
                    Grade1 = Convert.ToString(row["IYGrade1"]);
            }
            
            Grade2 = "";
            if (row.Table.Columns.Contains("IYGrade2"))
            {
                if (!Convert.IsDBNull(row["IYGrade2"]))
                    Grade2 = Convert.ToString(row["IYGrade2"]);
            }
           
            Grade3 = "";
            if (row.Table.Columns.Contains("IYGrade3"))
            {
                if (!Convert.IsDBNull(row["IYGrade3"]))
                    Grade3 = Convert.ToString(row["IYGrade3"]);
            }
           
            Grade4 = "";
            if (row.Table.Columns.Contains("IYGrade4"))
            {
                if (!Convert.IsDBNull(row["IYGrade4"]))
                    Grade4 = Convert.ToString(row["IYGrade4"]);
            }

            Grade5 = "";
            if (row.Table.Columns.Contains("IYGrade5"))
            {
                if (!Convert.IsDBNull(row["IYGrade5"]))
                    Grade5 = Convert.ToString(row["IYGrade5"]);
            }

            Grade6 = "";
            if (row.Table.Columns.Contains("IYGrade6"))
            {
                if (!Convert.IsDBNull(row["IYGrade6"]))
                    Grade6 = Convert.ToString(row["IYGrade6"]);
            }

            Grade7 = "";
            if (row.Table.Columns.Contains("IYGrade7"))
            {
                if (!Convert.IsDBNull(row["IYGrade7"]))
                    Grade7 = Convert.ToString(row["IYGrade7"]);
            }

            Grade8 = "";
            if (row.Table.Columns.Contains("IYGrade8"))
            {
                if (!Convert.IsDBNull(row["IYGrade8"]))
                    Grade8 = Convert.ToString(row["IYGrade8"]);
            }

            Grade9 = "";
            if (row.Table.Columns.Contains("IYGrade9"))
            {
                if (!Convert.IsDBNull(row["IYGrade9"]))
                    Grade9 = Convert.ToString(row["IYGrade9"]);
            }
            
            Grade10 = "";
            if (row.Table.Columns.Contains("IYGrade10"))
            {
                if (!Convert.IsDBNull(row["IYGrade10"]))
                    Grade10 = Convert.ToString(row["IYGrade10"]);
            }
            
            Grade11 = "";
            if (row.Table.Columns.Contains("IYGrade11"))
            {
                if (!Convert.IsDBNull(row["IYGrade11"]))
                    Grade11 = Convert.ToString(row["IYGrade11"]);
            }
            
            Grade12 = "";
            if (row.Table.Columns.Contains("IYGrade12"))
            {
                if (!Convert.IsDBNull(row["IYGrade12"]))
                    Grade12 = Convert.ToString(row["IYGrade12"]);
            }


            // Notes and effort descriptions use the same PointN_ column names as the VA copy, but
            // each one is optional here.
            Notes1 = "";
            if (row.Table.Columns.Contains("Point1_Notes"))
            {
                if (!Convert.IsDBNull(row["Point1_Notes"]))
                    Notes1 = Convert.ToString(row["Point1_Notes"]);
            }

            Notes2 = "";
            if (row.Table.Columns.Contains("Point2_Notes"))
            {
                if (!Convert.IsDBNull(row["Point2_Notes"]))
                    Notes2 = Convert.ToString(row["Point2_Notes"]);
            }

            Notes3 = "";
            if (row.Table.Columns.Contains("Point3_Notes"))
            {
                if (!Convert.IsDBNull(row["Point3_Notes"]))
                    Notes3 = Convert.ToString(row["Point3_Notes"]);
            }

            Notes4 = "";
            if (row.Table.Columns.Contains("Point4_Notes"))
            {
                if (!Convert.IsDBNull(row["Point4_Notes"]))
                    Notes4 = Convert.ToString(row["Point4_Notes"]);
            }

            Notes5 = "";
            if (row.Table.Columns.Contains("Point5_Notes"))
            {
                if (!Convert.IsDBNull(row["Point5_Notes"]))
                    Notes5 = Convert.ToString(row["Point5_Notes"]);
            }

            Notes6 = "";
            if (row.Table.Columns.Contains("Point6_Notes"))
            {
                if (!Convert.IsDBNull(row["Point6_Notes"]))
                    Notes6 = Convert.ToString(row["Point6_Notes"]);
            }

            Notes7 = "";
            if (row.Table.Columns.Contains("Point7_Notes"))
            {
                if (!Convert.IsDBNull(row["Point7_Notes"]))
                    Notes7 = Convert.ToString(row["Point7_Notes"]);
            }

            Notes8 = "";
            if (row.Table.Columns.Contains("Point8_Notes"))
            {
                if (!Convert.IsDBNull(row["Point8_Notes"]))
                    Notes8 = Convert.ToString(row["Point8_Notes"]);
            }

            Notes9 = "";
            if (row.Table.Columns.Contains("Point9_Notes"))
            {
                if (!Convert.IsDBNull(row["Point9_Notes"]))
                    Notes9 = Convert.ToString(row["Point9_Notes"]);
            }

            Notes10 = "";
            if (row.Table.Columns.Contains("Point10_Notes"))
            {
                if (!Convert.IsDBNull(row["Point10_Notes"]))
                    Notes10 = Convert.ToString(row["Point10_Notes"]);
            }

            Notes11 = "";
            if (row.Table.Columns.Contains("Point11_Notes"))
            {
                if (!Convert.IsDBNull(row["Point11_Notes"]))
                    Notes11 = Convert.ToString(row["Point11_Notes"]);
            }

            Notes12 = "";
            if (row.Table.Columns.Contains("Point12_Notes"))
            {
                if (!Convert.IsDBNull(row["Point12_Notes"]))
                    Notes12 = Convert.ToString(row["Point12_Notes"]);
            }

            // EffortGradeN holds the PointN_EffortDescription text when that column exists.
            EffortGrade1 = "";
            if (row.Table.Columns.Contains("Point1_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point1_EffortDescription"]))
                    EffortGrade1 = Convert.ToString(row["Point1_EffortDescription"]);
            }

            EffortGrade2 = "";
            if (row.Table.Columns.Contains("Point2_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point2_EffortDescription"]))
                    EffortGrade2 = Convert.ToString(row["Point2_EffortDescription"]);
            }

            EffortGrade3 = "";
            if (row.Table.Columns.Contains("Point3_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point3_EffortDescription"]))
                    EffortGrade3 = Convert.ToString(row["Point3_EffortDescription"]);
            }

            EffortGrade4 = "";
            if (row.Table.Columns.Contains("Point4_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point4_EffortDescription"]))
                    EffortGrade4 = Convert.ToString(row["Point4_EffortDescription"]);
            }

            EffortGrade5 = "";
            if (row.Table.Columns.Contains("Point5_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point5_EffortDescription"]))
                    EffortGrade5 = Convert.ToString(row["Point5_EffortDescription"]);
            }

            EffortGrade6 = "";
            if (row.Table.Columns.Contains("Point6_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point6_EffortDescription"]))
                    EffortGrade6 = Convert.ToString(row["Point6_EffortDescription"]);
            }

            EffortGrade7 = "";
            if (row.Table.Columns.Contains("Point7_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point7_EffortDescription"]))
                    EffortGrade7 = Convert.ToString(row["Point7_EffortDescription"]);
            }

            EffortGrade8 = "";
            if (row.Table.Columns.Contains("Point8_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point8_EffortDescription"]))
                    EffortGrade8 = Convert.ToString(row["Point8_EffortDescription"]);
            }

            EffortGrade9 = "";
            if (row.Table.Columns.Contains("Point9_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point9_EffortDescription"]))
                    EffortGrade9 = Convert.ToString(row["Point9_EffortDescription"]);
            }

            EffortGrade10 = "";
            if (row.Table.Columns.Contains("Point10_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point10_EffortDescription"]))
                    EffortGrade10 = Convert.ToString(row["Point10_EffortDescription"]);
            }

            EffortGrade11 = "";
            if (row.Table.Columns.Contains("Point11_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point11_EffortDescription"]))
                    EffortGrade11 = Convert.ToString(row["Point11_EffortDescription"]);
            }

            EffortGrade12 = "";
            if (row.Table.Columns.Contains("Point12_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point12_EffortDescription"]))
                    EffortGrade12 = Convert.ToString(row["Point12_EffortDescription"]);
            }
            
            // Points come from IYPointsN and are copied as raw text, without a decimal conversion.
            Points1 = "";
            if (row.Table.Columns.Contains("IYPoints1"))
            {
                if (!Convert.IsDBNull(row["IYPoints1"]))
                    Points1 = Convert.ToString(row["IYPoints1"]);
            }
            
            Points2 = "";
            if (row.Table.Columns.Contains("IYPoints2"))
            {
                if (!Convert.IsDBNull(row["IYPoints2"]))
                    Points2 = Convert.ToString(row["IYPoints2"]);
            }
           
            Points3 = "";
            if (row.Table.Columns.Contains("IYPoints3"))
            {
                if (!Convert.IsDBNull(row["IYPoints3"]))
                    Points3 = Convert.ToString(row["IYPoints3"]);
            }
           
            Points4 = "";
            if (row.Table.Columns.Contains("IYPoints4"))
            {
                if (!Convert.IsDBNull(row["IYPoints4"]))
                    Points4 = Convert.ToString(row["IYPoints4"]);
            }
            
            Points5 = "";
            if (row.Table.Columns.Contains("IYPoints5"))
            {
                if (!Convert.IsDBNull(row["IYPoints5"]))
                    Points5 = Convert.ToString(row["IYPoints5"]);
            }
            
            Points6 = "";
            if (row.Table.Columns.Contains("IYPoints6"))
            {
                if (!Convert.IsDBNull(row["IYPoints6"]))
                    Points6 = Convert.ToString(row["IYPoints6"]);
            }
            
            Points7 = "";
            if (row.Table.Columns.Contains("IYPoints7"))
            {
                if (!Convert.IsDBNull(row["IYPoints7"]))
                    Points7 = Convert.ToString(row["IYPoints7"]);
            }
            
            Points8 = "";
            if (row.Table.Columns.Contains("IYPoints8"))
            {
                if (!Convert.IsDBNull(row["IYPoints8"]))
                    Points8 = Convert.ToString(row["IYPoints8"]);
            }
            
            Points9 = "";
            if (row.Table.Columns.Contains("IYPoints9"))
            {
                if (!Convert.IsDBNull(row["IYPoints9"]))
                    Points9 = Convert.ToString(row["IYPoints9"]);
            }
            
            Points10 = "";
            if (row.Table.Columns.Contains("IYPoints10"))
            {
                if (!Convert.IsDBNull(row["IYPoints10"]))
                    Points10 = Convert.ToString(row["IYPoints10"]);
            }
            
            Points11 = "";
            if (row.Table.Columns.Contains("IYPoints11"))
            {
                if (!Convert.IsDBNull(row["IYPoints11"]))
                    Points11 = Convert.ToString(row["IYPoints11"]);
            }
            
            Points12 = "";
            if (row.Table.Columns.Contains("IYPoints12"))
            {
                if (!Convert.IsDBNull(row["IYPoints12"]))
                    Points12 = Convert.ToString(row["IYPoints12"]);
            }

            // PersonalTargetGrade and EnrolmentGrade are optional here.
            PersonalTargetGrade = "";
            if (row.Table.Columns.Contains("PersonalTargetGrade"))
            {
                if (!Convert.IsDBNull(row["PersonalTargetGrade"]))
                    PersonalTargetGrade = Convert.ToString(row["PersonalTargetGrade"]);
            }

            EnrolmentGrade = "";
            if (row.Table.Columns.Contains("EnrolmentGrade"))
            {
                if (!Convert.IsDBNull(row["EnrolmentGrade"]))
                    EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);
            }

            // Progress is printed through decimal.
            Progress = "";
            if (row.Table.Columns.Contains("Progress"))
            {
                if (!Convert.IsDBNull(row["Progress"]))
                    Progress = Convert.ToDecimal(row["Progress"]).ToString();
            }
            
            // When CappedPoints is absent, the row must have an endpoints column, which is read
            // unguarded. When CappedPoints exists but is NULL, endpoints is not consulted and the
            // field stays "".
            CappedPoints = "";
            if (row.Table.Columns.Contains("CappedPoints"))
            {
                if (!Convert.IsDBNull(row["CappedPoints"]))
                    CappedPoints = Convert.ToDecimal(row["CappedPoints"]).ToString();
            }
            else if (!Convert.IsDBNull(row["endpoints"]))
            {
                CappedPoints = Convert.ToDecimal(row["endpoints"]).ToString();
            }

            // VA_Type is cleared, and EM_Type is read from the required EngMatType column.
            VA_Type = "";
            EM_Type = "";
            if (!Convert.IsDBNull(row["EngMatType"]))
                EM_Type = Convert.ToString(row["EngMatType"]);

            // The outcome ID and description are optional text.
            OutcomeID = "";
            if (row.Table.Columns.Contains("OutcomeID"))
            {
                if (!Convert.IsDBNull(row["OutcomeID"]))
                    OutcomeID = Convert.ToString(row["OutcomeID"]);
            }
            
            OutcomeDescription = "";
            if (row.Table.Columns.Contains("OutcomeDescription"))
            {
                if (!Convert.IsDBNull(row["OutcomeDescription"]))
                    OutcomeDescription = Convert.ToString(row["OutcomeDescription"]);
            }

            // PriorAttainment_KS4 is required.
            PriorAttainmentKS4 = "";
            if (!Convert.IsDBNull(row["PriorAttainment_KS4"]))
                PriorAttainmentKS4 = Convert.ToString(row["PriorAttainment_KS4"]);

            // MostRecentIYPoints comes from the MostRecentIYPoints column when it exists,
            // otherwise from IYPointsMostRecent. As with MaximumAvailablePoints, a first column
            // that exists but is NULL does not fall through.
            MostRecentIYPoints = "";
            if (row.Table.Columns.Contains("MostRecentIYPoints"))
            {
                if (!Convert.IsDBNull(row["MostRecentIYPoints"]))
                    MostRecentIYPoints = Convert.ToString(row["MostRecentIYPoints"]);
            }
            else if (row.Table.Columns.Contains("IYPointsMostRecent"))
            {
                if (!Convert.IsDBNull(row["IYPointsMostRecent"]))
                    MostRecentIYPoints = Convert.ToString(row["IYPointsMostRecent"]);
            }

            // Approval and the four counts are optional and copied as text without parsing.
            Approved = "";
            if (row.Table.Columns.Contains("Approved"))
            {
                if (!Convert.IsDBNull(row["Approved"]))
                    Approved = Convert.ToString(row["Approved"]);
            }
            
            NumCont = "";
            if (row.Table.Columns.Contains("NumCont"))
            {
                if (!Convert.IsDBNull(row["NumCont"]))
                    NumCont = Convert.ToString(row["NumCont"]);
            }
            
            NumComp = "";
            if (row.Table.Columns.Contains("NumComp"))
            {
                if (!Convert.IsDBNull(row["NumComp"]))
                    NumComp = Convert.ToString(row["NumComp"]);
            }
            
            NumWD = "";
            if (row.Table.Columns.Contains("NumWD"))
            {
                if (!Convert.IsDBNull(row["NumWD"]))
                    NumWD = Convert.ToString(row["NumWD"]);
            }
           
            // WDNumDaysAfterStart is preferred over WDNumDays by column presence, not by value.
            WDNumDays = "";
            if (row.Table.Columns.Contains("WDNumDaysAfterStart"))
            {
                if (!Convert.IsDBNull(row["WDNumDaysAfterStart"]))
                    WDNumDays = Convert.ToString(row["WDNumDaysAfterStart"]);
            }
            else if (row.Table.Columns.Contains("WDNumDays"))
            {
                if (!Convert.IsDBNull(row["WDNumDays"]))
                    WDNumDays = Convert.ToString(row["WDNumDays"]);
            }
            
            NumApproved = "";
            if (row.Table.Columns.Contains("NumApproved"))
            {
                if (!Convert.IsDBNull(row["NumApproved"]))
                    NumApproved = Convert.ToString(row["NumApproved"]);
            }


            // Optional indicator key built from IYProgressMostRecent: text X with progress 1.5
            // gives X_0998.5. When either value is empty, no suffix is added.
            AboveBelowOnTargetIndicator = "";
            if (row.Table.Columns.Contains("AboveBelowOnTargetIndicator"))
            {
                if (!Convert.IsDBNull(row["AboveBelowOnTargetIndicator"]))
                    AboveBelowOnTargetIndicator = Convert.ToString(row["AboveBelowOnTargetIndicator"]);

                if (!string.IsNullOrEmpty(AboveBelowOnTargetIndicator) && !string.IsNullOrEmpty(IYProgressMostRecent))
                {
                    AboveBelowOnTargetIndicator += "_";
                    if (!IYProgressMostRecent.StartsWith("-"))
                    {
                        // Progress 25 gives 1000 - 25 = 975 and then "0975".
                        AboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - IYProgressMostRecentDec), 4);
                    }
                    else
                    {
                        // A negative progress such as -2 gives 1002 and "1002".
                        AboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - IYProgressMostRecentDec), 4);
                    }
                }

            }

            // The cumulative key is built the same way from CumulativeIYProgressMostRecent; 0.75
            // gives X_0999.25.
            CumulativeAboveBelowOnTargetIndicator = "";
            if (row.Table.Columns.Contains("CumulativeAboveBelowOnTargetIndicator"))
            {
                if (!Convert.IsDBNull(row["CumulativeAboveBelowOnTargetIndicator"]))
                    CumulativeAboveBelowOnTargetIndicator = Convert.ToString(row["CumulativeAboveBelowOnTargetIndicator"]);

                if (!string.IsNullOrEmpty(CumulativeAboveBelowOnTargetIndicator) && !string.IsNullOrEmpty(CumulativeIYProgressMostRecent))
                {
                    CumulativeAboveBelowOnTargetIndicator += "_";
                    if (!CumulativeIYProgressMostRecent.StartsWith("-"))
                    {
                        CumulativeAboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CumulativeIYProgressMostRecentDec), 4);
                    }
                    else
                    {
                        CumulativeAboveBelowOnTargetIndicator += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CumulativeIYProgressMostRecentDec), 4);
                    }
                }

            }



            // Enrolment-grade key from CappedProgress: 10 gives X_0990.
            AboveBelowOnTargetIndicator_EnrolmentGrade = "";
            if (row.Table.Columns.Contains("AboveBelowOnTargetIndicator_EnrolmentGrade"))
            {
                if (!Convert.IsDBNull(row["AboveBelowOnTargetIndicator_EnrolmentGrade"]))
                    AboveBelowOnTargetIndicator_EnrolmentGrade = Convert.ToString(row["AboveBelowOnTargetIndicator_EnrolmentGrade"]);

                if (!string.IsNullOrEmpty(AboveBelowOnTargetIndicator_EnrolmentGrade) && !string.IsNullOrEmpty(CappedProgress))
                {
                    AboveBelowOnTargetIndicator_EnrolmentGrade += "_";
                    if (!CappedProgress.StartsWith("-"))
                    {
                        AboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CappedProgressDec), 4);
                    }
                    else
                    {
                        AboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CappedProgressDec), 4);
                    }
                }

            }

            // Cumulative enrolment-grade key from CumulativeCappedProgress: -1.5 gives 1001.5, so
            // X_1001.5.
            CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade = "";
            if (row.Table.Columns.Contains("CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade"))
            {
                if (!Convert.IsDBNull(row["CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade"]))
                    CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade = Convert.ToString(row["CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade"]);

                if (!string.IsNullOrEmpty(CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade) && !string.IsNullOrEmpty(CumulativeCappedProgress))
                {
                    CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade += "_";
                    if (!CumulativeCappedProgress.StartsWith("-"))
                    {
                        CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CumulativeCappedProgressDec), 4);
                    }
                    else
                    {
                        CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade += PadLeadZero(Convert.ToString(MAX_GRADE_POINTS - CumulativeCappedProgressDec), 4);
                    }
                }

            }

        }


        /// <summary>
        /// Convenience overload passing -1 as the group.
        /// </summary>
        public void CopySkillsRowEM(DataRow row, string academicYear)
        {
            this.CopySkillsRowEM(row, -1, academicYear);
        }

        /// <summary>
        /// Reads one Skills row in the EM style: the optional EM columns of CopyDataRowEM plus the
        /// three per-period blocks of CopySkillsRowVA. It reads no Initial or Cumulative columns
        /// and builds no indicator keys. CurrentYear, EngMatType, PriorAttainment_KS4 and the core
        /// identity columns are required.
        /// </summary>
        public void CopySkillsRowEM(DataRow row, int groupID, string academicYear)
        {
            ID = -1;
            if (!Convert.IsDBNull(row["ID"]))
                ID = Convert.ToInt32(row["ID"]);

            AcademicYear = academicYear;

            // EnrolmentID is optional, as in CopyDataRowEM.
            EnrolmentID = -1;
            if (row.Table.Columns.Contains("EnrolmentID"))
            {
                if (!Convert.IsDBNull(row["EnrolmentID"]))
                    EnrolmentID = Convert.ToInt32(row["EnrolmentID"]);
            }
                        
            // Same group fallback: -1 lets TeachingGroupID fill GroupID.
            GroupID = groupID;
            if (groupID == -1)
            {
                if (row.Table.Columns.Contains("TeachingGroupID"))
                {
                    if (!Convert.IsDBNull(row["TeachingGroupID"]))
                        GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                }
            }

            DepartmentName = "";
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
            }
            
            // Cohort is always blank for EM-style rows.
            Cohort = "";
                        
            // CurrentYear is required.
            CurrentYear = "";
            if (!Convert.IsDBNull(row["CurrentYear"]))
                CurrentYear = Convert.ToString(row["CurrentYear"]);

            StudentRef = "";
            if (!Convert.IsDBNull(row["StudentRef"]))
                StudentRef = Convert.ToString(row["StudentRef"]);

            Age = "";
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                Age = Convert.ToString(row["AgeOn31Aug"]);

            // DOB is not reset; a NULL keeps the earlier value.
            if (!Convert.IsDBNull(row["DOB"]))
                DOB = Convert.ToDateTime(row["DOB"]);

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);

            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);

            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);

            // Ethnicity and the three dates are optional, and the dates are not reset.
            Ethnicity = "";
            if (row.Table.Columns.Contains("Ethnicity"))
            {
                if (!Convert.IsDBNull(row["Ethnicity"]))
                    Ethnicity = Convert.ToString(row["Ethnicity"]);
            }

            if (row.Table.Columns.Contains("StartDate"))
            {
                if (!Convert.IsDBNull(row["StartDate"]))
                    StartDate = Convert.ToDateTime(row["StartDate"]);
            }

            if (row.Table.Columns.Contains("PlannedEndDate"))
            {
                if (!Convert.IsDBNull(row["PlannedEndDate"]))
                    PlannedEndDate = Convert.ToDateTime(row["PlannedEndDate"]);
            }

            if (row.Table.Columns.Contains("ActualEndDate"))
            {
                if (!Convert.IsDBNull(row["ActualEndDate"]))
                    ActualEndDate = Convert.ToDateTime(row["ActualEndDate"]);
            }

            // NVQLevel comes from NotionalNVQLevel.
            NVQLevel = "";
            if (row.Table.Columns.Contains("NotionalNVQLevel"))
            {
                if (!Convert.IsDBNull(row["NotionalNVQLevel"]))
                    NVQLevel = Convert.ToString(row["NotionalNVQLevel"]);
            }
            
            GroupCode = "";
            if (row.Table.Columns.Contains("TeachingGroupCode"))
            {
                if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                    GroupCode = Convert.ToString(row["TeachingGroupCode"]);
            }

            GroupTitle = "";
            if (row.Table.Columns.Contains("TeachingGroupTitle"))
            {
                if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                    GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);
            }

            CourseID = -1;
            if (row.Table.Columns.Contains("CourseID"))
            {
                if (!Convert.IsDBNull(row["CourseID"]))
                    CourseID = Convert.ToInt32(row["CourseID"]);
            }

            CourseCode = "";
            if (row.Table.Columns.Contains("CourseCode"))
            {
                if (!Convert.IsDBNull(row["CourseCode"]))
                    CourseCode = Convert.ToString(row["CourseCode"]);
            }

            CourseTitle = "";
            if (row.Table.Columns.Contains("CourseTitle"))
            {
                if (!Convert.IsDBNull(row["CourseTitle"]))
                    CourseTitle = Convert.ToString(row["CourseTitle"]);
            }

            LearningAimRef = "";
            if (row.Table.Columns.Contains("LearningAimRef"))
            {
                if (!Convert.IsDBNull(row["LearningAimRef"]))
                    LearningAimRef = Convert.ToString(row["LearningAimRef"]);
            }

            LearningAimTitle = "";
            if (row.Table.Columns.Contains("LearningAimTitle"))
            {
                if (!Convert.IsDBNull(row["LearningAimTitle"]))
                    LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);
            }

            CompletionDescription = "";
            if (row.Table.Columns.Contains("CompletionDescription"))
            {
                if (!Convert.IsDBNull(row["CompletionDescription"]))
                    CompletionDescription = Convert.ToString(row["CompletionDescription"]);
            }

            CompletionID = "";
            if (row.Table.Columns.Contains("CompletionID"))
            {
                if (!Convert.IsDBNull(row["CompletionID"]))
                    CompletionID = Convert.ToString(row["CompletionID"]);
            }

            // Start points go through decimal; the start info and grade texts are copied as is.
            StartPoints = "";
            if (row.Table.Columns.Contains("StartPoints"))
            {
                if (!Convert.IsDBNull(row["StartPoints"]))
                    StartPoints = Convert.ToDecimal(row["StartPoints"]).ToString();
            }
            
            StartPointsInfo = "";
            if (row.Table.Columns.Contains("StartPointsInfo"))
            {
                if (!Convert.IsDBNull(row["StartPointsInfo"]))
                    StartPointsInfo = row["StartPointsInfo"].ToString();
            }
            
            OverrideStartGrade = "";
            if (row.Table.Columns.Contains("OGHighestPreviousGCSEGrade"))
            {
                if (!Convert.IsDBNull(row["OGHighestPreviousGCSEGrade"]))
                    OverrideStartGrade = row["OGHighestPreviousGCSEGrade"].ToString();
            }
            
            QoEStartGrade = "";
            if (row.Table.Columns.Contains("StartQOE_HighestGrade"))
            {
                if (!Convert.IsDBNull(row["StartQOE_HighestGrade"]))
                    QoEStartGrade = row["StartQOE_HighestGrade"].ToString();
            }
          
            StartQualType = "";
            if (row.Table.Columns.Contains("StartQOE_HighestQualType"))
            {
                if (!Convert.IsDBNull(row["StartQOE_HighestQualType"]))
                    StartQualType = row["StartQOE_HighestQualType"].ToString();
            }
            
            StartInfo = "";
            if (row.Table.Columns.Contains("StartInfo"))
            {
                if (!Convert.IsDBNull(row["StartInfo"]))
                    StartInfo = Convert.ToString(row["StartInfo"]);
            }
            
            // Same column preference as CopyDataRowEM: MaximumAvailablePoints if that column
            // exists, otherwise Enr_MaxPts.
            MaximumAvailablePoints = "";
            if (row.Table.Columns.Contains("MaximumAvailablePoints"))
            {
                if (!Convert.IsDBNull(row["MaximumAvailablePoints"]))
                    MaximumAvailablePoints = Convert.ToDecimal(row["MaximumAvailablePoints"]).ToString();
            }
            else if (row.Table.Columns.Contains("Enr_MaxPts"))
            {
                if (!Convert.IsDBNull(row["Enr_MaxPts"]))
                    MaximumAvailablePoints = Convert.ToDecimal(row["Enr_MaxPts"]).ToString();
            }
            
            MaxPotentialProgress = "";
            if (row.Table.Columns.Contains("MaxPotentialProgress"))
            {
                if (!Convert.IsDBNull(row["MaxPotentialProgress"]))
                    MaxPotentialProgress = Convert.ToDecimal(row["MaxPotentialProgress"]).ToString();
            }
            
            TargetGrade = "";
            if (row.Table.Columns.Contains("TargetGrade"))
            {
                if (!Convert.IsDBNull(row["TargetGrade"]))
                    TargetGrade = row["TargetGrade"].ToString();
            }
            
            TargetPoints = "";
            if (row.Table.Columns.Contains("TargetPoints"))
            {
                if (!Convert.IsDBNull(row["TargetPoints"]))
                    TargetPoints = Convert.ToDecimal(row["TargetPoints"]).ToString();
            }


            // Grades come from IYGradeN, each optional.
            Grade1 = "";
            if (row.Table.Columns.Contains("IYGrade1"))
            {
                if (!Convert.IsDBNull(row["IYGrade1"]))
                    Grade1 = Convert.ToString(row["IYGrade1"]);
            }

            Grade2 = "";
            if (row.Table.Columns.Contains("IYGrade2"))
            {
                if (!Convert.IsDBNull(row["IYGrade2"]))
                    Grade2 = Convert.ToString(row["IYGrade2"]);
            }

            Grade3 = "";
            if (row.Table.Columns.Contains("IYGrade3"))
            {
                if (!Convert.IsDBNull(row["IYGrade3"]))
                    Grade3 = Convert.ToString(row["IYGrade3"]);
            }

            Grade4 = "";
            if (row.Table.Columns.Contains("IYGrade4"))
            {
                if (!Convert.IsDBNull(row["IYGrade4"]))
                    Grade4 = Convert.ToString(row["IYGrade4"]);
            }

            Grade5 = "";
            if (row.Table.Columns.Contains("IYGrade5"))
            {
                if (!Convert.IsDBNull(row["IYGrade5"]))
                    Grade5 = Convert.ToString(row["IYGrade5"]);
            }

            Grade6 = "";
            if (row.Table.Columns.Contains("IYGrade6"))
            {
                if (!Convert.IsDBNull(row["IYGrade6"]))
                    Grade6 = Convert.ToString(row["IYGrade6"]);
            }

            Grade7 = "";
            if (row.Table.Columns.Contains("IYGrade7"))
            {
                if (!Convert.IsDBNull(row["IYGrade7"]))
                    Grade7 = Convert.ToString(row["IYGrade7"]);
            }

            Grade8 = "";
            if (row.Table.Columns.Contains("IYGrade8"))
            {
                if (!Convert.IsDBNull(row["IYGrade8"]))
                    Grade8 = Convert.ToString(row["IYGrade8"]);
            }

            Grade9 = "";
            if (row.Table.Columns.Contains("IYGrade9"))
            {
                if (!Convert.IsDBNull(row["IYGrade9"]))
                    Grade9 = Convert.ToString(row["IYGrade9"]);
            }

            Grade10 = "";
            if (row.Table.Columns.Contains("IYGrade10"))
            {
                if (!Convert.IsDBNull(row["IYGrade10"]))
                    Grade10 = Convert.ToString(row["IYGrade10"]);
            }

            Grade11 = "";
            if (row.Table.Columns.Contains("IYGrade11"))
            {
                if (!Convert.IsDBNull(row["IYGrade11"]))
                    Grade11 = Convert.ToString(row["IYGrade11"]);
            }

            Grade12 = "";
            if (row.Table.Columns.Contains("IYGrade12"))
            {
                if (!Convert.IsDBNull(row["IYGrade12"]))
                    Grade12 = Convert.ToString(row["IYGrade12"]);
            }


            // Notes use the PointN_Notes columns, each optional.
            Notes1 = "";
            if (row.Table.Columns.Contains("Point1_Notes"))
            {
                if (!Convert.IsDBNull(row["Point1_Notes"]))
                    Notes1 = Convert.ToString(row["Point1_Notes"]);
            }

            Notes2 = "";
            if (row.Table.Columns.Contains("Point2_Notes"))
            {
                if (!Convert.IsDBNull(row["Point2_Notes"]))
                    Notes2 = Convert.ToString(row["Point2_Notes"]);
            }

            Notes3 = "";
            if (row.Table.Columns.Contains("Point3_Notes"))
            {
                if (!Convert.IsDBNull(row["Point3_Notes"]))
                    Notes3 = Convert.ToString(row["Point3_Notes"]);
            }

            Notes4 = "";
            if (row.Table.Columns.Contains("Point4_Notes"))
            {
                if (!Convert.IsDBNull(row["Point4_Notes"]))
                    Notes4 = Convert.ToString(row["Point4_Notes"]);
            }

            Notes5 = "";
            if (row.Table.Columns.Contains("Point5_Notes"))
            {
                if (!Convert.IsDBNull(row["Point5_Notes"]))
                    Notes5 = Convert.ToString(row["Point5_Notes"]);
            }

            Notes6 = "";
            if (row.Table.Columns.Contains("Point6_Notes"))
            {
                if (!Convert.IsDBNull(row["Point6_Notes"]))
                    Notes6 = Convert.ToString(row["Point6_Notes"]);
            }

            Notes7 = "";
            if (row.Table.Columns.Contains("Point7_Notes"))
            {
                if (!Convert.IsDBNull(row["Point7_Notes"]))
                    Notes7 = Convert.ToString(row["Point7_Notes"]);
            }

            Notes8 = "";
            if (row.Table.Columns.Contains("Point8_Notes"))
            {
                if (!Convert.IsDBNull(row["Point8_Notes"]))
                    Notes8 = Convert.ToString(row["Point8_Notes"]);
            }

            Notes9 = "";
            if (row.Table.Columns.Contains("Point9_Notes"))
            {
                if (!Convert.IsDBNull(row["Point9_Notes"]))
                    Notes9 = Convert.ToString(row["Point9_Notes"]);
            }

            Notes10 = "";
            if (row.Table.Columns.Contains("Point10_Notes"))
            {
                if (!Convert.IsDBNull(row["Point10_Notes"]))
                    Notes10 = Convert.ToString(row["Point10_Notes"]);
            }

            Notes11 = "";
            if (row.Table.Columns.Contains("Point11_Notes"))
            {
                if (!Convert.IsDBNull(row["Point11_Notes"]))
                    Notes11 = Convert.ToString(row["Point11_Notes"]);
            }

            Notes12 = "";
            if (row.Table.Columns.Contains("Point12_Notes"))
            {
                if (!Convert.IsDBNull(row["Point12_Notes"]))
                    Notes12 = Convert.ToString(row["Point12_Notes"]);
            }

            // Effort descriptions use the PointN_EffortDescription columns, each optional.
            EffortGrade1 = "";
            if (row.Table.Columns.Contains("Point1_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point1_EffortDescription"]))
                    EffortGrade1 = Convert.ToString(row["Point1_EffortDescription"]);
            }

            EffortGrade2 = "";
            if (row.Table.Columns.Contains("Point2_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point2_EffortDescription"]))
                    EffortGrade2 = Convert.ToString(row["Point2_EffortDescription"]);
            }

            EffortGrade3 = "";
            if (row.Table.Columns.Contains("Point3_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point3_EffortDescription"]))
                    EffortGrade3 = Convert.ToString(row["Point3_EffortDescription"]);
            }

            EffortGrade4 = "";
            if (row.Table.Columns.Contains("Point4_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point4_EffortDescription"]))
                    EffortGrade4 = Convert.ToString(row["Point4_EffortDescription"]);
            }

            EffortGrade5 = "";
            if (row.Table.Columns.Contains("Point5_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point5_EffortDescription"]))
                    EffortGrade5 = Convert.ToString(row["Point5_EffortDescription"]);
            }

            EffortGrade6 = "";
            if (row.Table.Columns.Contains("Point6_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point6_EffortDescription"]))
                    EffortGrade6 = Convert.ToString(row["Point6_EffortDescription"]);
            }

            EffortGrade7 = "";
            if (row.Table.Columns.Contains("Point7_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point7_EffortDescription"]))
                    EffortGrade7 = Convert.ToString(row["Point7_EffortDescription"]);
            }

            EffortGrade8 = "";
            if (row.Table.Columns.Contains("Point8_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point8_EffortDescription"]))
                    EffortGrade8 = Convert.ToString(row["Point8_EffortDescription"]);
            }

            EffortGrade9 = "";
            if (row.Table.Columns.Contains("Point9_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point9_EffortDescription"]))
                    EffortGrade9 = Convert.ToString(row["Point9_EffortDescription"]);
            }

            EffortGrade10 = "";
            if (row.Table.Columns.Contains("Point10_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point10_EffortDescription"]))
                    EffortGrade10 = Convert.ToString(row["Point10_EffortDescription"]);
            }

            EffortGrade11 = "";
            if (row.Table.Columns.Contains("Point11_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point11_EffortDescription"]))
                    EffortGrade11 = Convert.ToString(row["Point11_EffortDescription"]);
            }

            EffortGrade12 = "";
            if (row.Table.Columns.Contains("Point12_EffortDescription"))
            {
                if (!Convert.IsDBNull(row["Point12_EffortDescription"]))
                    EffortGrade12 = Convert.ToString(row["Point12_EffortDescription"]);
            }

            // Points are copied as raw text from IYPointsN.
            Points1 = "";
            if (row.Table.Columns.Contains("IYPoints1"))
            {
                if (!Convert.IsDBNull(row["IYPoints1"]))
                    Points1 = Convert.ToString(row["IYPoints1"]);
            }

            Points2 = "";
            if (row.Table.Columns.Contains("IYPoints2"))
            {
                if (!Convert.IsDBNull(row["IYPoints2"]))
                    Points2 = Convert.ToString(row["IYPoints2"]);
            }

            Points3 = "";
            if (row.Table.Columns.Contains("IYPoints3"))
            {
                if (!Convert.IsDBNull(row["IYPoints3"]))
                    Points3 = Convert.ToString(row["IYPoints3"]);
            }

            Points4 = "";
            if (row.Table.Columns.Contains("IYPoints4"))
            {
                if (!Convert.IsDBNull(row["IYPoints4"]))
                    Points4 = Convert.ToString(row["IYPoints4"]);
            }

            Points5 = "";
            if (row.Table.Columns.Contains("IYPoints5"))
            {
                if (!Convert.IsDBNull(row["IYPoints5"]))
                    Points5 = Convert.ToString(row["IYPoints5"]);
            }

            Points6 = "";
            if (row.Table.Columns.Contains("IYPoints6"))
            {
                if (!Convert.IsDBNull(row["IYPoints6"]))
                    Points6 = Convert.ToString(row["IYPoints6"]);
            }

            Points7 = "";
            if (row.Table.Columns.Contains("IYPoints7"))
            {
                if (!Convert.IsDBNull(row["IYPoints7"]))
                    Points7 = Convert.ToString(row["IYPoints7"]);
            }

            Points8 = "";
            if (row.Table.Columns.Contains("IYPoints8"))
            {
                if (!Convert.IsDBNull(row["IYPoints8"]))
                    Points8 = Convert.ToString(row["IYPoints8"]);
            }

            Points9 = "";
            if (row.Table.Columns.Contains("IYPoints9"))
            {
                if (!Convert.IsDBNull(row["IYPoints9"]))
                    Points9 = Convert.ToString(row["IYPoints9"]);
            }

            Points10 = "";
            if (row.Table.Columns.Contains("IYPoints10"))
            {
                if (!Convert.IsDBNull(row["IYPoints10"]))
                    Points10 = Convert.ToString(row["IYPoints10"]);
            }

            Points11 = "";
            if (row.Table.Columns.Contains("IYPoints11"))
            {
                if (!Convert.IsDBNull(row["IYPoints11"]))
                    Points11 = Convert.ToString(row["IYPoints11"]);
            }

            Points12 = "";
            if (row.Table.Columns.Contains("IYPoints12"))
            {
                if (!Convert.IsDBNull(row["IYPoints12"]))
                    Points12 = Convert.ToString(row["IYPoints12"]);
            }

            PersonalTargetGrade = "";
            if (row.Table.Columns.Contains("PersonalTargetGrade"))
            {
                if (!Convert.IsDBNull(row["PersonalTargetGrade"]))
                    PersonalTargetGrade = Convert.ToString(row["PersonalTargetGrade"]);
            }

            EnrolmentGrade = "";
            if (row.Table.Columns.Contains("EnrolmentGrade"))
            {
                if (!Convert.IsDBNull(row["EnrolmentGrade"]))
                    EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);
            }

            // Progress and CappedProgress are printed through decimal.
            Progress = "";
            if (row.Table.Columns.Contains("Progress"))
            {
                if (!Convert.IsDBNull(row["Progress"]))
                    Progress = Convert.ToDecimal(row["Progress"]).ToString();
            }

            CappedProgress = "";
            if (row.Table.Columns.Contains("CappedProgress"))
            {
                if (!Convert.IsDBNull(row["CappedProgress"]))
                    CappedProgress = Convert.ToDecimal(row["CappedProgress"]).ToString();
            }
            
            // The endpoints column is required only when CappedPoints is absent.
            CappedPoints = "";
            if (row.Table.Columns.Contains("CappedPoints"))
            {
                if (!Convert.IsDBNull(row["CappedPoints"]))
                    CappedPoints = Convert.ToDecimal(row["CappedPoints"]).ToString();
            }
            else if (!Convert.IsDBNull(row["endpoints"]))
            {
                CappedPoints = Convert.ToDecimal(row["endpoints"]).ToString();
            }

            // VA_Type is cleared, and EM_Type is read from the required EngMatType column.
            VA_Type = "";
            EM_Type = "";
            if (!Convert.IsDBNull(row["EngMatType"]))
                EM_Type = Convert.ToString(row["EngMatType"]);

            OutcomeID = "";
            if (row.Table.Columns.Contains("OutcomeID"))
            {
                if (!Convert.IsDBNull(row["OutcomeID"]))
                    OutcomeID = Convert.ToString(row["OutcomeID"]);
            }

            OutcomeDescription = "";
            if (row.Table.Columns.Contains("OutcomeDescription"))
            {
                if (!Convert.IsDBNull(row["OutcomeDescription"]))
                    OutcomeDescription = Convert.ToString(row["OutcomeDescription"]);
            }

            // PriorAttainment_KS4 is required here as well.
            PriorAttainmentKS4 = "";
            if (!Convert.IsDBNull(row["PriorAttainment_KS4"]))
                PriorAttainmentKS4 = Convert.ToString(row["PriorAttainment_KS4"]);
            
            // The same MostRecentIYPoints and IYPointsMostRecent preference as CopyDataRowEM.
            MostRecentIYPoints = "";
            if (row.Table.Columns.Contains("MostRecentIYPoints"))
            {
                if (!Convert.IsDBNull(row["MostRecentIYPoints"]))
                    MostRecentIYPoints = Convert.ToString(row["MostRecentIYPoints"]);
            }
            else if (row.Table.Columns.Contains("IYPointsMostRecent"))
            {
                if (!Convert.IsDBNull(row["IYPointsMostRecent"]))
                    MostRecentIYPoints = Convert.ToString(row["IYPointsMostRecent"]);
            }

            // Copied with Convert.ToString rather than through decimal.
            IYProgressMostRecent = "";
            if (row.Table.Columns.Contains("IYProgressMostRecent"))
            {
                if (!Convert.IsDBNull(row["IYProgressMostRecent"]))
                    IYProgressMostRecent = Convert.ToString(row["IYProgressMostRecent"]);
            }

            // Approval, counts and withdrawal days are optional text, with the same
            // WDNumDaysAfterStart preference.
            Approved = "";
            if (row.Table.Columns.Contains("Approved"))
            {
                if (!Convert.IsDBNull(row["Approved"]))
                    Approved = Convert.ToString(row["Approved"]);
            }

            NumCont = "";
            if (row.Table.Columns.Contains("NumCont"))
            {
                if (!Convert.IsDBNull(row["NumCont"]))
                    NumCont = Convert.ToString(row["NumCont"]);
            }

            NumComp = "";
            if (row.Table.Columns.Contains("NumComp"))
            {
                if (!Convert.IsDBNull(row["NumComp"]))
                    NumComp = Convert.ToString(row["NumComp"]);
            }

            NumWD = "";
            if (row.Table.Columns.Contains("NumWD"))
            {
                if (!Convert.IsDBNull(row["NumWD"]))
                    NumWD = Convert.ToString(row["NumWD"]);
            }

            WDNumDays = "";
            if (row.Table.Columns.Contains("WDNumDaysAfterStart"))
            {
                if (!Convert.IsDBNull(row["WDNumDaysAfterStart"]))
                    WDNumDays = Convert.ToString(row["WDNumDaysAfterStart"]);
            }
            else if (row.Table.Columns.Contains("WDNumDays"))
            {
                if (!Convert.IsDBNull(row["WDNumDays"]))
                    WDNumDays = Convert.ToString(row["WDNumDays"]);
            }

            NumApproved = "";
            if (row.Table.Columns.Contains("NumApproved"))
            {
                if (!Convert.IsDBNull(row["NumApproved"]))
                    NumApproved = Convert.ToString(row["NumApproved"]);
            }

            // Nullable and not reset, as in CopySkillsRowVA.
            if (row.Table.Columns.Contains("CountOfSkillsCourseQuestion"))
            {
                if (!Convert.IsDBNull(row["CountOfSkillsCourseQuestion"]))
                    CountOfSkillsCourseQuestion = Convert.ToInt32(row["CountOfSkillsCourseQuestion"]);
            }

            // Same gating as in CopySkillsRowVA: if StudentAvg_Period01 is present, all twenty
            // student columns must be present.
            if (row.Table.Columns.Contains("StudentAvg_Period01"))
            {
                if (!Convert.IsDBNull(row["StudentAvg_Period01"]))
                    StudentAvg_Period1 = Convert.ToDecimal(row["StudentAvg_Period01"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period02"]))
                    StudentAvg_Period2 = Convert.ToDecimal(row["StudentAvg_Period02"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period03"]))
                    StudentAvg_Period3 = Convert.ToDecimal(row["StudentAvg_Period03"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period04"]))
                    StudentAvg_Period4 = Convert.ToDecimal(row["StudentAvg_Period04"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period05"]))
                    StudentAvg_Period5 = Convert.ToDecimal(row["StudentAvg_Period05"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period06"]))
                    StudentAvg_Period6 = Convert.ToDecimal(row["StudentAvg_Period06"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period07"]))
                    StudentAvg_Period7 = Convert.ToDecimal(row["StudentAvg_Period07"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period08"]))
                    StudentAvg_Period8 = Convert.ToDecimal(row["StudentAvg_Period08"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period09"]))
                    StudentAvg_Period9 = Convert.ToDecimal(row["StudentAvg_Period09"]);

                if (!Convert.IsDBNull(row["StudentAvg_Period10"]))
                    StudentAvg_Period10 = Convert.ToDecimal(row["StudentAvg_Period10"]);


                if (!Convert.IsDBNull(row["StudentCt_Period01"]))
                    StudentCt_Period1 = Convert.ToDecimal(row["StudentCt_Period01"]);

                if (!Convert.IsDBNull(row["StudentCt_Period02"]))
                    StudentCt_Period2 = Convert.ToDecimal(row["StudentCt_Period02"]);

                if (!Convert.IsDBNull(row["StudentCt_Period03"]))
                    StudentCt_Period3 = Convert.ToDecimal(row["StudentCt_Period03"]);

                if (!Convert.IsDBNull(row["StudentCt_Period04"]))
                    StudentCt_Period4 = Convert.ToDecimal(row["StudentCt_Period04"]);

                if (!Convert.IsDBNull(row["StudentCt_Period05"]))
                    StudentCt_Period5 = Convert.ToDecimal(row["StudentCt_Period05"]);

                if (!Convert.IsDBNull(row["StudentCt_Period06"]))
                    StudentCt_Period6 = Convert.ToDecimal(row["StudentCt_Period06"]);

                if (!Convert.IsDBNull(row["StudentCt_Period07"]))
                    StudentCt_Period7 = Convert.ToDecimal(row["StudentCt_Period07"]);

                if (!Convert.IsDBNull(row["StudentCt_Period08"]))
                    StudentCt_Period8 = Convert.ToDecimal(row["StudentCt_Period08"]);

                if (!Convert.IsDBNull(row["StudentCt_Period09"]))
                    StudentCt_Period9 = Convert.ToDecimal(row["StudentCt_Period09"]);

                if (!Convert.IsDBNull(row["StudentCt_Period10"]))
                    StudentCt_Period10 = Convert.ToDecimal(row["StudentCt_Period10"]);
            }

            // If CourseAvg_Period01 is present, all twenty course columns must be present.
            if (row.Table.Columns.Contains("CourseAvg_Period01"))
            {
                if (!Convert.IsDBNull(row["CourseAvg_Period01"]))
                    CourseAvg_Period1 = Convert.ToDecimal(row["CourseAvg_Period01"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period02"]))
                    CourseAvg_Period2 = Convert.ToDecimal(row["CourseAvg_Period02"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period03"]))
                    CourseAvg_Period3 = Convert.ToDecimal(row["CourseAvg_Period03"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period04"]))
                    CourseAvg_Period4 = Convert.ToDecimal(row["CourseAvg_Period04"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period05"]))
                    CourseAvg_Period5 = Convert.ToDecimal(row["CourseAvg_Period05"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period06"]))
                    CourseAvg_Period6 = Convert.ToDecimal(row["CourseAvg_Period06"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period07"]))
                    CourseAvg_Period7 = Convert.ToDecimal(row["CourseAvg_Period07"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period08"]))
                    CourseAvg_Period8 = Convert.ToDecimal(row["CourseAvg_Period08"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period09"]))
                    CourseAvg_Period9 = Convert.ToDecimal(row["CourseAvg_Period09"]);

                if (!Convert.IsDBNull(row["CourseAvg_Period10"]))
                    CourseAvg_Period10 = Convert.ToDecimal(row["CourseAvg_Period10"]);


                if (!Convert.IsDBNull(row["CourseCt_Period01"]))
                    CourseCt_Period1 = Convert.ToDecimal(row["CourseCt_Period01"]);

                if (!Convert.IsDBNull(row["CourseCt_Period02"]))
                    CourseCt_Period2 = Convert.ToDecimal(row["CourseCt_Period02"]);

                if (!Convert.IsDBNull(row["CourseCt_Period03"]))
                    CourseCt_Period3 = Convert.ToDecimal(row["CourseCt_Period03"]);

                if (!Convert.IsDBNull(row["CourseCt_Period04"]))
                    CourseCt_Period4 = Convert.ToDecimal(row["CourseCt_Period04"]);

                if (!Convert.IsDBNull(row["CourseCt_Period05"]))
                    CourseCt_Period5 = Convert.ToDecimal(row["CourseCt_Period05"]);

                if (!Convert.IsDBNull(row["CourseCt_Period06"]))
                    CourseCt_Period6 = Convert.ToDecimal(row["CourseCt_Period06"]);

                if (!Convert.IsDBNull(row["CourseCt_Period07"]))
                    CourseCt_Period7 = Convert.ToDecimal(row["CourseCt_Period07"]);

                if (!Convert.IsDBNull(row["CourseCt_Period08"]))
                    CourseCt_Period8 = Convert.ToDecimal(row["CourseCt_Period08"]);

                if (!Convert.IsDBNull(row["CourseCt_Period09"]))
                    CourseCt_Period9 = Convert.ToDecimal(row["CourseCt_Period09"]);

                if (!Convert.IsDBNull(row["CourseCt_Period10"]))
                    CourseCt_Period10 = Convert.ToDecimal(row["CourseCt_Period10"]);

            }

            // AvgAnswerValue01 gates the overall averages and the CountOfAnswers counts.
            if (row.Table.Columns.Contains("AvgAnswerValue01"))
            {
                if (!Convert.IsDBNull(row["AvgAnswerValue01"]))
                    OverallAvg_Period1 = Convert.ToDecimal(row["AvgAnswerValue01"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue02"]))
                    OverallAvg_Period2 = Convert.ToDecimal(row["AvgAnswerValue02"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue03"]))
                    OverallAvg_Period3 = Convert.ToDecimal(row["AvgAnswerValue03"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue04"]))
                    OverallAvg_Period4 = Convert.ToDecimal(row["AvgAnswerValue04"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue05"]))
                    OverallAvg_Period5 = Convert.ToDecimal(row["AvgAnswerValue05"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue06"]))
                    OverallAvg_Period6 = Convert.ToDecimal(row["AvgAnswerValue06"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue07"]))
                    OverallAvg_Period7 = Convert.ToDecimal(row["AvgAnswerValue07"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue08"]))
                    OverallAvg_Period8 = Convert.ToDecimal(row["AvgAnswerValue08"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue09"]))
                    OverallAvg_Period9 = Convert.ToDecimal(row["AvgAnswerValue09"]);

                if (!Convert.IsDBNull(row["AvgAnswerValue10"]))
                    OverallAvg_Period10 = Convert.ToDecimal(row["AvgAnswerValue10"]);


                if (!Convert.IsDBNull(row["CountOfAnswers01"]))
                    OverallCt_Period1 = Convert.ToDecimal(row["CountOfAnswers01"]);

                if (!Convert.IsDBNull(row["CountOfAnswers02"]))
                    OverallCt_Period2 = Convert.ToDecimal(row["CountOfAnswers02"]);

                if (!Convert.IsDBNull(row["CountOfAnswers03"]))
                    OverallCt_Period3 = Convert.ToDecimal(row["CountOfAnswers03"]);

                if (!Convert.IsDBNull(row["CountOfAnswers04"]))
                    OverallCt_Period4 = Convert.ToDecimal(row["CountOfAnswers04"]);

                if (!Convert.IsDBNull(row["CountOfAnswers05"]))
                    OverallCt_Period5 = Convert.ToDecimal(row["CountOfAnswers05"]);

                if (!Convert.IsDBNull(row["CountOfAnswers06"]))
                    OverallCt_Period6 = Convert.ToDecimal(row["CountOfAnswers06"]);

                if (!Convert.IsDBNull(row["CountOfAnswers07"]))
                    OverallCt_Period7 = Convert.ToDecimal(row["CountOfAnswers07"]);

                if (!Convert.IsDBNull(row["CountOfAnswers08"]))
                    OverallCt_Period8 = Convert.ToDecimal(row["CountOfAnswers08"]);

                if (!Convert.IsDBNull(row["CountOfAnswers09"]))
                    OverallCt_Period9 = Convert.ToDecimal(row["CountOfAnswers09"]);

                if (!Convert.IsDBNull(row["CountOfAnswers10"]))
                    OverallCt_Period10 = Convert.ToDecimal(row["CountOfAnswers10"]);

            }




        }
                                                
        /// <summary>
        /// Resolves boolean flag slot seqID to a column name through the flag list and reads that
        /// column as a bool. Each missing link (no flag at that sequence, empty SystemName, column
        /// absent, NULL) gives false, so unconfigured slots come out unset rather than throwing.
        /// deltaFlagsDTO itself must not be null.
        /// </summary>
        static bool GetDeltaFlagValue(DeltaFlagListDTO deltaFlagsDTO, DataRow row, int seqID)
        {
            bool isSet = false;
            // A null result means no flag at that sequence and leaves isSet false.
            DeltaFlagDTO deltaFlagDTO = deltaFlagsDTO.GetDeltaFlag(seqID);

            if (deltaFlagDTO != null)
            {
                string systemName = deltaFlagDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    // A configured SystemName that the current result set lacks is treated as
                    // unset, not as an error.
                    if (row.Table.Columns.Contains(systemName))
                    {
                        // Convert.ToBoolean accepts a bit value, an integer (0 is false, non-zero
                        // true) or the strings "True" and "False"; any other text throws
                        // FormatException.
                        if (!Convert.IsDBNull(row[systemName]))
                            isSet = Convert.ToBoolean(row[systemName]);
                    }
                }
            }

            return isSet;
        }

        /// <summary>
        /// Text counterpart of GetDeltaFlagValue: looks the slot up with GetDeltaTextFlag and
        /// returns the column's text, or "" when any link is missing.
        /// </summary>
        static string GetDeltaFlagTextValue(DeltaFlagListDTO deltaFlagsDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaFlagDTO deltaFlagDTO = deltaFlagsDTO.GetDeltaTextFlag(seqID);

            if (deltaFlagDTO != null)
            {
                string systemName = deltaFlagDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    if (row.Table.Columns.Contains(systemName))
                    {
                        if (!Convert.IsDBNull(row[systemName]))
                            displayValue = Convert.ToString(row[systemName]);
                    }
                }
            }

            return displayValue;
        }


        /// <summary>
        /// Returns the raw SystemName column for category slot seqID, without a suffix. It gives ""
        /// when the slot is unconfigured, the column is absent or the value is NULL.
        /// </summary>
        static string GetDeltaCatEnrolValue(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {                
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    if (row.Table.Columns.Contains(systemName))
                    {
                        if (!Convert.IsDBNull(row[systemName]))
                            displayValue = Convert.ToString(row[systemName]);
                    }
                }
            }

            return displayValue;
        }

        /// <summary>
        /// Reads the category's companion column named SystemName plus "_Info"; SystemName S reads
        /// S_Info.
        /// </summary>
        static string GetDeltaCatInfoValue(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    // The suffix is appended to the name taken from the list, so the result set
                    // must use exactly that spelling for the slot to fill.
                    string infoField = systemName + "_Info";
                    if (row.Table.Columns.Contains(infoField))
                    {
                        if (!Convert.IsDBNull(row[infoField]))
                            displayValue = Convert.ToString(row[infoField]);
                    }
                }
            }

            return displayValue;
        }

        /// <summary>
        /// Reads SystemName plus "_ScoreTrend", for example S_ScoreTrend; a missing column gives
        /// "".
        /// </summary>
        static string GetDeltaCatTrendValue(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    string trendField = systemName + "_ScoreTrend";
                    if (row.Table.Columns.Contains(trendField))
                    {
                        if (!Convert.IsDBNull(row[trendField]))
                            displayValue = Convert.ToString(row[trendField]);
                    }
                }
            }

            return displayValue;
        }

        /// <summary>
        /// Reads SystemName plus "_Value"; used only in the ShowAllCategoryValues mode.
        /// </summary>
        static string GetDeltaCatStudentValue(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    string valueField = systemName + "_Value";
                    if (row.Table.Columns.Contains(valueField))
                    {
                        if (!Convert.IsDBNull(row[valueField]))
                            displayValue = Convert.ToString(row[valueField]);
                    }
                }
            }

            return displayValue;
        }

        /// <summary>
        /// Reads SystemName plus "_Score"; used only in the ShowDeltaScores mode.
        /// </summary>
        static string GetDeltaCatStudentScore(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    string valueField = systemName + "_Score";
                    if (row.Table.Columns.Contains(valueField))
                    {
                        if (!Convert.IsDBNull(row[valueField]))
                            displayValue = Convert.ToString(row[valueField]);
                    }
                }
            }

            return displayValue;
        }

        /// <summary>
        /// Reads the same SystemName plus "_ScoreTrend" column as GetDeltaCatTrendValue, so in
        /// ShowChanges mode it returns the same text.
        /// </summary>
        static string GetDeltaCatStudentChange(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID)
        {
            string displayValue = "";
            DeltaCategoryDTO deltaCategoryDTO = deltaCategoriesDTO.GetDeltaCategory(seqID);

            if (deltaCategoryDTO != null)
            {
                string systemName = deltaCategoryDTO.SystemName;
                if (!string.IsNullOrEmpty(systemName))
                {
                    string changeField = systemName + "_ScoreTrend";
                    if (row.Table.Columns.Contains(changeField))
                    {
                        if (!Convert.IsDBNull(row[changeField]))
                            displayValue = Convert.ToString(row[changeField]);
                    }
                }
            }

            return displayValue;
        }



        #endregion


        #region ExtraData

        /// <summary>
        /// Formats DOB with the project's date-string extension. A null DOB gives "", because the
        /// copies leave DOB null when the column has never held a value.
        /// </summary>
        public string DOBstring
        {
            get
            {
                if (DOB.HasValue)
                {
                    return DOB.Value.ToQuavaroDateString();
                }
                return "";
            }
        }

        /// <summary>
        /// StartDate cannot be null, so DateTime.MinValue serves as the unset marker; a genuine
        /// MinValue date would also render blank.
        /// </summary>
        public string StartDatestring
        {
            get
            {
                string startDateString = "";
                if (StartDate != DateTime.MinValue)
                    startDateString = StartDate.ToQuavaroDateString();
                return startDateString;
            }
        }

        /// <summary>
        /// Same MinValue rule for the planned end date.
        /// </summary>
        public string PlannedEndDatestring
        {
            get
            {
                string plannedEndDateString = "";
                if (PlannedEndDate != DateTime.MinValue)
                    plannedEndDateString = PlannedEndDate.ToQuavaroDateString();
                return plannedEndDateString;
            }
        }

        /// <summary>
        /// Same MinValue rule for the actual end date.
        /// </summary>
        public string ActualEndDatestring
        {
            get
            {
                string actualEndDateString = "";
                if (ActualEndDate != DateTime.MinValue)
                    actualEndDateString = ActualEndDate.ToQuavaroDateString();
                return actualEndDateString;
            }
        }
        #endregion
        
        #region Properties

        /// <summary>
        /// 0 on a new instance; every Copy method sets it, to -1 when the source column is NULL.
        /// </summary>
        public int ID;

        /// <summary>
        /// The only field with an initializer; the copies fill it from CollegeStructure when that
        /// column is present.
        /// </summary>
        public string DepartmentName = "";
        /// <summary>
        /// -1 means no group. It is set from the caller or, in the VA, EM and Skills copies, from
        /// TeachingGroupID.
        /// </summary>
        public int GroupID;
        /// <summary>
        /// -1 when unknown; CopyDeltaRowStudent and CopyDeltaRowVA do not set it.
        /// </summary>
        public int CourseID;
        /// <summary>
        /// Text, from a method parameter or from AcademicYearID in the enrolment Delta copy.
        /// </summary>
        public string AcademicYear;
        /// <summary>
        /// Filled only by the two EM-style copies.
        /// </summary>
        public string CurrentYear;

        public int EnrolmentID;
        /// <summary>
        /// false on a new instance, but the VA and EM copies default it to true when the column is
        /// missing or NULL.
        /// </summary>
        public bool IsStudentInSync;
        public string StudentRef;
        public string Surname;
        public string Forenames;
        public string Gender;
        /// <summary>
        /// Held as text from AgeOn31Aug.
        /// </summary>
        public string Age;
        /// <summary>
        /// Nullable, unlike the enrolment dates below; null renders as "" in DOBstring.
        /// </summary>
        public DateTime? DOB;
        public string Ethnicity;

        public string GroupType;
        public string GroupCode;
        public string GroupTitle;

        public string CourseCode;
        public string CourseTitle;

        public string LearningAimRef;
        public string LearningAimTitle;

        public string Qualification;
        public string QualificationDescription;

        public string InYearValueAdded; //Decimal that will be stored as string
        /// <summary>
        /// Null exactly when InYearValueAdded is "" after a VA copy; it is the numeric side of the
        /// in-year indicator key.
        /// </summary>
        public decimal? InYearValueAddedDec;

        public string FinalValueAdded;  //Decimal that will be stored as string
        /// <summary>
        /// Null exactly when FinalValueAdded is "" after a VA copy; it feeds the enrolment-grade
        /// indicator key.
        /// </summary>
        public decimal? FinalValueAddedDec;

        /// <summary>
        /// Copied with the column value's own ToString, without a numeric conversion.
        /// </summary>
        public string InYearValueAdddedvsNat;
        public string FinalValueAddedvsNat;


        public string VA_Type;          //Carteisan or Pomp
        public string EM_Type;          //Standard, Enhanced or None
        public string IYProgressMostRecent;           //Decimal that will be stored as string
        /// <summary>
        /// Numeric twin of IYProgressMostRecent, set only in CopyDataRowEM; the in-year indicator
        /// key subtracts it from 1000.
        /// </summary>
        public decimal? IYProgressMostRecentDec;

        public string MostRecentIYPoints;
        /// <summary>
        /// From CappedPoints, or from endpoints when that column is absent.
        /// </summary>
        public string CappedPoints;

        public string Progress;
        public string CappedProgress;    //Decimal that will be stored as string
        /// <summary>
        /// Twin of CappedProgress in CopyDataRowEM, used for the enrolment-grade indicator key.
        /// </summary>
        public decimal? CappedProgressDec;

        public string OutcomeDescription;
        public string OutcomeID;

        /// <summary>
        /// From MaximumAvailablePoints or, when that column is absent, Enr_MaxPts.
        /// </summary>
        public string MaximumAvailablePoints;
        public string MaxPotentialProgress;

        public string TargetGrade;
        public string TargetPoints;

        /// <summary>
        /// Counts and approval are copied as raw text from EM rows, not parsed.
        /// </summary>
        public string NumCont;
        public string NumComp;
        public string NumWD;
        /// <summary>
        /// From WDNumDaysAfterStart, or from WDNumDays when the first column is absent.
        /// </summary>
        public string WDNumDays;
        public string NumApproved;
        public string Approved;

        public string Duration;
        public string Size;
        public string NVQLevel;
        public string Cohort;
        /// <summary>
        /// Non-nullable: DateTime.MinValue means not set, and the Datestring properties render it
        /// as "".
        /// </summary>
        public DateTime StartDate;
        public DateTime PlannedEndDate;
        public DateTime ActualEndDate;

        public String EnrolmentGrade; //Qualification End Grade

        /// <summary>
        /// Pipe characters in the source become newlines, and a NULL becomes the literal
        /// REQUIRES_LOADING.
        /// </summary>
        public string InyearValueAddedPopupInfo;
        public string FinalValueAddedPopupInfo;

        public string OriginOfQOEText; //e.g. Potential ILP Start Grade is GCSE English (Lang.) Grade E

        public string MostRecentBelowTarget;
        public string MostRecentAboveTarget;
        public string MostRecentAtTarget;

        public string EnrolmentGradeBelowTarget;
        public string EnrolmentGradeAboveTarget;
        public string EnrolmentGradeAtTarget;

        /// <summary>
        /// From MostRecentCollegeEstPoints2dp; the copies do not reset it, so a NULL keeps the
        /// earlier value.
        /// </summary>
        public decimal? MostRecentCollegeEstPoints;

        public string MostRecentNationalDataYear;

        /// <summary>
        /// Column text plus, when a progress value is present, "_" and a zero-padded
        /// 1000-minus-value key, for example X_0987.5.
        /// </summary>
        public string AboveBelowOnTargetIndicator;
        public string AboveBelowOnTargetIndicator_EnrolmentGrade;

        /// <summary>
        /// Cumulative keys, built only by CopyDataRowEM from the cumulative progress values.
        /// </summary>
        public string CumulativeAboveBelowOnTargetIndicator;
        public string CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade;

        /// <summary>
        /// Set only by the Delta enrolment and student copies; false when NULL.
        /// </summary>
        public bool IsWatchListed;

        public string DeltaOverallScore;
        public string DeltaOverallScoreTrend;
        /// <summary>
        /// DateTime.MinValue until a Delta student copy finds a value; this class has no
        /// display-string property for it.
        /// </summary>
        public DateTime LatestDataDate;
        /// <summary>
        /// 0 when the week is missing.
        /// </summary>
        public int LatestDataWeek;

        /// <summary>
        /// Null until a Skills copy finds the column.
        /// </summary>
        public int? CountOfSkillsCourseQuestion;

        /// <summary>
        /// PeriodN is filled from StudentAvg_Period0N (Period10 for ten) and stays null when that
        /// block is absent.
        /// </summary>
        public decimal? StudentAvg_Period1;
        public decimal? StudentAvg_Period2;
        public decimal? StudentAvg_Period3;
        public decimal? StudentAvg_Period4;
        public decimal? StudentAvg_Period5;
        public decimal? StudentAvg_Period6;
        public decimal? StudentAvg_Period7;
        public decimal? StudentAvg_Period8;
        public decimal? StudentAvg_Period9;
        public decimal? StudentAvg_Period10;

        /// <summary>
        /// Student counts per period, held as nullable decimals from StudentCt_Period0N.
        /// </summary>
        public decimal? StudentCt_Period1;
        public decimal? StudentCt_Period2;
        public decimal? StudentCt_Period3;
        public decimal? StudentCt_Period4;
        public decimal? StudentCt_Period5;
        public decimal? StudentCt_Period6;
        public decimal? StudentCt_Period7;
        public decimal? StudentCt_Period8;
        public decimal? StudentCt_Period9;
        public decimal? StudentCt_Period10;

        /// <summary>
        /// Course averages per period from CourseAvg_Period0N, gated on CourseAvg_Period01.
        /// </summary>
        public decimal? CourseAvg_Period1;
        public decimal? CourseAvg_Period2;
        public decimal? CourseAvg_Period3;
        public decimal? CourseAvg_Period4;
        public decimal? CourseAvg_Period5;
        public decimal? CourseAvg_Period6;
        public decimal? CourseAvg_Period7;
        public decimal? CourseAvg_Period8;
        public decimal? CourseAvg_Period9;
        public decimal? CourseAvg_Period10;

        /// <summary>
        /// Course counts per period from CourseCt_Period0N, inside the same gate.
        /// </summary>
        public decimal? CourseCt_Period1;
        public decimal? CourseCt_Period2;
        public decimal? CourseCt_Period3;
        public decimal? CourseCt_Period4;
        public decimal? CourseCt_Period5;
        public decimal? CourseCt_Period6;
        public decimal? CourseCt_Period7;
        public decimal? CourseCt_Period8;
        public decimal? CourseCt_Period9;
        public decimal? CourseCt_Period10;

        /// <summary>
        /// Overall averages per period from AvgAnswerValueNN.
        /// </summary>
        public decimal? OverallAvg_Period1;
        public decimal? OverallAvg_Period2;
        public decimal? OverallAvg_Period3;
        public decimal? OverallAvg_Period4;
        public decimal? OverallAvg_Period5;
        public decimal? OverallAvg_Period6;
        public decimal? OverallAvg_Period7;
        public decimal? OverallAvg_Period8;
        public decimal? OverallAvg_Period9;
        public decimal? OverallAvg_Period10;

        /// <summary>
        /// Overall counts per period from CountOfAnswersNN.
        /// </summary>
        public decimal? OverallCt_Period1;
        public decimal? OverallCt_Period2;
        public decimal? OverallCt_Period3;
        public decimal? OverallCt_Period4;
        public decimal? OverallCt_Period5;
        public decimal? OverallCt_Period6;
        public decimal? OverallCt_Period7;
        public decimal? OverallCt_Period8;
        public decimal? OverallCt_Period9;
        public decimal? OverallCt_Period10;

        /// <summary>
        /// Holds a different column depending on the copy: SystemName in the enrolment copy, or
        /// SystemName_Score, _Value or _ScoreTrend in the student copy according to radioSelected.
        /// </summary>
        public string Cat1;
        /// <summary>
        /// Always the SystemName_Info column for the slot.
        /// </summary>
        public string CatInfo1;
        /// <summary>
        /// SystemName_ScoreTrend, set only by the student copy.
        /// </summary>
        public string CatTrend1;

        public string Cat2;
        public string CatInfo2;
        public string CatTrend2;

        public string Cat3;
        public string CatInfo3;
        public string CatTrend3;

        public string Cat4;
        public string CatInfo4;
        public string CatTrend4;

        public string Cat5;
        public string CatInfo5;
        public string CatTrend5;

        public string Cat6;
        public string CatInfo6;
        public string CatTrend6;

        public string Cat7;
        public string CatInfo7;
        public string CatTrend7;

        public string Cat8;
        public string CatInfo8;
        public string CatTrend8;

        public string Cat9;
        public string CatInfo9;
        public string CatTrend9;

        public string Cat10;
        public string CatInfo10;
        public string CatTrend10;

        public string Cat11;
        public string CatInfo11;
        public string CatTrend11;

        public string Cat12;
        public string CatInfo12;
        public string CatTrend12;

        public string Cat13;
        public string CatInfo13;
        public string CatTrend13;

        public string Cat14;
        public string CatInfo14;
        public string CatTrend14;

        public string Cat15;
        public string CatInfo15;
        public string CatTrend15;

        public string Cat16;
        public string CatInfo16;
        public string CatTrend16;

        public string Cat17;
        public string CatInfo17;
        public string CatTrend17;

        public string Cat18;
        public string CatInfo18;
        public string CatTrend18;

        public string Cat19;
        public string CatInfo19;
        public string CatTrend19;

        public string Cat20;
        public string CatInfo20;
        public string CatTrend20;

        /// <summary>
        /// Boolean flags for slots 1 to 12; false when unconfigured, missing or NULL.
        /// </summary>
        public bool Flag1;
        public bool Flag2;
        public bool Flag3;
        public bool Flag4;
        public bool Flag5;
        public bool Flag6;
        public bool Flag7;
        public bool Flag8;
        public bool Flag9;
        public bool Flag10;
        public bool Flag11;
        public bool Flag12;

        /// <summary>
        /// Text flags for slots 13 to 18; "" when unconfigured, missing or NULL.
        /// </summary>
        public string Flag13;
        public string Flag14;
        public string Flag15;
        public string Flag16;
        public string Flag17;
        public string Flag18;

        /// <summary>
        /// Decimal printed as text, from QOEPoints.
        /// </summary>
        public string QOEPoints;
        public string CountOfMappedQOE;

        public string MostRecentCollegeEstGrade;
        public string MostRecentCollegeEstGradeInflated;
        public string PersonalTargetGrade;

        /// <summary>
        /// From CompletionDescription, or from CompletionStatus in the Delta copies.
        /// </summary>
        public string CompletionDescription;
        /// <summary>
        /// Filled from a column only by the EM-style copies.
        /// </summary>
        public string CompletionID;

        /// <summary>
        /// From PointN_Grade in the VA copy and IYGradeN in the EM-style copies.
        /// </summary>
        public string Grade1;
        public string Grade2;
        public string Grade3;
        public string Grade4;
        public string Grade5;
        public string Grade6;
        public string Grade7;
        public string Grade8;
        public string Grade9;
        public string Grade10;
        public string Grade11;
        public string Grade12;

        /// <summary>
        /// From PointN_Notes, required in the VA copy and optional in the EM-style copies.
        /// </summary>
        public string Notes1;
        public string Notes2;
        public string Notes3;
        public string Notes4;
        public string Notes5;
        public string Notes6;
        public string Notes7;
        public string Notes8;
        public string Notes9;
        public string Notes10;
        public string Notes11;
        public string Notes12;

        /// <summary>
        /// From PointN_EffortDescription.
        /// </summary>
        public string EffortGrade1;
        public string EffortGrade2;
        public string EffortGrade3;
        public string EffortGrade4;
        public string EffortGrade5;
        public string EffortGrade6;
        public string EffortGrade7;
        public string EffortGrade8;
        public string EffortGrade9;
        public string EffortGrade10;
        public string EffortGrade11;
        public string EffortGrade12;

        /// <summary>
        /// Raw text from IYPointsN, set only by the EM-style copies.
        /// </summary>
        public string Points1;
        public string Points2;
        public string Points3;
        public string Points4;
        public string Points5;
        public string Points6;
        public string Points7;
        public string Points8;
        public string Points9;
        public string Points10;
        public string Points11;
        public string Points12;

        /// <summary>
        /// Read from the required PriorAttainment_KS4 column in the EM-style copies and cleared by
        /// the VA copies.
        /// </summary>
        public string PriorAttainmentKS4;

        /// <summary>
        /// Decimal text from StartPoints in the EM-style copies.
        /// </summary>
        public string StartPoints;

        public string StartPointsInfo;

        /// <summary>
        /// From OGHighestPreviousGCSEGrade when present.
        /// </summary>
        public string OverrideStartGrade;
        public string QoEStartGrade;
        public string StartQualType;
        public string StartInfo;
        public bool IsStartGradeChanged;

        /// <summary>
        /// Decimal text from InitialStart, set only by CopyDataRowEM.
        /// </summary>
        public string InitialStart;
        public string CumulativeStartPoints;
        public string CumulativeProgress;
        public string CumulativeStartQOE_HighestGrade;
        public string CumulativeStartQOE_HighestQualType;
        public string CumulativeStartInfo;
        public string CumulativeMaxPotentialProgress;

        public string CumulativeTargetGrade;
        public string CumulativeTargetPoints;

        /// <summary>
        /// Text twin of CumulativeIYProgressMostRecentDec, filled only by CopyDataRowEM.
        /// </summary>
        public String CumulativeIYProgressMostRecent;
        public decimal? CumulativeIYProgressMostRecentDec;

        /// <summary>
        /// Text twin of CumulativeCappedProgressDec, feeding the cumulative enrolment-grade key.
        /// </summary>
        public String CumulativeCappedProgress;
        public decimal? CumulativeCappedProgressDec;

        /// <summary>
        /// Decimal text from the optional CumulativeIYProgressN columns.
        /// </summary>
        public string CumulativeIYProgress1;
        public string CumulativeIYProgress2;
        public string CumulativeIYProgress3;
        public string CumulativeIYProgress4;
        public string CumulativeIYProgress5;
        public string CumulativeIYProgress6;
        public string CumulativeIYProgress7;
        public string CumulativeIYProgress8;
        public string CumulativeIYProgress9;
        public string CumulativeIYProgress10;
        public string CumulativeIYProgress11;
        public string CumulativeIYProgress12;

        /// <summary>
        /// Verbatim text from the Delta copies; "" when NULL.
        /// </summary>
        public string UserDefinedString1;
        public string UserDefinedString2;
        public string UserDefinedString3;
        public string UserDefinedString4;
        public string UserDefinedString5;
        public string UserDefinedString6;
        public string UserDefinedString7;
        public string UserDefinedString8;

        /// <summary>
        /// Decimal printed as text; "" when NULL.
        /// </summary>
        public string UserDefinedNumber;
        public string UserDefinedNumber2;
        /// <summary>
        /// The date part only, cut to midnight by .Date.
        /// </summary>
        public DateTime? UserDefinedDate;
        /// <summary>
        /// Display text for UserDefinedDate, "" when the column is NULL.
        /// </summary>
        public string UserDefinedDateString;

        #endregion
    }

    // The Delta grid's view radio buttons (1 scores, 2 category values, 3 changes), as DeltaController reads them.
    public enum DeltaViewOptionValuesEnum { ShowDeltaScores = 1, ShowAllCategoryValues = 2, ShowChanges = 3 }
}
