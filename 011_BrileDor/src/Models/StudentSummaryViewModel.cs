/*
 * Holds one student's summary for an MVC view and fills it from a single ADO.NET DataRow through
 * CopyDatasetToViewModel. The data annotations on the properties tell MVC scaffolding and the
 * display and editor templates how to label, format and lock each field. The copy method maps
 * result-set columns onto properties, sometimes under a different name. Most columns are read by
 * indexer with no check and so must exist in the row's table; only the Cumulative columns are
 * looked up first and may be absent. A DBNull value leaves nullable numbers and a few strings
 * untouched, and turns most other strings into an empty string.
 */
using System;
using System.Data;
using System.ComponentModel.DataAnnotations;
using System.Web.Mvc;
using System.Web.UI;
using System.Web;
using TC.DAL.Extensions;
using TC.DAL;

namespace BrileDor.Models
{
    /// <summary>
    /// A flat set of public auto-properties: a caller creates an instance and then calls
    /// CopyDatasetToViewModel to populate it. Nothing is computed on read except the two constant
    /// SP properties at the end.
    /// </summary>
    public class StudentSummaryViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps ID out of scaffolded views, but it is still filled from the
        /// row's ID column. That column must be non-null, because Convert.ToInt32 throws on DBNull.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }
        /// <summary>
        /// TypeOfData is never assigned by CopyDatasetToViewModel, so it stays null unless a caller
        /// sets it.
        /// </summary>
        public string TypeOfData { get; set; }

        /// <summary>
        /// Hidden from scaffolding and not read from the row, so GroupID stays 0 unless a caller
        /// assigns it.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GroupID { get; set; }


        /// <summary>
        /// Dummy is not filled from any column. Editable(false) marks it read-only for templates
        /// that honour the attribute.
        /// </summary>
        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Dummy { get; set; }

        /// <summary>
        /// Kept as a string even when the column is numeric, because the copy uses
        /// Convert.ToString; an integer 7 in the column becomes "7".
        /// </summary>
        [Display(Name = "AcademicYearID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }

        /// <summary>
        /// CompletionStatus is not assigned by CopyDatasetToViewModel and keeps whatever a caller
        /// puts in it.
        /// </summary>
        [Display(Name = "CompletionStatus")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionStatus { get; set; }

        /// <summary>
        /// CurrentYear is only assigned when its column is non-null, so a DBNull leaves the
        /// previous value, which is null on a new instance.
        /// </summary>
        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CurrentYear { get; set; }

        /// <summary>
        /// StudentRef is read with no DBNull check; Convert.ToString turns DBNull into an empty
        /// string rather than throwing.
        /// </summary>
        [Display(Name = "StudentRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StudentRef { get; set; }

        /// <summary>
        /// Surname and Forenames are not reset to "" when the column is DBNull, unlike the
        /// demographic strings further down, so on a new instance they stay null.
        /// </summary>
        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Surname { get; set; }

        [Display(Name = "Forenames")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Forenames { get; set; }

        /// <summary>
        /// Age is never filled by the copy method; the age the row supplies goes into AgeOn31Aug
        /// instead.
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Age { get; set; }

        /// <summary>
        /// A nullable int: after a copy, null means the AgeOn31Aug column held DBNull.
        /// </summary>
        [Display(Name = "Age On 31Aug")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public int? AgeOn31Aug { get; set; }

        /// <summary>
        /// A preformatted text form of the date, set to "" when the date is null. It shares the
        /// "DOB" display label with the DateTime property below.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }

        /// <summary>
        /// The typed date, marked DataType.DateTime so that templates can treat it as a date. The
        /// copy method sets it together with DOBstring from the same column.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [Editable(false)]
        public DateTime? DOB { get; set; }



        /// <summary>
        /// Filled from the column PriorAttainment_KS4, which has an underscore the property lacks,
        /// so renaming one means editing the copy method too.
        /// </summary>
        [Display(Name = "PriorAttainmentKS4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? PriorAttainmentKS4 { get; set; }
        
        /// <summary>
        /// From here to IYProgressMostRecent, the numeric properties are Editable(true) but carry
        /// the DataType.Text hint. Each one holds the raw nullable value and stays null when its
        /// column is DBNull.
        /// </summary>
        [Display(Name = "StartPoints")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? StartPoints { get; set; }

        /// <summary>
        /// Unlike the numbers around it, this string and the next two are reset to "" before the
        /// copy, so they are never null afterwards.
        /// </summary>
        [Display(Name = "StartQOE_HighestGrade")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string StartQOE_HighestGrade { get; set; }

        [Display(Name = "StartQOE_HighestQualType")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string StartQOE_HighestQualType { get; set; }

        [Display(Name = "StartInfo")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string StartInfo { get; set; }

        /// <summary>
        /// With ApplyFormatInEditMode, the "{0:0.00}" format is used by both the display and the
        /// edit templates: 12.5 shows as "12.50" and 7.456 as "7.46". The value comes from the
        /// column Enr_MaxPts.
        /// </summary>
        [Display(Name = "Enr_MaxPoints")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [DisplayFormat(ApplyFormatInEditMode = true, DataFormatString = "{0:0.00}")]
        public decimal? Enr_MaxPoints { get; set; }

        [Display(Name = "MaxPotentialProgress")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? MaxPotentialProgress { get; set; }

        /// <summary>
        /// NumCont through NumApproved are filled by Convert.ToInt32. If a column holds a
        /// fractional decimal, Convert rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
        /// </summary>
        [Display(Name = "NumCont")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public int? NumCont { get; set; }

        [Display(Name = "NumComp")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public int? NumComp { get; set; }

        [Display(Name = "NumWD")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public int? NumWD { get; set; }

        /// <summary>
        /// Filled from the column WDNumDays, whose word order differs from the property name.
        /// </summary>
        [Display(Name = "NumWDDays")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public int? NumWDDays { get; set; }

        [Display(Name = "NumApproved")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public int? NumApproved { get; set; }

        [Display(Name = "EndPoints")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? EndPoints { get; set; }

        [Display(Name = "CappedProgress")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? CappedProgress { get; set; }

        /// <summary>
        /// IYPoints1 to IYPoints12 and IYProgress1 to IYProgress12 come in numbered pairs, and each
        /// maps to the column of exactly the same name. Adding a thirteenth pair needs the
        /// properties here and matching guarded blocks in CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "IYPoints1")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints1 { get; set; }

        [Display(Name = "IYProgress1")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress1 { get; set; }

        [Display(Name = "IYPoints2")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints2 { get; set; }

        [Display(Name = "IYProgress2")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress2 { get; set; }

        [Display(Name = "IYPoints3")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints3 { get; set; }

        [Display(Name = "IYProgress3")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress3 { get; set; }

        [Display(Name = "IYPoints4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints4 { get; set; }

        [Display(Name = "IYProgress4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress4 { get; set; }

        [Display(Name = "IYPoints5")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints5 { get; set; }

        [Display(Name = "IYProgress5")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress5 { get; set; }

        [Display(Name = "IYPoints6")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints6 { get; set; }

        [Display(Name = "IYProgress6")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress6 { get; set; }

        [Display(Name = "IYPoints7")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints7 { get; set; }

        [Display(Name = "IYProgress7")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress7 { get; set; }

        [Display(Name = "IYPoints8")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints8 { get; set; }

        [Display(Name = "IYProgress8")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress8 { get; set; }

        [Display(Name = "IYPoints9")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints9 { get; set; }

        [Display(Name = "IYProgress9")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress9 { get; set; }

        [Display(Name = "IYPoints10")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints10 { get; set; }

        [Display(Name = "IYProgress10")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress10 { get; set; }

        [Display(Name = "IYPoints11")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints11 { get; set; }

        [Display(Name = "IYProgress11")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress11 { get; set; }

        [Display(Name = "IYPoints12")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPoints12 { get; set; }

        [Display(Name = "IYProgress12")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgress12 { get; set; }


        /// <summary>
        /// These three most-recent values are copied from their own columns. The code does not
        /// derive them from the numbered pairs above.
        /// </summary>
        [Display(Name = "IYMostRecentPoint")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYMostRecentPoint { get; set; }

        [Display(Name = "IYPointsMostRecent")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYPointsMostRecent { get; set; }

        [Display(Name = "IYProgressMostRecent")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? IYProgressMostRecent { get; set; }

        /// <summary>
        /// InitialStart through CumulativeIYProgress12 are unannotated strings. Each is filled only
        /// when the row's table has the column, and is otherwise "". The numeric ones pass through
        /// decimal and then ToString under the current culture, so 1.50 gives "1.50" (decimal keeps
        /// its scale), or "1,50" where the comma is the decimal separator.
        /// </summary>
        public string InitialStart { get; set; }
        public string CumulativeStartPoints { get; set; }
        public string CumulativeProgress { get; set; }
        public string CumulativeCappedProgress { get; set; }
        /// <summary>
        /// The StartQOE and StartInfo cumulative strings are copied with a plain ToString of the
        /// raw value and go through no decimal conversion.
        /// </summary>
        public string CumulativeStartQOE_HighestGrade { get; set; }
        public string CumulativeStartQOE_HighestQualType { get; set; }
        public string CumulativeStartInfo { get; set; }
        public string CumulativeMaxPotentialProgress { get; set; }

        /// <summary>
        /// Neither target property is assigned by CopyDatasetToViewModel; both stay null unless a
        /// caller sets them.
        /// </summary>
        public string CumulativeTargetGrade { get; set; }
        public string CumulativeTargetPoints { get; set; }

        /// <summary>
        /// The most-recent value is kept apart from the twelve numbered cumulative values that
        /// follow, and each is filled by its own guarded block.
        /// </summary>
        public string CumulativeIYProgressMostRecent { get; set; }
        public string CumulativeIYProgress1 { get; set; }
        public string CumulativeIYProgress2 { get; set; }
        public string CumulativeIYProgress3 { get; set; }
        public string CumulativeIYProgress4 { get; set; }
        public string CumulativeIYProgress5 { get; set; }
        public string CumulativeIYProgress6 { get; set; }
        public string CumulativeIYProgress7 { get; set; }
        public string CumulativeIYProgress8 { get; set; }
        public string CumulativeIYProgress9 { get; set; }
        public string CumulativeIYProgress10 { get; set; }
        public string CumulativeIYProgress11 { get; set; }
        public string CumulativeIYProgress12 { get; set; }

        /// <summary>
        /// EthnicityCode through TutorGroupCode are plain strings with no annotations. The copy
        /// first sets each to "" and then overwrites it when the column is non-null, so none of
        /// them is null after a copy.
        /// </summary>
        public string EthnicityCode { get; set; }
        public string EthnicityDefinition { get; set; }

        public string Exempt_DiffDisab { get; set; }
        /// <summary>
        /// Read from the column Exempt_LessThan150Hrs, which is abbreviated compared with the
        /// property name.
        /// </summary>
        public string Exempt_LessThan150Hours { get; set; }
        public string Exempt_Overseas { get; set; }
        public string FreeSchoolMeal { get; set; }
        public string Gender { get; set; }
        public string LLDDandHealthProblemCode { get; set; }
        public string LLDDandHealthProblemDefinition { get; set; }
        public string TutorGroupCode { get; set; }

        /// <summary>
        /// UserDefinedField1 to UserDefinedField8 are read from the columns
        /// StudentUserDefinedString1 to StudentUserDefinedString8. The display name follows the
        /// property name, not the column name.
        /// </summary>
        [Display(Name = "UserDefinedField1")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField1 { get; set; }

        [Display(Name = "UserDefinedField2")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField2 { get; set; }
        [Display(Name = "UserDefinedField3")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField3 { get; set; }
        [Display(Name = "UserDefinedField4")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField4 { get; set; }
        [Display(Name = "UserDefinedField5")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField5 { get; set; }
        [Display(Name = "UserDefinedField6")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField6 { get; set; }
        [Display(Name = "UserDefinedField7")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField7 { get; set; }
        [Display(Name = "UserDefinedField8")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField8 { get; set; }

        /// <summary>
        /// Read from the column StudentUserDefinedNumber, which has no numeric suffix; the second
        /// number reads the suffixed name StudentUserDefinedNumber2.
        /// </summary>
        [Display(Name = "StudentUserDefinedNumber1")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? StudentUserDefinedNumber1 { get; set; }
        [Display(Name = "StudentUserDefinedNumber2")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? StudentUserDefinedNumber2 { get; set; }

        /// <summary>
        /// A nullable date that carries the DataType.Text hint, so templates get a text hint rather
        /// than a date hint for it.
        /// </summary>
        [Display(Name = "StudentUserDefinedDate")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public DateTime? StudentUserDefinedDate { get; set; }

        /// <summary>
        /// Returns the constant "Cumulative" on every read. There is no setter, so model binding
        /// cannot change it.
        /// </summary>
        public string SPcum {
            get
            {
                return "Cumulative";
            }
        }
        /// <summary>
        /// Returns the constant "InYear", giving views a second fixed string next to SPcum.
        /// </summary>
        public string SPyear
        {
            get
            {
                return "InYear";
            }
        }

        /// <summary>
        /// Copies one row into this instance by column name. Every column read without a
        /// Columns.Contains check must exist, or the DataRow indexer throws ArgumentException.
        /// Nullable numbers, dates and a few strings are only written when their column is
        /// non-null, so reusing one instance for a second row would keep first-row values wherever
        /// the second row has DBNull. A fresh instance per row keeps rows from mixing.
        /// </summary>
        public void CopyDatasetToViewModel(DataRow row)
        {
            // Convert.ToInt32 throws InvalidCastException on DBNull and FormatException on a
            // non-numeric string, so the ID column must hold a number.
            ID = Convert.ToInt32(row["ID"]);
            StudentRef = Convert.ToString(row["StudentRef"]);
            AcademicYearID = Convert.ToString(row["AcademicYearID"]);

            // This guard and the next skip DBNull, leaving the property at its earlier value
            // instead of clearing it.
            if (!Convert.IsDBNull(row["Surname"]))
            {
                Surname = Convert.ToString(row["Surname"]);
            }
            if (!Convert.IsDBNull(row["Forenames"]))
            {
                Forenames = Convert.ToString(row["Forenames"]);
            }
            // The age is copied only when present, so a DBNull row yields null on a new instance.
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
            {
                AgeOn31Aug = Convert.ToInt32(row["AgeOn31Aug"]);
            }
            if (!Convert.IsDBNull(row["CurrentYear"]))
            {
                CurrentYear = Convert.ToString(row["CurrentYear"]);
            }
            // Reset first so that a null date gives "" rather than null; DOB itself is not reset.
            DOBstring = "";
            if (!Convert.IsDBNull(row["DOB"]))
            {
                // Both properties come from the same cell, so the typed and text forms always
                // describe the same date.
                DOB = Convert.ToDateTime(row["DOB"]);
                // The text form comes from the TC.DAL extension ToOnegradeDateString, applied to a
                // second conversion of the cell rather than to DOB.
                DOBstring = Convert.ToDateTime(row["DOB"]).ToOnegradeDateString();
            }
            // The column name PriorAttainment_KS4 differs from the property name.
            if (!Convert.IsDBNull(row["PriorAttainment_KS4"]))
            {
                PriorAttainmentKS4 = Convert.ToDecimal(row["PriorAttainment_KS4"]);
            }
            if (!Convert.IsDBNull(row["StartPoints"]))
            {
                StartPoints = Convert.ToDecimal(row["StartPoints"]);
            }
            // The three start strings are preset to "" so that DBNull leaves an empty string, not
            // null.
            StartQOE_HighestGrade = "";
            if (!Convert.IsDBNull(row["StartQOE_HighestGrade"]))
            {
                StartQOE_HighestGrade = Convert.ToString(row["StartQOE_HighestGrade"]);
            }
            StartQOE_HighestQualType = "";
            if (!Convert.IsDBNull(row["StartQOE_HighestQualType"]))
            {
                StartQOE_HighestQualType = Convert.ToString(row["StartQOE_HighestQualType"]);
            }
            StartInfo = "";
            if (!Convert.IsDBNull(row["StartInfo"]))
            {
                StartInfo = Convert.ToString(row["StartInfo"]);
            }
            // The column Enr_MaxPts feeds Enr_MaxPoints, whose two-decimal format applies only
            // when the value is rendered.
            if (!Convert.IsDBNull(row["Enr_MaxPts"]))
            {
                Enr_MaxPoints = Convert.ToDecimal(row["Enr_MaxPts"]);
            }
            if (!Convert.IsDBNull(row["MaxPotentialProgress"]))
            {
                MaxPotentialProgress = Convert.ToDecimal(row["MaxPotentialProgress"]);
            }

            // From here through CumulativeIYProgress12, each column is checked with
            // Columns.Contains first, so result sets without them still load. The &&
            // short-circuits, so the indexer never sees a missing name.
            InitialStart = "";
            if (row.Table.Columns.Contains("InitialStart") && !Convert.IsDBNull(row["InitialStart"]))
            {
                // A string cell such as "12.5" would be parsed by Convert.ToDecimal under the
                // current culture before being turned back into text.
                InitialStart = Convert.ToDecimal(row["InitialStart"]).ToString();
            }
            // This and the next two values skip the decimal step and keep the cell's own text.
            CumulativeStartInfo = "";
            if (row.Table.Columns.Contains("CumulativeStartInfo") && !Convert.IsDBNull(row["CumulativeStartInfo"]))
            {
                CumulativeStartInfo = row["CumulativeStartInfo"].ToString();
            }
            CumulativeStartQOE_HighestGrade = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestGrade") && !Convert.IsDBNull(row["CumulativeStartQOE_HighestGrade"]))
            {
                CumulativeStartQOE_HighestGrade = row["CumulativeStartQOE_HighestGrade"].ToString();
            }
            CumulativeStartQOE_HighestQualType = "";
            if (row.Table.Columns.Contains("CumulativeStartQOE_HighestQualType") && !Convert.IsDBNull(row["CumulativeStartQOE_HighestQualType"]))
            {
                CumulativeStartQOE_HighestQualType = row["CumulativeStartQOE_HighestQualType"].ToString();
            }
            // A decimal cell of 3.250 gives "3.250", because decimal.ToString keeps trailing
            // zeros. It is not rounded to any display format here.
            CumulativeProgress = "";
            if (row.Table.Columns.Contains("CumulativeProgress") && !Convert.IsDBNull(row["CumulativeProgress"]))
            {
                CumulativeProgress = Convert.ToDecimal(row["CumulativeProgress"]).ToString();
            }
            CumulativeCappedProgress = "";
            if (row.Table.Columns.Contains("CumulativeCappedProgress") && !Convert.IsDBNull(row["CumulativeCappedProgress"]))
            {
                CumulativeCappedProgress = Convert.ToDecimal(row["CumulativeCappedProgress"]).ToString();
            }
            CumulativeMaxPotentialProgress = "";
            if (row.Table.Columns.Contains("CumulativeMaxPotentialProgress") && !Convert.IsDBNull(row["CumulativeMaxPotentialProgress"]))
            {
                CumulativeMaxPotentialProgress = Convert.ToDecimal(row["CumulativeMaxPotentialProgress"]).ToString();
            }
            // Each cumulative block is independent of the others, so their order has no effect on
            // the result.
            CumulativeIYProgressMostRecent = "";
            if (row.Table.Columns.Contains("CumulativeIYProgressMostRecent") && !Convert.IsDBNull(row["CumulativeIYProgressMostRecent"]))
            {
                CumulativeIYProgressMostRecent = Convert.ToDecimal(row["CumulativeIYProgressMostRecent"]).ToString();
            }
            // The twelve numbered cumulative values follow the same guarded pattern, each giving
            // "" when the column is absent or DBNull.
            CumulativeIYProgress1 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress1") && !Convert.IsDBNull(row["CumulativeIYProgress1"]))
            {
                CumulativeIYProgress1 = Convert.ToDecimal(row["CumulativeIYProgress1"]).ToString();
            }
            CumulativeIYProgress2 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress2") && !Convert.IsDBNull(row["CumulativeIYProgress2"]))
            {
                CumulativeIYProgress2 = Convert.ToDecimal(row["CumulativeIYProgress2"]).ToString();
            }
            CumulativeIYProgress3 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress3") && !Convert.IsDBNull(row["CumulativeIYProgress3"]))
            {
                CumulativeIYProgress3 = Convert.ToDecimal(row["CumulativeIYProgress3"]).ToString();
            }
            CumulativeIYProgress4 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress4") && !Convert.IsDBNull(row["CumulativeIYProgress4"]))
            {
                CumulativeIYProgress4 = Convert.ToDecimal(row["CumulativeIYProgress4"]).ToString();
            }
            CumulativeIYProgress5 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress5") && !Convert.IsDBNull(row["CumulativeIYProgress5"]))
            {
                CumulativeIYProgress5 = Convert.ToDecimal(row["CumulativeIYProgress5"]).ToString();
            }
            CumulativeIYProgress6 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress6") && !Convert.IsDBNull(row["CumulativeIYProgress6"]))
            {
                CumulativeIYProgress6 = Convert.ToDecimal(row["CumulativeIYProgress6"]).ToString();
            }
            CumulativeIYProgress7 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress7") && !Convert.IsDBNull(row["CumulativeIYProgress7"]))
            {
                CumulativeIYProgress7 = Convert.ToDecimal(row["CumulativeIYProgress7"]).ToString();
            }
            CumulativeIYProgress8 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress8") && !Convert.IsDBNull(row["CumulativeIYProgress8"]))
            {
                CumulativeIYProgress8 = Convert.ToDecimal(row["CumulativeIYProgress8"]).ToString();
            }
            CumulativeIYProgress9 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress9") && !Convert.IsDBNull(row["CumulativeIYProgress9"]))
            {
                CumulativeIYProgress9 = Convert.ToDecimal(row["CumulativeIYProgress9"]).ToString();
            }
            CumulativeIYProgress10 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress10") && !Convert.IsDBNull(row["CumulativeIYProgress10"]))
            {
                CumulativeIYProgress10 = Convert.ToDecimal(row["CumulativeIYProgress10"]).ToString();
            }
            CumulativeIYProgress11 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress11") && !Convert.IsDBNull(row["CumulativeIYProgress11"]))
            {
                CumulativeIYProgress11 = Convert.ToDecimal(row["CumulativeIYProgress11"]).ToString();
            }
            CumulativeIYProgress12 = "";
            if (row.Table.Columns.Contains("CumulativeIYProgress12") && !Convert.IsDBNull(row["CumulativeIYProgress12"]))
            {
                CumulativeIYProgress12 = Convert.ToDecimal(row["CumulativeIYProgress12"]).ToString();
            }

            // From here to the end, reads go back to unguarded indexer access, so every one of
            // these columns must exist in the table.
            if (!Convert.IsDBNull(row["NumCont"]))
            {
                NumCont = Convert.ToInt32(row["NumCont"]);
            }
            if (!Convert.IsDBNull(row["NumComp"]))
            {
                NumComp = Convert.ToInt32(row["NumComp"]);
            }
            if (!Convert.IsDBNull(row["NumWD"]))
            {
                NumWD = Convert.ToInt32(row["NumWD"]);
            }
            // The column WDNumDays feeds NumWDDays.
            if (!Convert.IsDBNull(row["WDNumDays"]))
            {
                NumWDDays = Convert.ToInt32(row["WDNumDays"]);
            }
            if (!Convert.IsDBNull(row["NumApproved"]))
            {
                NumApproved = Convert.ToInt32(row["NumApproved"]);
            }
            // EndPoints and CappedProgress stay null on DBNull, like the other nullable numbers.
            if (!Convert.IsDBNull(row["EndPoints"]))
            {
                EndPoints = Convert.ToDecimal(row["EndPoints"]);
            }
            if (!Convert.IsDBNull(row["CappedProgress"]))
            {
                CappedProgress = Convert.ToDecimal(row["CappedProgress"]);
            }
            // Each numbered IY pair is copied value by value, so a missing point does not block
            // its progress value, or the reverse.
            if (!Convert.IsDBNull(row["IYPoints1"]))
            {
                IYPoints1 = Convert.ToDecimal(row["IYPoints1"]);
            }
            if (!Convert.IsDBNull(row["IYProgress1"]))
            {
                IYProgress1 = Convert.ToDecimal(row["IYProgress1"]);
            }
            if (!Convert.IsDBNull(row["IYPoints2"]))
            {
                IYPoints2 = Convert.ToDecimal(row["IYPoints2"]);
            }
            if (!Convert.IsDBNull(row["IYProgress2"]))
            {
                IYProgress2 = Convert.ToDecimal(row["IYProgress2"]);
            }
            if (!Convert.IsDBNull(row["IYPoints3"]))
            {
                IYPoints3 = Convert.ToDecimal(row["IYPoints3"]);
            }
            if (!Convert.IsDBNull(row["IYProgress3"]))
            {
                IYProgress3 = Convert.ToDecimal(row["IYProgress3"]);
            }
            if (!Convert.IsDBNull(row["IYPoints4"]))
            {
                IYPoints4 = Convert.ToDecimal(row["IYPoints4"]);
            }
            if (!Convert.IsDBNull(row["IYProgress4"]))
            {
                IYProgress4 = Convert.ToDecimal(row["IYProgress4"]);
            }
            if (!Convert.IsDBNull(row["IYPoints5"]))
            {
                IYPoints5 = Convert.ToDecimal(row["IYPoints5"]);
            }
            if (!Convert.IsDBNull(row["IYProgress5"]))
            {
                IYProgress5 = Convert.ToDecimal(row["IYProgress5"]);
            }
            if (!Convert.IsDBNull(row["IYPoints6"]))
            {
                IYPoints6 = Convert.ToDecimal(row["IYPoints6"]);
            }
            if (!Convert.IsDBNull(row["IYProgress6"]))
            {
                IYProgress6 = Convert.ToDecimal(row["IYProgress6"]);
            }
            if (!Convert.IsDBNull(row["IYPoints7"]))
            {
                IYPoints7 = Convert.ToDecimal(row["IYPoints7"]);
            }
            if (!Convert.IsDBNull(row["IYProgress7"]))
            {
                IYProgress7 = Convert.ToDecimal(row["IYProgress7"]);
            }
            if (!Convert.IsDBNull(row["IYPoints8"]))
            {
                IYPoints8 = Convert.ToDecimal(row["IYPoints8"]);
            }
            if (!Convert.IsDBNull(row["IYProgress8"]))
            {
                IYProgress8 = Convert.ToDecimal(row["IYProgress8"]);
            }
            if (!Convert.IsDBNull(row["IYPoints9"]))
            {
                IYPoints9 = Convert.ToDecimal(row["IYPoints9"]);
            }
            if (!Convert.IsDBNull(row["IYProgress9"]))
            {
                IYProgress9 = Convert.ToDecimal(row["IYProgress9"]);
            }
            if (!Convert.IsDBNull(row["IYPoints10"]))
            {
                IYPoints10 = Convert.ToDecimal(row["IYPoints10"]);
            }
            if (!Convert.IsDBNull(row["IYProgress10"]))
            {
                IYProgress10 = Convert.ToDecimal(row["IYProgress10"]);
            }
            if (!Convert.IsDBNull(row["IYPoints11"]))
            {
                IYPoints11 = Convert.ToDecimal(row["IYPoints11"]);
            }
            if (!Convert.IsDBNull(row["IYProgress11"]))
            {
                IYProgress11 = Convert.ToDecimal(row["IYProgress11"]);
            }
            if (!Convert.IsDBNull(row["IYPoints12"]))
            {
                IYPoints12 = Convert.ToDecimal(row["IYPoints12"]);
            }
            if (!Convert.IsDBNull(row["IYProgress12"]))
            {
                IYProgress12 = Convert.ToDecimal(row["IYProgress12"]);
            }
            // The three most-recent values are copied as stored, with no check against the
            // numbered values.
            if (!Convert.IsDBNull(row["IYMostRecentPoint"]))
            {
                IYMostRecentPoint = Convert.ToDecimal(row["IYMostRecentPoint"]);
            }
            if (!Convert.IsDBNull(row["IYPointsMostRecent"]))
            {
                IYPointsMostRecent = Convert.ToDecimal(row["IYPointsMostRecent"]);
            }
            if (!Convert.IsDBNull(row["IYProgressMostRecent"]))
            {
                IYProgressMostRecent = Convert.ToDecimal(row["IYProgressMostRecent"]);
            }
            // Each demographic string is reset to "" before its check, so DBNull yields an empty
            // string.
            EthnicityCode = "";
            if (!Convert.IsDBNull(row["EthnicityCode"]))
            {
                EthnicityCode = Convert.ToString(row["EthnicityCode"]);
            }
            EthnicityDefinition = "";
            if (!Convert.IsDBNull(row["EthnicityDefinition"]))
            {
                EthnicityDefinition = Convert.ToString(row["EthnicityDefinition"]);
            }
            Exempt_DiffDisab = "";
            if (!Convert.IsDBNull(row["Exempt_DiffDisab"]))
            {
                Exempt_DiffDisab = Convert.ToString(row["Exempt_DiffDisab"]);
            }
            // The column name uses Hrs while the property uses Hours.
            Exempt_LessThan150Hours = "";
            if (!Convert.IsDBNull(row["Exempt_LessThan150Hrs"]))
            {
                Exempt_LessThan150Hours = Convert.ToString(row["Exempt_LessThan150Hrs"]);
            }
            Exempt_Overseas = "";
            if (!Convert.IsDBNull(row["Exempt_Overseas"]))
            {
                Exempt_Overseas = Convert.ToString(row["Exempt_Overseas"]);
            }
            FreeSchoolMeal = "";
            if (!Convert.IsDBNull(row["FreeSchoolMeal"]))
            {
                FreeSchoolMeal = Convert.ToString(row["FreeSchoolMeal"]);
            }
            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
            {
                Gender = Convert.ToString(row["Gender"]);
            }
            LLDDandHealthProblemCode = "";
            if (!Convert.IsDBNull(row["LLDDandHealthProblemCode"]))
            {
                LLDDandHealthProblemCode = Convert.ToString(row["LLDDandHealthProblemCode"]);
            }
            LLDDandHealthProblemDefinition = "";
            if (!Convert.IsDBNull(row["LLDDandHealthProblemDefinition"]))
            {
                LLDDandHealthProblemDefinition = Convert.ToString(row["LLDDandHealthProblemDefinition"]);
            }
            TutorGroupCode = "";
            if (!Convert.IsDBNull(row["TutorGroupCode"]))
            {
                TutorGroupCode = Convert.ToString(row["TutorGroupCode"]);
            }
            // The eight string columns are named StudentUserDefinedString1 to
            // StudentUserDefinedString8, while the properties are named UserDefinedField1 to
            // UserDefinedField8.
            UserDefinedField1 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString1"]))
            {
                UserDefinedField1 = Convert.ToString(row["StudentUserDefinedString1"]);
            }
            UserDefinedField2 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString2"]))
            {
                UserDefinedField2 = Convert.ToString(row["StudentUserDefinedString2"]);
            }
            UserDefinedField3 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString3"]))
            {
                UserDefinedField3 = Convert.ToString(row["StudentUserDefinedString3"]);
            }
            UserDefinedField4 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString4"]))
            {
                UserDefinedField4 = Convert.ToString(row["StudentUserDefinedString4"]);
            }
            UserDefinedField5 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString5"]))
            {
                UserDefinedField5 = Convert.ToString(row["StudentUserDefinedString5"]);
            }
            UserDefinedField6 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString6"]))
            {
                UserDefinedField6 = Convert.ToString(row["StudentUserDefinedString6"]);
            }
            UserDefinedField7 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString7"]))
            {
                UserDefinedField7 = Convert.ToString(row["StudentUserDefinedString7"]);
            }
            UserDefinedField8 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString8"]))
            {
                UserDefinedField8 = Convert.ToString(row["StudentUserDefinedString8"]);
            }
            // The unsuffixed column StudentUserDefinedNumber fills StudentUserDefinedNumber1.
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber"]))
            {
                StudentUserDefinedNumber1 = Convert.ToDecimal(row["StudentUserDefinedNumber"]);
            }
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber2"]))
            {
                StudentUserDefinedNumber2 = Convert.ToDecimal(row["StudentUserDefinedNumber2"]);
            }
            // Convert.ToDateTime parses a string cell under the current culture; a DateTime cell
            // is passed through unchanged.
            if (!Convert.IsDBNull(row["StudentUserDefinedDate"]))
            {
                StudentUserDefinedDate = Convert.ToDateTime(row["StudentUserDefinedDate"]);
            }

        }
    }
}
