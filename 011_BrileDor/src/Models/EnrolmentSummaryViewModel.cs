/*
 * Holds one enrolment's summary row for display and editing, and fills itself from a
 * System.Data.DataRow. CopyDatasetToViewModel is the one path in. It reads each column by name and
 * turns DBNull into an empty string for most text properties. It leaves nullable decimals and
 * dates unset on DBNull, and keeps each date both as a DateTime and as text made by the
 * ToOnegradeDateString extension. The department name and the cumulative columns are optional and
 * checked with Columns.Contains first; every other column it reads must exist in the row's table,
 * or the DataRow indexer throws. The data-annotation attributes tell views how to label, format
 * and allow editing of each property.
 */
using System;
using System.ComponentModel.DataAnnotations;
using TC.DAL.Extensions;

namespace BrileDor.Models
{
    /// <summary>
    /// A property bag with one copy method and no explicit constructor. On a new instance, every
    /// string and nullable value is null until CopyDatasetToViewModel, a model binder or a caller
    /// sets it.
    /// </summary>
    public class EnrolmentSummaryViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps the key out of scaffolded views. CopyDatasetToViewModel
        /// fills it with Convert.ToInt32, which throws on DBNull, so the ID column must be present
        /// and non-null in every row.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }
        public string TypeOfData { get; set; }
        /// <summary>
        /// Hidden from scaffolding, as ID is.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GroupID { get; set; }
        [Display(Name = "Dummy"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string Dummy { get; set; }
        /// <summary>
        /// Filled with Convert.ToString and no DBNull check. Convert.ToString of DBNull.Value
        /// returns an empty string, so a null year ends up as "" rather than null.
        /// </summary>
        [Display(Name = "AcademicYearID"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string AcademicYearID { get; set; }
        /// <summary>
        /// The copy does not clear this to an empty string first. A DBNull CurrentYear leaves
        /// whatever value was there before, which is null on a new instance.
        /// </summary>
        [Display(Name = "CurrentYear"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string CurrentYear { get; set; }
        /// <summary>
        /// Read the same unguarded way as AcademicYearID, so a DBNull reference becomes an empty
        /// string.
        /// </summary>
        [Display(Name = "StudentRef"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string StudentRef { get; set; }
        /// <summary>
        /// Surname and Forenames are assigned only when the column is not DBNull and are not
        /// cleared first, so either can still be null after the copy.
        /// </summary>
        [Display(Name = "Surname"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string Surname { get; set; }
        [Display(Name = "Forenames"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string Forenames { get; set; }

        [Display(Name = "Age"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string Age { get; set; }

        /// <summary>
        /// Held as text: whatever the database type, the row value goes through Convert.ToString.
        /// It is not assigned on DBNull.
        /// </summary>
        [Display(Name = "Age On 31Aug"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string AgeOn31Aug { get; set; }
        /// <summary>
        /// Text twin of DOB for display. The copy sets it to an empty string first, so a missing
        /// date shows as blank, then replaces it with the ToOnegradeDateString form when the date
        /// is present.
        /// </summary>
        [Display(Name = "DOB"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string DOBstring { get; set; }
        /// <summary>
        /// Nullable so that a DBNull date of birth stays null. The copy does not reset it and sets
        /// it only when the column has a value.
        /// </summary>
        [Display(Name = "DOB"), DataTypeAttribute(DataType.DateTime), Editable(false)]
        public DateTime? DOB { get; set; }
        /// <summary>
        /// An empty string when the LearningAimRef column is DBNull.
        /// </summary>
        [Display(Name = "LearningAim Ref"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string LearningAimRef { get; set; }
        /// <summary>
        /// Read from the column named LearningAimRefTitle, not LearningAimTitle. A rename on either
        /// side has to keep this mapping in step inside CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "LearningAim Title"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string LearningAimTitle { get; set; }
        /// <summary>
        /// Comes from the optional CollegeStructure column. It stays an empty string when the row's
        /// table has no such column or the value is DBNull.
        /// </summary>
        [Display(Name = "Department Name"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string DepartmentName { get; set; }
        /// <summary>
        /// Marked editable. Filled as text from the NotionalNVQLevel column, and empty on DBNull.
        /// </summary>
        [Display(Name = "Level"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string Level { get; set; }
        /// <summary>
        /// Start, planned end and actual end dates each come as a pair. One is a string made by
        /// ToOnegradeDateString for display, empty when the column is DBNull. The other is a
        /// nullable DateTime carrying the DisplayFormat below.
        /// </summary>
        [Display(Name = "Start Date"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string StartDatestring { get; set; }
        /// <summary>
        /// DisplayFormat renders dd/MM/yyyy in both display and edit templates, so 5 March 2021
        /// shows as 05/03/2021. The value stays null when the StartDate column is DBNull.
        /// </summary>
        [Display(Name = "StartDate"), DataTypeAttribute(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true), Editable(false)]
        public DateTime? StartDate { get; set; }
        [Display(Name = "Planned End Date"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string PlannedEndDatestring { get; set; }
        /// <summary>
        /// Same dd/MM/yyyy format as StartDate. Null when PlannedEndDate is DBNull.
        /// </summary>
        [Display(Name = "PlannedEndDate"), DataTypeAttribute(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true), Editable(false)]
        public DateTime? PlannedEndDate { get; set; }
        [Display(Name = "Actual End Date"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string ActualEndDatestring { get; set; }
        /// <summary>
        /// Same pattern again: a DBNull ActualEndDate leaves this null and ActualEndDatestring
        /// empty.
        /// </summary>
        [Display(Name = "ActualEndDate"), DataTypeAttribute(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true), Editable(false)]
        public DateTime? ActualEndDate { get; set; }
        /// <summary>
        /// CompletionID and OutcomeID are copied as strings whatever their column type, and are
        /// empty on DBNull.
        /// </summary>
        [Display(Name = "CompletionID"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string CompletionID { get; set; }
        [Display(Name = "Outcome ID"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string OutcomeID { get; set; }
        /// <summary>
        /// Empty on DBNull. CourseTitle, read the same way, sits with the other fields further
        /// down.
        /// </summary>
        [Display(Name = "Course Code"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string CourseCode { get; set; }
        /// <summary>
        /// Filled from the PriorAttainment_KS4 column (with an underscore) through
        /// Convert.ToDecimal. On DBNull it is not assigned, so it stays null on a new instance.
        /// </summary>
        [Display(Name = "PriorAttainmentKS4"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? PriorAttainmentKS4 { get; set; }
        /// <summary>
        /// StartPoints follows the same nullable-decimal rule as PriorAttainmentKS4.
        /// </summary>
        [Display(Name = "StartPoints"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? StartPoints { get; set; }
        /// <summary>
        /// StartQOE_HighestGrade, StartQOE_HighestQualType and StartInfo are set to empty strings
        /// before their columns are read, so DBNull shows as blank rather than null.
        /// </summary>
        [Display(Name = "StartQOE_HighestGrade"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string StartQOE_HighestGrade { get; set; }
        [Display(Name = "StartQOE_HighestQualType"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string StartQOE_HighestQualType { get; set; }
        [Display(Name = "StartInfo"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string StartInfo { get; set; }
        /// <summary>
        /// Takes its value from the MaximumAvailablePoints column, not from a column named
        /// Enr_MaxPoints.
        /// </summary>
        [Display(Name = "Enr_MaxPoints"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? Enr_MaxPoints { get; set; }
        [Display(Name = "MaxPotentialProgress"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? MaxPotentialProgress { get; set; }
        /// <summary>
        /// TargetGrade and TargetPoints carry only Display and Editable, with no DataType hint.
        /// TargetGrade becomes an empty string on DBNull, while TargetPoints stays null.
        /// </summary>
        [Display(Name = "TargetGrade"), Editable(false)]
        public string TargetGrade { get; set; }
        [Display(Name = "TargetPoints"), Editable(false)]
        public decimal? TargetPoints { get; set; }
        /// <summary>
        /// EnrolmentGrade and MappedGrade are both read-only text, each empty when its column is
        /// DBNull.
        /// </summary>
        [Display(Name = "EnrolmentGrade"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string EnrolmentGrade { get; set; }
        [Display(Name = "MappedGrade"), DataTypeAttribute(DataType.Text), Editable(false)]
        public string MappedGrade { get; set; }
        /// <summary>
        /// CappedPoints and CappedProgress are nullable decimals, filled only when their columns
        /// hold a value.
        /// </summary>
        [Display(Name = "CappedPoints"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? CappedPoints { get; set; }
        [Display(Name = "CappedProgress"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? CappedProgress { get; set; }
        [Display(Name = "NumCont"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string NumCont { get; set; }
        [Display(Name = "NumComp"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string NumComp { get; set; }
        [Display(Name = "NumWD"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string NumWD { get; set; }
        [Display(Name = "NumWDDays"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string NumWDDays { get; set; }
        [Display(Name = "NumApproved"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string NumApproved { get; set; }
        [Editable(false)]
        public string InitialStart { get; set; }
        /// <summary>
        /// The Cumulative properties are strings even where the source column is numeric. The copy
        /// converts decimals with decimal.ToString(), which uses the current culture and keeps the
        /// stored scale. A value held as 12.50m becomes "12.50", or "12,50" under a culture with a
        /// comma separator.
        /// </summary>
        [Editable(false)]
        public string CumulativeStartPoints { get; set; }
        /// <summary>
        /// Like every other Cumulative value, this is empty both when its column is missing from
        /// the table and when it is DBNull. A blank value cannot tell those two cases apart.
        /// </summary>
        [Editable(false)]
        public string CumulativeProgress { get; set; }
        [Editable(false)]
        public string CumulativeCappedProgress { get; set; }
        /// <summary>
        /// CumulativeStartQOE_HighestGrade, CumulativeStartQOE_HighestQualType, CumulativeStartInfo
        /// and CumulativeTargetGrade are copied as text with Convert.ToString, not through a
        /// decimal.
        /// </summary>
        [Editable(false)]
        public string CumulativeStartQOE_HighestGrade { get; set; }
        [Editable(false)]
        public string CumulativeStartQOE_HighestQualType { get; set; }
        [Editable(false)]
        public string CumulativeStartInfo { get; set; }
        [Editable(false)]
        public string CumulativeMaxPotentialProgress { get; set; }
        [Editable(false)]
        public string CumulativeTargetGrade { get; set; }
        [Editable(false)]
        public string CumulativeTargetPoints { get; set; }
        /// <summary>
        /// Optional column, like the rest of the cumulative set. Its decimal is turned into text
        /// the same way.
        /// </summary>
        [Editable(false)]
        public string CumulativeIYProgressMostRecent { get; set; }
        // IY columns
        [Display(Name = "IYGrade1"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade1 { get; set; }
        /// <summary>
        /// Each numbered slot from 1 to 12 has a grade string, a points decimal and a progress
        /// decimal. The copy reads all thirty-six columns without a Columns.Contains check, so each
        /// must exist in the source table. Grades become empty on DBNull; points and progress stay
        /// null.
        /// </summary>
        [Display(Name = "IYPoints1"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints1 { get; set; }
        /// <summary>
        /// A DBNull progress leaves this null, which stays distinct from a stored zero.
        /// </summary>
        [Display(Name = "IYProgress1"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress1 { get; set; }
        [Display(Name = "IYGrade2"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade2 { get; set; }
        [Display(Name = "IYPoints2"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints2 { get; set; }
        [Display(Name = "IYProgress2"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress2 { get; set; }
        [Display(Name = "IYGrade3"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade3 { get; set; }
        [Display(Name = "IYPoints3"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints3 { get; set; }
        [Display(Name = "IYProgress3"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress3 { get; set; }
        [Display(Name = "IYGrade4"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade4 { get; set; }
        [Display(Name = "IYPoints4"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints4 { get; set; }
        [Display(Name = "IYProgress4"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress4 { get; set; }
        [Display(Name = "IYGrade5"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade5 { get; set; }
        [Display(Name = "IYPoints5"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints5 { get; set; }
        [Display(Name = "IYProgress5"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress5 { get; set; }
        [Display(Name = "IYGrade6"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade6 { get; set; }
        [Display(Name = "IYPoints6"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints6 { get; set; }
        [Display(Name = "IYProgress6"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress6 { get; set; }
        [Display(Name = "IYGrade7"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade7 { get; set; }
        [Display(Name = "IYPoints7"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints7 { get; set; }
        [Display(Name = "IYProgress7"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress7 { get; set; }
        [Display(Name = "IYGrade8"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade8 { get; set; }
        [Display(Name = "IYPoints8"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints8 { get; set; }
        [Display(Name = "IYProgress8"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress8 { get; set; }
        [Display(Name = "IYGrade9"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade9 { get; set; }
        [Display(Name = "IYPoints9"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints9 { get; set; }
        [Display(Name = "IYProgress9"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress9 { get; set; }
        [Display(Name = "IYGrade10"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade10 { get; set; }
        [Display(Name = "IYPoints10"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints10 { get; set; }
        [Display(Name = "IYProgress10"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress10 { get; set; }
        [Display(Name = "IYGrade11"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade11 { get; set; }
        [Display(Name = "IYPoints11"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints11 { get; set; }
        [Display(Name = "IYProgress11"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress11 { get; set; }
        [Display(Name = "IYGrade12"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYGrade12 { get; set; }
        [Display(Name = "IYPoints12"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYPoints12 { get; set; }
        /// <summary>
        /// Slot 12 is the last. Adding a slot needs a new property triple here, a new
        /// CumulativeIYProgress property and new read blocks in CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "IYProgress12"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgress12 { get; set; }
        /// <summary>
        /// Has no Display attribute, so label helpers fall back to the property name. It is text,
        /// and empty when its column is DBNull.
        /// </summary>
        [DataTypeAttribute(DataType.Text), Editable(true)]
        public string IYMostRecentPoint { get; set; }
        /// <summary>
        /// The most recent grade, points and progress come from their own columns in the row. The
        /// copy does not work them out from the twelve numbered slots.
        /// </summary>
        [Display(Name = "MostRecentIYGrade"), DataTypeAttribute(DataType.Text), Editable(true)]
        public string MostRecentIYGrade { get; set; }
        [Display(Name = "MostRecentIYPoints"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? MostRecentIYPoints { get; set; }
        [Display(Name = "IYProgressMostRecent"), DataTypeAttribute(DataType.Text), Editable(true)]
        public decimal? IYProgressMostRecent { get; set; }
        //Cumulative
        [Editable(false)]
        public string CumulativeIYProgress1 { get; set; }
        /// <summary>
        /// CumulativeIYProgress1 to 12 are optional columns. Before reading, each one is checked
        /// with Columns.Contains and for DBNull, then converted from decimal to text.
        /// </summary>
        [Editable(false)]
        public string CumulativeIYProgress2 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress3 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress4 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress5 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress6 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress7 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress8 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress9 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress10 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress11 { get; set; }
        /// <summary>
        /// Last of the cumulative slots, matching IYProgress12.
        /// </summary>
        [Editable(false)]
        public string CumulativeIYProgress12 { get; set; }

        //other fields
        public string CompletionStatus { get; set; }
        /// <summary>
        /// These carry no attributes, so scaffolding and label helpers use their defaults.
        /// CopyDatasetToViewModel fills each one from a column that must exist in the row.
        /// </summary>
        public string CourseTitle { get; set; }
        public string EthnicityCode { get; set; }
        /// <summary>
        /// Filled from the column named Ethnicity.
        /// </summary>
        public string EthnicityDefinition { get; set; }
        public string Exempt_DiffDisab { get; set; }
        /// <summary>
        /// Read from Exempt_LessThan150Hrs, a shorter name than the property's.
        /// </summary>
        public string Exempt_LessThan150Hours { get; set; }
        public string Exempt_Overseas { get; set; }
        public string FreeSchoolMeal { get; set; }
        public string Gender { get; set; }
        public string LLDDandHealthProblemCode { get; set; }
        /// <summary>
        /// Filled from the LLDDandHealthProblem column.
        /// </summary>
        public string LLDDandHealthProblemDefinition { get; set; }
        public string OutcomeDescription { get; set; }
        public string PersonalTargetGrade { get; set; }
        public string TeachingGroupCode { get; set; }
        public string TeachingGroupTitle { get; set; }
        public string TutorGroupCode { get; set; }
        /// <summary>
        /// Held as text: whatever the column type, the value passes through Convert.ToString.
        /// </summary>
        public string WDNumDaysAfterStart { get; set; }
        /// <summary>
        /// Each of the eight student user-defined strings defaults to an empty string on DBNull.
        /// </summary>
        public string StudentUserDefinedString1 { get; set; }
        public string StudentUserDefinedString2 { get; set; }
        public string StudentUserDefinedString3 { get; set; }
        public string StudentUserDefinedString4 { get; set; }
        public string StudentUserDefinedString5 { get; set; }
        public string StudentUserDefinedString6 { get; set; }
        public string StudentUserDefinedString7 { get; set; }
        public string StudentUserDefinedString8 { get; set; }
        /// <summary>
        /// StudentUserDefinedNumber1 reads the unsuffixed StudentUserDefinedNumber column, while
        /// Number2 reads StudentUserDefinedNumber2.
        /// </summary>
        public decimal? StudentUserDefinedNumber1 { get; set; }
        public decimal? StudentUserDefinedNumber2 { get; set; }
        /// <summary>
        /// Nullable date, left null on DBNull. Unlike the enrolment dates, it has no string twin.
        /// </summary>
        public DateTime? StudentUserDefinedDate { get; set; }
        public string EnrolmentUserDefinedString1 { get; set; }
        public string EnrolmentUserDefinedString2 { get; set; }
        public string EnrolmentUserDefinedString3 { get; set; }
        public string EnrolmentUserDefinedString4 { get; set; }
        public string EnrolmentUserDefinedString5 { get; set; }
        public string EnrolmentUserDefinedString6 { get; set; }
        public string EnrolmentUserDefinedString7 { get; set; }
        public string EnrolmentUserDefinedString8 { get; set; }
        /// <summary>
        /// Same mapping as the student numbers: EnrolmentUserDefinedNumber1 comes from the
        /// unsuffixed EnrolmentUserDefinedNumber column.
        /// </summary>
        public decimal? EnrolmentUserDefinedNumber1 { get; set; }
        public decimal? EnrolmentUserDefinedNumber2 { get; set; }
        public DateTime? EnrolmentUserDefinedDate { get; set; }
        /// <summary>
        /// Four course user-defined strings, each empty on DBNull.
        /// </summary>
        public string CourseUserDefinedString1 { get; set; }
        public string CourseUserDefinedString2 { get; set; }
        public string CourseUserDefinedString3 { get; set; }
        public string CourseUserDefinedString4 { get; set; }
        /// <summary>
        /// Summary points cumulative
        /// </summary>
        public string SPcum { get { return "Cumulative"; } }
        /// <summary>
        /// Summary points in year
        /// </summary>
        public string SPyear { get { return "InYear"; } }

        /// <summary>
        /// Copies one row into this instance, property by property, and keeps no reference to the
        /// row. Most text properties are set to an empty string first, then overwritten when the
        /// column has a value. Nullable decimals and dates, plus Surname, Forenames, AgeOn31Aug and
        /// CurrentYear, are assigned only when not DBNull. Reusing an instance for a second row can
        /// therefore carry values over from the first. A missing column throws ArgumentException
        /// from the indexer, except CollegeStructure and the Cumulative columns, which are checked
        /// first.
        /// </summary>
        public void CopyDatasetToViewModel(System.Data.DataRow row)
        {
            // Convert.ToInt32 accepts any numeric value that fits in Int32. DBNull or an
            // out-of-range value throws and ends the copy here, before any other property is set.
            ID = Convert.ToInt32(row["ID"]);
            // StudentRef and AcademicYearID skip the IsDBNull check. Convert.ToString turns DBNull
            // into an empty string, so the result matches the guarded fields below.
            StudentRef = Convert.ToString(row["StudentRef"]);
            AcademicYearID = Convert.ToString(row["AcademicYearID"]);
            // These four are guarded but not cleared first, so on DBNull they keep their earlier
            // value.
            if (!Convert.IsDBNull(row["Surname"]))
                Surname = Convert.ToString(row["Surname"]);
            if (!Convert.IsDBNull(row["Forenames"]))
                Forenames = Convert.ToString(row["Forenames"]);
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
                AgeOn31Aug = Convert.ToString(row["AgeOn31Aug"]); 
            if (!Convert.IsDBNull(row["CurrentYear"]))
                CurrentYear = Convert.ToString(row["CurrentYear"]);
            // Cleared first so that a null date shows as an empty string rather than null in
            // views.
            DOBstring = "";
            if (!Convert.IsDBNull(row["DOB"]))
            {
                // The value is converted twice, once for the DateTime and once for the text. If
                // the column holds a string, Convert.ToDateTime parses it using the current
                // culture.
                DOB = Convert.ToDateTime(row["DOB"]);
                DOBstring = Convert.ToDateTime(row["DOB"]).ToOnegradeDateString();
            }
            // From here on, the usual pattern is: assign the empty default, then overwrite it only
            // when the column is not DBNull.
            CourseCode = "";
            if (!Convert.IsDBNull(row["CourseCode"]))
                CourseCode = Convert.ToString(row["CourseCode"]);
            CourseTitle = "";
            if (!Convert.IsDBNull(row["CourseTitle"]))
                CourseTitle = Convert.ToString(row["CourseTitle"]);
            TeachingGroupCode = "";
            if (!Convert.IsDBNull(row["TeachingGroupCode"]))
                TeachingGroupCode = Convert.ToString(row["TeachingGroupCode"]);
            TeachingGroupTitle = "";
            if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
                TeachingGroupTitle = Convert.ToString(row["TeachingGroupTitle"]);
            LearningAimRef = "";
            if (!Convert.IsDBNull(row["LearningAimRef"]))
                LearningAimRef = Convert.ToString(row["LearningAimRef"]);
            LearningAimTitle = "";
            // The source column is LearningAimRefTitle.
            if (!Convert.IsDBNull(row["LearningAimRefTitle"]))
                LearningAimTitle = Convert.ToString(row["LearningAimRefTitle"]);
            DepartmentName = "";
            // Columns.Contains is checked before the indexer, so rows from a table without
            // CollegeStructure still load, with DepartmentName left empty.
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
            }
            Level = "";
            // Level comes from NotionalNVQLevel.
            if (!Convert.IsDBNull(row["NotionalNVQLevel"]))
                Level = Convert.ToString(row["NotionalNVQLevel"]);
            // Each date block sets the string and the DateTime together. After this call, a
            // non-empty StartDatestring always has a matching StartDate.
            StartDatestring = "";
            if (!Convert.IsDBNull(row["StartDate"]))
            {
                StartDatestring = Convert.ToDateTime(row["StartDate"]).ToOnegradeDateString();
                StartDate = Convert.ToDateTime(row["StartDate"]);
            }
            PlannedEndDatestring = "";
            if (!Convert.IsDBNull(row["PlannedEndDate"]))
            {
                PlannedEndDatestring = Convert.ToDateTime(row["PlannedEndDate"]).ToOnegradeDateString();
                PlannedEndDate = Convert.ToDateTime(row["PlannedEndDate"]);
            }
            ActualEndDatestring = "";
            if (!Convert.IsDBNull(row["ActualEndDate"]))
            {
                ActualEndDatestring = Convert.ToDateTime(row["ActualEndDate"]).ToOnegradeDateString();
                ActualEndDate = Convert.ToDateTime(row["ActualEndDate"]);
            }
            CompletionID = "";
            if (!Convert.IsDBNull(row["CompletionID"]))
                CompletionID = Convert.ToString(row["CompletionID"]);
            OutcomeID = "";
            if (!Convert.IsDBNull(row["OutcomeID"]))
                OutcomeID = Convert.ToString(row["OutcomeID"]);
            // Numeric columns go through Convert.ToDecimal. A string value that does not parse as
            // a number in the current culture throws FormatException.
            if (!Convert.IsDBNull(row["PriorAttainment_KS4"]))
                PriorAttainmentKS4 = Convert.ToDecimal(row["PriorAttainment_KS4"]);
            if (!Convert.IsDBNull(row["StartPoints"]))
                StartPoints = Convert.ToDecimal(row["StartPoints"]);
            StartQOE_HighestGrade = "";
            if (!Convert.IsDBNull(row["StartQOE_HighestGrade"]))
                StartQOE_HighestGrade = Convert.ToString(row["StartQOE_HighestGrade"]);
            StartQOE_HighestQualType = "";
            if (!Convert.IsDBNull(row["StartQOE_HighestQualType"]))
                StartQOE_HighestQualType = Convert.ToString(row["StartQOE_HighestQualType"]);
            StartInfo = "";
            if (!Convert.IsDBNull(row["StartInfo"]))
                StartInfo = Convert.ToString(row["StartInfo"]);
            // Enr_MaxPoints takes its value from MaximumAvailablePoints.
            if (!Convert.IsDBNull(row["MaximumAvailablePoints"]))
                Enr_MaxPoints = Convert.ToDecimal(row["MaximumAvailablePoints"]);
            if (!Convert.IsDBNull(row["MaxPotentialProgress"]))
                MaxPotentialProgress = Convert.ToDecimal(row["MaxPotentialProgress"]);
            TargetGrade = "";
            if (!Convert.IsDBNull(row["TargetGrade"]))
                TargetGrade = Convert.ToString(row["TargetGrade"]);
            if (!Convert.IsDBNull(row["TargetPoints"]))
                TargetPoints = Convert.ToDecimal(row["TargetPoints"]);
            EnrolmentGrade = "";
            if (!Convert.IsDBNull(row["EnrolmentGrade"]))
                EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);
            MappedGrade = "";
            if (!Convert.IsDBNull(row["MappedGrade"]))
                MappedGrade = Convert.ToString(row["MappedGrade"]);
            if (!Convert.IsDBNull(row["CappedPoints"]))
                CappedPoints = Convert.ToDecimal(row["CappedPoints"]);
            if (!Convert.IsDBNull(row["CappedProgress"]))
                CappedProgress = Convert.ToDecimal(row["CappedProgress"]);
            // Cumulative columns may be absent. Each block clears the property, checks
            // Columns.Contains, then DBNull, and only then converts the value to decimal text in
            // the current culture.
            CumulativeProgress = "";
            if (row.Table.Columns.Contains("CumulativeProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeProgress"]))
                    CumulativeProgress = Convert.ToDecimal(row["CumulativeProgress"]).ToString();
            }
            CumulativeStartPoints = "";
            if (row.Table.Columns.Contains("CumulativeStartPoints"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartPoints"]))
                    CumulativeStartPoints = Convert.ToDecimal(row["CumulativeStartPoints"]).ToString();
            }
            CumulativeStartQOE_HighestGrade = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestGrade"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartQOE_HighestGrade"]))
                    CumulativeStartQOE_HighestGrade = Convert.ToString(row["CumulativeStartQOE_HighestGrade"]);
            }
            CumulativeStartQOE_HighestQualType = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestQualType"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartQOE_HighestQualType"]))
                    CumulativeStartQOE_HighestQualType = Convert.ToString(row["CumulativeStartQOE_HighestQualType"]);
            }
            CumulativeStartInfo = "";
            if (row.Table.Columns.Contains("CumulativeStartInfo"))
            {
                if (!Convert.IsDBNull(row["CumulativeStartInfo"]))
                    CumulativeStartInfo = Convert.ToString(row["CumulativeStartInfo"]);
            }
            CumulativeMaxPotentialProgress = "";
            if (row.Table.Columns.Contains("CumulativeMaxPotentialProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeMaxPotentialProgress"]))
                    CumulativeMaxPotentialProgress = Convert.ToDecimal(row["CumulativeMaxPotentialProgress"]).ToString();
            }
            CumulativeTargetGrade = "";
            if (row.Table.Columns.Contains("CumulativeTargetGrade"))
            {
                if (!Convert.IsDBNull(row["CumulativeTargetGrade"]))
                    CumulativeTargetGrade = Convert.ToString(row["CumulativeTargetGrade"]);
            }
            CumulativeTargetPoints = "";
            if (row.Table.Columns.Contains("CumulativeTargetPoints"))
            {
                if (!Convert.IsDBNull(row["CumulativeTargetPoints"]))
                    CumulativeTargetPoints = Convert.ToDecimal(row["CumulativeTargetPoints"]).ToString();
            }
            CumulativeCappedProgress = "";
            if (row.Table.Columns.Contains("CumulativeCappedProgress"))
            {
                if (!Convert.IsDBNull(row["CumulativeCappedProgress"]))
                    CumulativeCappedProgress = Convert.ToDecimal(row["CumulativeCappedProgress"]).ToString();
            }
            CumulativeIYProgressMostRecent = "";
            if (row.Table.Columns.Contains("CumulativeIYProgressMostRecent"))
            {
                if (!Convert.IsDBNull(row["CumulativeIYProgressMostRecent"]))
                    CumulativeIYProgressMostRecent = Convert.ToDecimal(row["CumulativeIYProgressMostRecent"]).ToString();
            }
            // The twelve CumulativeIYProgress blocks repeat the same guard, and slot n reads
            // column CumulativeIYProgressn. For example, slot 3 reads CumulativeIYProgress3.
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
            // Unlike their cumulative counterparts, the in-year slots have no Columns.Contains
            // guard, so the table must include IYGrade1 through IYProgress12.
            IYGrade1 = "";
            if (!Convert.IsDBNull(row["IYGrade1"]))
                IYGrade1 = Convert.ToString(row["IYGrade1"]);
            // Points and progress are not cleared first, so on DBNull they stay null on a new
            // instance.
            if (!Convert.IsDBNull(row["IYPoints1"]))
                IYPoints1 = Convert.ToDecimal(row["IYPoints1"]);
            if (!Convert.IsDBNull(row["IYProgress1"]))
                IYProgress1 = Convert.ToDecimal(row["IYProgress1"]);
            IYGrade2 = "";
            if (!Convert.IsDBNull(row["IYGrade2"]))
                IYGrade2 = Convert.ToString(row["IYGrade2"]);
            if (!Convert.IsDBNull(row["IYPoints2"]))
                IYPoints2 = Convert.ToDecimal(row["IYPoints2"]);
            if (!Convert.IsDBNull(row["IYProgress2"]))
                IYProgress2 = Convert.ToDecimal(row["IYProgress2"]);
            IYGrade3 = "";
            if (!Convert.IsDBNull(row["IYGrade3"]))
                IYGrade3 = Convert.ToString(row["IYGrade3"]);
            if (!Convert.IsDBNull(row["IYPoints3"]))
                IYPoints3 = Convert.ToDecimal(row["IYPoints3"]);
            if (!Convert.IsDBNull(row["IYProgress3"]))
                IYProgress3 = Convert.ToDecimal(row["IYProgress3"]);
            IYGrade4 = "";
            if (!Convert.IsDBNull(row["IYGrade4"]))
                IYGrade4 = Convert.ToString(row["IYGrade4"]);
            if (!Convert.IsDBNull(row["IYPoints4"]))
                IYPoints4 = Convert.ToDecimal(row["IYPoints4"]);
            if (!Convert.IsDBNull(row["IYProgress4"]))
                IYProgress4 = Convert.ToDecimal(row["IYProgress4"]);
            IYGrade5 = "";
            if (!Convert.IsDBNull(row["IYGrade5"]))
                IYGrade5 = Convert.ToString(row["IYGrade5"]);
            if (!Convert.IsDBNull(row["IYPoints5"]))
                IYPoints5 = Convert.ToDecimal(row["IYPoints5"]);
            if (!Convert.IsDBNull(row["IYProgress5"]))
                IYProgress5 = Convert.ToDecimal(row["IYProgress5"]);
            IYGrade6 = "";
            if (!Convert.IsDBNull(row["IYGrade6"]))
                IYGrade6 = Convert.ToString(row["IYGrade6"]);
            if (!Convert.IsDBNull(row["IYPoints6"]))
                IYPoints6 = Convert.ToDecimal(row["IYPoints6"]);
            if (!Convert.IsDBNull(row["IYProgress6"]))
                IYProgress6 = Convert.ToDecimal(row["IYProgress6"]);
            IYGrade7 = "";
            if (!Convert.IsDBNull(row["IYGrade7"]))
                IYGrade7 = Convert.ToString(row["IYGrade7"]);
            if (!Convert.IsDBNull(row["IYPoints7"]))
                IYPoints7 = Convert.ToDecimal(row["IYPoints7"]);
            if (!Convert.IsDBNull(row["IYProgress7"]))
                IYProgress7 = Convert.ToDecimal(row["IYProgress7"]);
            IYGrade8 = "";
            if (!Convert.IsDBNull(row["IYGrade8"]))
                IYGrade8 = Convert.ToString(row["IYGrade8"]);
            if (!Convert.IsDBNull(row["IYPoints8"]))
                IYPoints8 = Convert.ToDecimal(row["IYPoints8"]);
            if (!Convert.IsDBNull(row["IYProgress8"]))
                IYProgress8 = Convert.ToDecimal(row["IYProgress8"]);
            IYGrade9 = "";
            if (!Convert.IsDBNull(row["IYGrade9"]))
                IYGrade9 = Convert.ToString(row["IYGrade9"]);
            if (!Convert.IsDBNull(row["IYPoints9"]))
                IYPoints9 = Convert.ToDecimal(row["IYPoints9"]);
            if (!Convert.IsDBNull(row["IYProgress9"]))
                IYProgress9 = Convert.ToDecimal(row["IYProgress9"]);
            IYGrade10 = "";
            if (!Convert.IsDBNull(row["IYGrade10"]))
                IYGrade10 = Convert.ToString(row["IYGrade10"]);
            if (!Convert.IsDBNull(row["IYPoints10"]))
                IYPoints10 = Convert.ToDecimal(row["IYPoints10"]);
            if (!Convert.IsDBNull(row["IYProgress10"]))
                IYProgress10 = Convert.ToDecimal(row["IYProgress10"]);
            IYGrade11 = "";
            if (!Convert.IsDBNull(row["IYGrade11"]))
                IYGrade11 = Convert.ToString(row["IYGrade11"]);
            if (!Convert.IsDBNull(row["IYPoints11"]))
                IYPoints11 = Convert.ToDecimal(row["IYPoints11"]);
            if (!Convert.IsDBNull(row["IYProgress11"]))
                IYProgress11 = Convert.ToDecimal(row["IYProgress11"]);
            IYGrade12 = "";
            if (!Convert.IsDBNull(row["IYGrade12"]))
                IYGrade12 = Convert.ToString(row["IYGrade12"]);
            if (!Convert.IsDBNull(row["IYPoints12"]))
                IYPoints12 = Convert.ToDecimal(row["IYPoints12"]);
            if (!Convert.IsDBNull(row["IYProgress12"]))
                IYProgress12 = Convert.ToDecimal(row["IYProgress12"]);
            // IYMostRecentPoint is read as text even if the column is numeric.
            IYMostRecentPoint = "";
            if (!Convert.IsDBNull(row["IYMostRecentPoint"]))
                IYMostRecentPoint = Convert.ToString(row["IYMostRecentPoint"]);
            MostRecentIYGrade = "";
            if (!Convert.IsDBNull(row["MostRecentIYGrade"]))
                MostRecentIYGrade = Convert.ToString(row["MostRecentIYGrade"]);
            if (!Convert.IsDBNull(row["MostRecentIYPoints"]))
                MostRecentIYPoints = Convert.ToDecimal(row["MostRecentIYPoints"]);
            if (!Convert.IsDBNull(row["IYProgressMostRecent"]))
                IYProgressMostRecent = Convert.ToDecimal(row["IYProgressMostRecent"]);
            // The remaining fields follow the empty-default pattern; the columns whose names
            // differ from their properties are noted below.
            CompletionStatus = "";
            if (!Convert.IsDBNull(row["CompletionStatus"]))
                CompletionStatus = Convert.ToString(row["CompletionStatus"]);
            EthnicityCode = "";
            if (!Convert.IsDBNull(row["EthnicityCode"]))
                EthnicityCode = Convert.ToString(row["EthnicityCode"]);
            EthnicityDefinition = "";
            // Reads the Ethnicity column into EthnicityDefinition.
            if (!Convert.IsDBNull(row["Ethnicity"]))
                EthnicityDefinition = Convert.ToString(row["Ethnicity"]);
            Exempt_DiffDisab = "";
            if (!Convert.IsDBNull(row["Exempt_DiffDisab"]))
                Exempt_DiffDisab = Convert.ToString(row["Exempt_DiffDisab"]);
            Exempt_LessThan150Hours = "";
            // Reads the Exempt_LessThan150Hrs column.
            if (!Convert.IsDBNull(row["Exempt_LessThan150Hrs"]))
                Exempt_LessThan150Hours = Convert.ToString(row["Exempt_LessThan150Hrs"]);
            Exempt_Overseas = "";
            if (!Convert.IsDBNull(row["Exempt_Overseas"]))
                Exempt_Overseas = Convert.ToString(row["Exempt_Overseas"]);
            FreeSchoolMeal = "";
            if (!Convert.IsDBNull(row["FreeSchoolMeal"]))
                FreeSchoolMeal = Convert.ToString(row["FreeSchoolMeal"]);
            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
                Gender = Convert.ToString(row["Gender"]);
            LLDDandHealthProblemCode = "";
            if (!Convert.IsDBNull(row["LLDDandHealthProblemCode"]))
                LLDDandHealthProblemCode = Convert.ToString(row["LLDDandHealthProblemCode"]);
            LLDDandHealthProblemDefinition = "";
            // Reads LLDDandHealthProblem into the Definition property, while the Code property
            // above reads LLDDandHealthProblemCode.
            if (!Convert.IsDBNull(row["LLDDandHealthProblem"]))
                LLDDandHealthProblemDefinition = Convert.ToString(row["LLDDandHealthProblem"]);
            OutcomeDescription = "";
            if (!Convert.IsDBNull(row["OutcomeDescription"]))
                OutcomeDescription = Convert.ToString(row["OutcomeDescription"]);
            PersonalTargetGrade = "";
            if (!Convert.IsDBNull(row["PersonalTargetGrade"]))
                PersonalTargetGrade = Convert.ToString(row["PersonalTargetGrade"]);
            TutorGroupCode = "";
            if (!Convert.IsDBNull(row["TutorGroupCode"]))
                TutorGroupCode = Convert.ToString(row["TutorGroupCode"]);
            WDNumDaysAfterStart = "";
            if (!Convert.IsDBNull(row["WDNumDaysAfterStart"]))
                WDNumDaysAfterStart = Convert.ToString(row["WDNumDaysAfterStart"]);
            StudentUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString1"]))
                StudentUserDefinedString1 = Convert.ToString(row["StudentUserDefinedString1"]);
            StudentUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString2"]))
                StudentUserDefinedString2 = Convert.ToString(row["StudentUserDefinedString2"]);
            StudentUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString3"]))
                StudentUserDefinedString3 = Convert.ToString(row["StudentUserDefinedString3"]);
            StudentUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString4"]))
                StudentUserDefinedString4 = Convert.ToString(row["StudentUserDefinedString4"]);
            StudentUserDefinedString5 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString5"]))
                StudentUserDefinedString5 = Convert.ToString(row["StudentUserDefinedString5"]);
            StudentUserDefinedString6 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString6"]))
                StudentUserDefinedString6 = Convert.ToString(row["StudentUserDefinedString6"]);
            StudentUserDefinedString7 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString7"]))
                StudentUserDefinedString7 = Convert.ToString(row["StudentUserDefinedString7"]);
            StudentUserDefinedString8 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString8"]))
                StudentUserDefinedString8 = Convert.ToString(row["StudentUserDefinedString8"]);
            // The first student number comes from the unsuffixed StudentUserDefinedNumber column.
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber"]))
                StudentUserDefinedNumber1 = Convert.ToDecimal(row["StudentUserDefinedNumber"]);
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber2"]))
                StudentUserDefinedNumber2 = Convert.ToDecimal(row["StudentUserDefinedNumber2"]);
            // A DateTime column value passes through unchanged, time part included.
            if (!Convert.IsDBNull(row["StudentUserDefinedDate"]))
                StudentUserDefinedDate = Convert.ToDateTime(row["StudentUserDefinedDate"]);
            EnrolmentUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString1"]))
                EnrolmentUserDefinedString1 = Convert.ToString(row["EnrolmentUserDefinedString1"]);
            EnrolmentUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString2"]))
                EnrolmentUserDefinedString2 = Convert.ToString(row["EnrolmentUserDefinedString2"]);
            EnrolmentUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString3"]))
                EnrolmentUserDefinedString3 = Convert.ToString(row["EnrolmentUserDefinedString3"]);
            EnrolmentUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString4"]))
                EnrolmentUserDefinedString4 = Convert.ToString(row["EnrolmentUserDefinedString4"]);
            EnrolmentUserDefinedString5 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString5"]))
                EnrolmentUserDefinedString5 = Convert.ToString(row["EnrolmentUserDefinedString5"]);
            EnrolmentUserDefinedString6 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString6"]))
                EnrolmentUserDefinedString6 = Convert.ToString(row["EnrolmentUserDefinedString6"]);
            EnrolmentUserDefinedString7 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString7"]))
                EnrolmentUserDefinedString7 = Convert.ToString(row["EnrolmentUserDefinedString7"]);
            EnrolmentUserDefinedString8 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString8"]))
                EnrolmentUserDefinedString8 = Convert.ToString(row["EnrolmentUserDefinedString8"]);
            // The first enrolment number likewise comes from the unsuffixed column name.
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedNumber"]))
                EnrolmentUserDefinedNumber1 = Convert.ToDecimal(row["EnrolmentUserDefinedNumber"]);
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedNumber2"]))
                EnrolmentUserDefinedNumber2 = Convert.ToDecimal(row["EnrolmentUserDefinedNumber2"]);
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedDate"]))
                EnrolmentUserDefinedDate = Convert.ToDateTime(row["EnrolmentUserDefinedDate"]);
            // The copy ends with the four course user-defined strings. Nothing is worked out from
            // the copied values afterwards.
            CourseUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString1"]))
                CourseUserDefinedString1 = Convert.ToString(row["CourseUserDefinedString1"]);
            CourseUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString2"]))
                CourseUserDefinedString2 = Convert.ToString(row["CourseUserDefinedString2"]);
            CourseUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString3"]))
                CourseUserDefinedString3 = Convert.ToString(row["CourseUserDefinedString3"]);
            CourseUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString4"]))
                CourseUserDefinedString4 = Convert.ToString(row["CourseUserDefinedString4"]);
        }

    }
}
