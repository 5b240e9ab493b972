/*
 * Holds one reporting row as a flat set of properties and fills them from an ADO.NET DataRow. The
 * data-annotation attributes on the properties give labels, data-type hints and scaffolding rules
 * to views that render the model. CopyDatasetToViewModel reads each column by name through the row
 * indexer. Most cells are guarded with Convert.IsDBNull, so a database null either leaves the
 * property untouched or, where the property is first set to "", ends as an empty string. Many
 * display properties are never assigned by that method and keep whatever value a caller gives
 * them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Data;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using TC.DAL.Extensions;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;

namespace BrileDor.Models
{
    /// <summary>
    /// The only instance state is the property set. CopyDatasetToViewModel writes straight into it,
    /// so the column values of a row land on whichever instance the method is called on.
    /// </summary>
    public class StudentReportingViewModel
    {
        #region Properties

        /// <summary>
        /// ScaffoldColumn(false) keeps this out of scaffolded views and editors.
        /// CopyDatasetToViewModel fills it from the "ID" column without a DBNull guard, so that
        /// cell must hold a number.
        /// </summary>
        [ScaffoldColumn(false)]
        public System.Int32 ID { get; set; }

        /// <summary>
        /// Also hidden from scaffolding. CopyDatasetToViewModel never assigns it, so it stays 0
        /// unless a caller sets it.
        /// </summary>
        [ScaffoldColumn(false)]
        public System.Int32 GroupID { get; set; }

        /// <summary>
        /// Not assigned by CopyDatasetToViewModel; it is null unless set elsewhere.
        /// </summary>
        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Dummy { get; set; }

        /// <summary>
        /// Read from the row without a DBNull check. Convert.ToString turns DBNull.Value into an
        /// empty string, so a null cell gives "" here rather than an exception.
        /// </summary>
        [Display(Name = "AcademicYearID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String AcademicYearID { get; set; }

        /// <summary>
        /// Not assigned by CopyDatasetToViewModel, unlike AcademicYearID.
        /// </summary>
        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String CurrentYear { get; set; }

        /// <summary>
        /// Filled like AcademicYearID: unguarded, with a null cell becoming "".
        /// </summary>
        [Display(Name = "StudentRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String StudentRef { get; set; }

        /// <summary>
        /// This property is not reset before its DBNull check. A null Surname cell therefore leaves
        /// it null on a fresh instance, instead of the "" that the reset-first fields get.
        /// </summary>
        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Surname { get; set; }

        [Display(Name = "Forenames")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Forenames { get; set; }

        /// <summary>
        /// CopyDatasetToViewModel does not assign this. The age value it does copy goes into
        /// AgeOn31Aug.
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Age { get; set; }

        /// <summary>
        /// Text form of the same "DOB" cell as DOB. It is reset to "" first, so it is never null
        /// after a copy, and otherwise holds the ToOnegradeDateString rendering of the date.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String DOBstring { get; set; }
        /// <summary>
        /// Typed form of the birth date, filled from the same cell as DOBstring. It is not reset,
        /// so a null cell leaves any earlier value in place.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [Editable(false)]
        public System.Nullable<System.DateTime> DOB { get; set; }

        /// <summary>
        /// Copied from the "Gender" column; left unchanged when that cell is DBNull.
        /// </summary>
        [Display(Name = "Gender")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Gender { get; set; }

        /// <summary>
        /// Not assigned by CopyDatasetToViewModel. The row's ethnicity data goes into EthnicityCode
        /// and EthnicityDefinition instead.
        /// </summary>
        [Display(Name = "Ethnicity")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Ethnicity { get; set; }

        /// <summary>
        /// This is the one property in the class marked Editable(true), so it is the only one whose
        /// metadata invites editing. CopyDatasetToViewModel does not fill it.
        /// </summary>
        [Display(Name = "PriorAttainmentKS4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public System.Nullable<decimal> PriorAttainmentKS4 { get; set; }

        /// <summary>
        /// Filled from the "TeachingGroupCode" column, not from a column named GroupCode.
        /// </summary>
        [Display(Name = "Group Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String GroupCode { get; set; }

        /// <summary>
        /// Filled from the "TeachingGroupTitle" column.
        /// </summary>
        [Display(Name = "Group Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String GroupTitle { get; set; }

        [Display(Name = "Course Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String CourseCode { get; set; }

        [Display(Name = "Course Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String CourseTitle { get; set; }

        [Display(Name = "LearningAim Ref")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String LearningAimRef { get; set; }

        [Display(Name = "LearningAim Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String LearningAimTitle { get; set; }

        /// <summary>
        /// Sourced from the "CollegeStructure" column. That column is the only one the copy method
        /// checks for before reading, so this ends as "" when the column is absent or its cell is
        /// DBNull.
        /// </summary>
        [Display(Name = "Department Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String DepartmentName { get; set; }

        /// <summary>
        /// Filled from the "QualificationDescription" column, the same cell that feeds
        /// QualificationDescription. Both properties hold equal text after a copy.
        /// </summary>
        [Display(Name = "Qualification")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Qualification { get; set; }

        /// <summary>
        /// Given the same value as Qualification, from the same column, later in
        /// CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "QualificationDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String QualificationDescription { get; set; }

        /// <summary>
        /// Converted with Convert.ToInt32. If the column holds a fractional number, it rounds half
        /// to even: 2.5 gives 2 and 3.5 gives 4.
        /// </summary>
        [Display(Name = "Count Of Mapped QOE")]
        [Editable(false)]
        public System.Nullable<int> CountOfMappedQOE { get; set; }

        /// <summary>
        /// Comes from the "QOEPoints_College2dp" column. The name of the property and the name of
        /// the column differ.
        /// </summary>
        [Display(Name = "QoE Pts")]
        [Editable(false)]
        public System.Nullable<decimal> QOEPointsAll { get; set; }

        /// <summary>
        /// Comes from the "QOEPoints_GCSE_College2dp" column.
        /// </summary>
        [Display(Name = "QoE GCSE Pts")]
        [Editable(false)]
        public System.Nullable<decimal> QOEPointsGCSE { get; set; }

        /// <summary>
        /// Copied as text from the "AB" column; left unchanged when that cell is DBNull.
        /// </summary>
        [Display(Name = "AB")]
        [Editable(false)]
        public System.String AB { get; set; }

        [Display(Name = "ABAcronym")]
        [Editable(false)]
        public System.String ABAcronym { get; set; }

        /// <summary>
        /// Not assigned by CopyDatasetToViewModel, nor is NTGplus below.
        /// </summary>
        [Display(Name = "NTG")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String NTG { get; set; }


        [Display(Name = "NTG+")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String NTGplus { get; set; }

        /// <summary>
        /// Uses DisplayName from System.ComponentModel rather than Display. It holds a nested
        /// StudentGradeViewModel, which stays null because CopyDatasetToViewModel never creates or
        /// assigns one.
        /// </summary>
        [DisplayName("PTG")]
        public StudentGradeViewModel PTGGradeOb { get; set; }

        /// <summary>
        /// This and the other three value-added strings below are not filled by
        /// CopyDatasetToViewModel. Callers must set them if a view shows them.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String InYearValueAdded { get; set; }

        [Display(Name = "InYearValueAdddedvsNat")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String InYearValueAdddedvsNat { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String FinalValueAdded { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String FinalValueAddedvsNat { get; set; }

        /// <summary>
        /// Copied from the "VA_Type" column of the same name.
        /// </summary>
        [Display(Name = "VA Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String VA_Type { get; set; }

        [Display(Name = "Cohort")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String Cohort { get; set; }

        /// <summary>
        /// A decimal carrying a Text data-type hint. Convert.ToDecimal fills it, and a null cell
        /// leaves it null.
        /// </summary>
        [Display(Name = "Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Size { get; set; }

        /// <summary>
        /// Filled with Convert.ToInt32, so a fractional source value is rounded half to even as in
        /// CountOfMappedQOE.
        /// </summary>
        [Display(Name = "Duration")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<int> Duration { get; set; }

        /// <summary>
        /// Only the formatted text of the start date is kept, with no DateTime twin as DOB has.
        /// Ordering on this property compares strings.
        /// </summary>
        [Display(Name = "Start Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartDatestring { get; set; }

        [Display(Name = "Planned End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string PlannedEndDatestring { get; set; }

        [Display(Name = "Actual End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string ActualEndDatestring { get; set; }

        /// <summary>
        /// Copied as text from the "AgeOn31Aug" column.
        /// </summary>
        [Display(Name = "Age On 31Aug")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String AgeOn31Aug { get; set; }

        /// <summary>
        /// Neither popup string is assigned by CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "InyearValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String InyearValueAddedPopupInfo { get; set; }

        [Display(Name = "FinalValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String FinalValueAddedPopupInfo { get; set; }

        /// <summary>
        /// Not assigned by CopyDatasetToViewModel.
        /// </summary>
        [Display(Name = "OriginOfQOEText")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String OriginOfQOEText { get; set; }

        /// <summary>
        /// Filled from the column of the same name; null when that cell is DBNull.
        /// </summary>
        [Display(Name = "MostRecentCollegeEstPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.Nullable<decimal> MostRecentCollegeEstPoints2dp { get; set; }

        /// <summary>
        /// Reset to "" before its DBNull check, so it is never null after a copy.
        /// </summary>
        [Display(Name = "MostRecentCollegeEstGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String MostRecentCollegeEstGrade { get; set; }

        /// <summary>
        /// Filled from the "MostRecentCollegeEstGradeInflated" column, not from a column named with
        /// "Plus". Like the grade above, it is "" when the cell is null.
        /// </summary>
        [Display(Name = "MostRecentCollegeEstGradePlus")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String MostRecentCollegeEstGradePlus { get; set; }

        /// <summary>
        /// These eight strings have no attributes, so generated UI labels them by property name.
        /// Each is reset to "" during the copy, so none is null afterwards.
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
        /// Number1 reads the "StudentUserDefinedNumber" column, which has no "1" suffix, while
        /// Number2 reads "StudentUserDefinedNumber2".
        /// </summary>
        public Nullable<decimal> StudentUserDefinedNumber1 { get; set; }
        public Nullable<decimal> StudentUserDefinedNumber2 { get; set; }
        /// <summary>
        /// Not reset before its guard, so a null cell keeps any earlier value.
        /// </summary>
        public Nullable<DateTime> StudentUserDefinedDate { get; set; }

        /// <summary>
        /// The enrolment user-defined strings are filled like the student ones: each is reset to ""
        /// and then overwritten when its cell is not DBNull.
        /// </summary>
        public string EnrolmentUserDefinedString1 { get; set; }
        public string EnrolmentUserDefinedString2 { get; set; }
        public string EnrolmentUserDefinedString3 { get; set; }
        public string EnrolmentUserDefinedString4 { get; set; }
        public string EnrolmentUserDefinedString5 { get; set; }
        public string EnrolmentUserDefinedString6 { get; set; }
        public string EnrolmentUserDefinedString7 { get; set; }
        public string EnrolmentUserDefinedString8 { get; set; }
        /// <summary>
        /// Reads the "EnrolmentUserDefinedNumber" column with no suffix, matching the student
        /// pattern.
        /// </summary>
        public Nullable<decimal> EnrolmentUserDefinedNumber1 { get; set; }
        public Nullable<decimal> EnrolmentUserDefinedNumber2 { get; set; }
        public Nullable<DateTime> EnrolmentUserDefinedDate { get; set; }

        /// <summary>
        /// Only four course strings exist. Each one is reset to "" during the copy.
        /// </summary>
        public string CourseUserDefinedString1 { get; set; }
        public string CourseUserDefinedString2 { get; set; }
        public string CourseUserDefinedString3 { get; set; }
        public string CourseUserDefinedString4 { get; set; }

        /// <summary>
        /// None of the twenty UserDefinedField properties is assigned by CopyDatasetToViewModel.
        /// They keep null unless a caller fills them.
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

        [Display(Name = "UserDefinedField9")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField9 { get; set; }

        [Display(Name = "UserDefinedField10")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField10 { get; set; }

        [Display(Name = "UserDefinedField11")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField11 { get; set; }

        [Display(Name = "UserDefinedField12")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField12 { get; set; }

        [Display(Name = "UserDefinedField13")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField13 { get; set; }
        [Display(Name = "UserDefinedField14")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField14 { get; set; }
        [Display(Name = "UserDefinedField15")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField15 { get; set; }
        [Display(Name = "UserDefinedField16")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField16 { get; set; }
        [Display(Name = "UserDefinedField17")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField17 { get; set; }
        [Display(Name = "UserDefinedField18")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField18 { get; set; }
        [Display(Name = "UserDefinedField19")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField19 { get; set; }
        [Display(Name = "UserDefinedField20")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField20 { get; set; }

        /// <summary>
        /// Points 1 to 12 each take a grade string, a decimal points value and comparison figures.
        /// The Grade strings are reset to "" before their guard. The decimal fields stay null on a
        /// null cell.
        /// </summary>
        [Display(Name = "Point1_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point1_Grade { get; set; }
        [Display(Name = "Point1_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point1_Points { get; set; }
        /// <summary>
        /// A string, while the matching vs_MostRecent2dp figure is a decimal. Whatever text the
        /// column converts to is shown as-is.
        /// </summary>
        [Display(Name = "Point1_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point1_vs_Orig2dp { get; set; }

        [Display(Name = "Point1_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point1_vs_Adj2dp { get; set; }
        /// <summary>
        /// Decimal comparison figure. It is not reset, so a null cell leaves it null on a new
        /// instance.
        /// </summary>
        [Display(Name = "Point1_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point1_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point2_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point2_Grade { get; set; }
        [Display(Name = "Point2_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point2_Points { get; set; }
        [Display(Name = "Point2_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point2_vs_Orig2dp { get; set; }

        [Display(Name = "Point2_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point2_vs_Adj2dp { get; set; }

        [Display(Name = "Point2_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point2_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point3_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point3_Grade { get; set; }
        [Display(Name = "Point3_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point3_Points { get; set; }
        [Display(Name = "Point3_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point3_vs_Orig2dp { get; set; }
        [Display(Name = "Point3_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point3_vs_Adj2dp { get; set; }

        [Display(Name = "Point3_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point3_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point4_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point4_Grade { get; set; }
        [Display(Name = "Point4_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point4_Points { get; set; }
        [Display(Name = "Point4_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point4_vs_Orig2dp { get; set; }

        [Display(Name = "Point4_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point4_vs_Adj2dp { get; set; }

        [Display(Name = "Point4_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point4_vs_MostRecent2dp { get; set; }

        /// <summary>
        /// For points 5 to 12, CopyDatasetToViewModel reads only the Grade, Points and
        /// vs_MostRecent2dp columns. The row need not carry their vs_Orig2dp or vs_Adj2dp columns.
        /// </summary>
        [Display(Name = "Point5_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point5_Grade { get; set; }
        [Display(Name = "Point5_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point5_Points { get; set; }
        /// <summary>
        /// Not assigned by CopyDatasetToViewModel, so it stays null. The same holds for the
        /// vs_Orig2dp and vs_Adj2dp strings of points 5 to 12.
        /// </summary>
        [Display(Name = "Point5_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point5_vs_Orig2dp { get; set; }

        [Display(Name = "Point5_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point5_vs_Adj2dp { get; set; }
        [Display(Name = "Point5_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point5_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point6_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point6_Grade { get; set; }
        [Display(Name = "Point6_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point6_Points { get; set; }
        [Display(Name = "Point6_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point6_vs_Orig2dp { get; set; }

        [Display(Name = "Point6_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point6_vs_Adj2dp { get; set; }
        [Display(Name = "Point6_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point6_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point7_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point7_Grade { get; set; }
        [Display(Name = "Point7_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point7_Points { get; set; }
        [Display(Name = "Point7_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point7_vs_Orig2dp { get; set; }
        [Display(Name = "Point7_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point7_vs_Adj2dp { get; set; }

        [Display(Name = "Point7_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point7_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point8_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point8_Grade { get; set; }
        [Display(Name = "Point8_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point8_Points { get; set; }
        [Display(Name = "Point8_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point8_vs_Orig2dp { get; set; }

        [Display(Name = "Point8_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point8_vs_Adj2dp { get; set; }
        [Display(Name = "Point8_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point8_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point9_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point9_Grade { get; set; }
        [Display(Name = "Point9_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point9_Points { get; set; }
        [Display(Name = "Point9_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point9_vs_Orig2dp { get; set; }
        [Display(Name = "Point9_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point9_vs_Adj2dp { get; set; }
        [Display(Name = "Point9_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point9_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point10_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point10_Grade { get; set; }
        [Display(Name = "Point10_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point10_Points { get; set; }
        [Display(Name = "Point10_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point10_vs_Orig2dp { get; set; }

        [Display(Name = "Point10_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point10_vs_Adj2dp { get; set; }
        [Display(Name = "Point10_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point10_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point11_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point11_Grade { get; set; }
        [Display(Name = "Point11_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point11_Points { get; set; }
        [Display(Name = "Point11_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point11_vs_Orig2dp { get; set; }
        [Display(Name = "Point11_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point11_vs_Adj2dp { get; set; }
        [Display(Name = "Point11_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point11_vs_MostRecent2dp { get; set; }

        [Display(Name = "Point12_Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point12_Grade { get; set; }
        [Display(Name = "Point12_Points")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point12_Points { get; set; }
        [Display(Name = "Point12_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point12_vs_Orig2dp { get; set; }

        [Display(Name = "Point12_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Point12_vs_Adj2dp { get; set; }
        [Display(Name = "Point12_vs_MostRecent2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> Point12_vs_MostRecent2dp { get; set; }

        /// <summary>
        /// Reset to "" before its guard, like the other IYMostRecent strings.
        /// </summary>
        [Display(Name = "IYMostRecentGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecentGrade { get; set; }
        [Display(Name = "IYMostRecentPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> IYMostRecentPoints { get; set; }

        [Display(Name = "IYMostRecent_vs_Orig2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecent_vs_Orig2dp { get; set; }

        [Display(Name = "IYMostRecent_vs_Adj2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecent_vs_Adj2dp { get; set; }

        /// <summary>
        /// The only decimal among the IYMostRecent comparisons. It stays null when its cell is
        /// DBNull.
        /// </summary>
        [Display(Name = "IYMostRecent_vs_RecentTarget2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> IYMostRecent_vs_RecentTarget2dp { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget_NationalBanding")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecent_vs_RecentTarget_NationalBanding { get; set; }

        /// <summary>
        /// A string filled from the "IYMostRecentPoint" column. It is separate from the decimal
        /// IYMostRecentPoints above.
        /// </summary>
        [Display(Name = "IYMostRecentPoint")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecentPoint { get; set; }

        /// <summary>
        /// Labelled "Final Grade" in generated UI, though filled from the "EnrolmentGrade" column.
        /// </summary>
        [Display(Name = "Final Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public System.String EnrolmentGrade { get; set; }

        /// <summary>
        /// Held as a string, unlike the decimal points fields. Convert.ToString formats a numeric
        /// cell with the current culture, so 1.5 may appear as "1,5" under a comma-decimal culture.
        /// </summary>
        public System.String EnrolmentPoints { get; set; }

        /// <summary>
        /// Filled from the "EnrolmentGradeVAScore_vs_MostRecent2dp" column. The property name lacks
        /// the "2dp" suffix.
        /// </summary>
        public System.String EnrolmentGradeVAScore_vs_MostRecent { get; set; }

        public System.String EnrolmentGradeVAScore_vs_MostRecent_NationalBanding { get; set; }

        /// <summary>
        /// The three enrolment target strings are each reset to "" and then copied. Their
        /// MostRecent counterparts below are decimals that stay null on a null cell.
        /// </summary>
        public System.String EnrolmentGradeAboveTarget { get; set; }

        public System.String EnrolmentGradeBelowTarget { get; set; }

        public System.String EnrolmentGradeAtTarget { get; set; }

        public Nullable<decimal> MostRecentAboveTarget { get; set; }

        public Nullable<decimal> MostRecentBelowTarget { get; set; }

        public Nullable<decimal> MostRecentAtTarget { get; set; }

        /// <summary>
        /// These properties have no attributes and are not reset during the copy. Each stays null
        /// on a fresh instance when its column is DBNull.
        /// </summary>
        public string CA_LearningAimRef { get; set; }
        public string CA_LearningAimTitle { get; set; }
        public string CA_QualTypeDescription { get; set; }
        public string CollegeMapped { get; set; }
        public string CompletionDescription { get; set; }
        public string CompletionID { get; set; }
        /// <summary>
        /// Copied as text from the "DC" column.
        /// </summary>
        public string DC { get; set; }
        public string DCName { get; set; }
        public string DCType { get; set; }
        public string EthnicityCode { get; set; }
        public string EthnicityDefinition { get; set; }
        public string FreeSchoolMeal { get; set; }
        public string GradeRange { get; set; }
        public string InScope { get; set; }
        public string IsGraded { get; set; }
        public string LLDDandHealthProblemCode { get; set; }
        public string LLDDandHealthProblemDefinition { get; set; }
        public string MappingInfo { get; set; }
        public string NVQLevel { get; set; }
        public string OutcomeDescription { get; set; }
        public string OutcomeID { get; set; }
        public string TargetFrozenAcademicYearID { get; set; }
        public string TutorGroupCode { get; set; }
        /// <summary>
        /// Filled with Convert.ToInt32, so a fractional source value is rounded half to even.
        /// </summary>
        public Nullable<int> WDNumDaysAfterStart { get; set; }
        public string WholeQualID { get; set; }

        #endregion

        
        #region methods

        /// <summary>
        /// Copies one DataRow into this instance, column by column. The row's table must contain
        /// every column read here except "CollegeStructure", because the indexer throws
        /// ArgumentException for an unknown name. The "ID" cell must be non-null, or
        /// Convert.ToInt32 throws InvalidCastException. Properties without a reset keep their
        /// previous value when a cell is DBNull. Reusing one instance for a second row can
        /// therefore mix values from both rows.
        /// </summary>
        public void CopyDatasetToViewModel(DataRow row, List<UserDefinedFieldDTO> userDefinedFieldsList)
        {


            #region assuming only one result, move it to the VM object


            // Unguarded: a DBNull or non-numeric "ID" cell throws here, before any other property
            // is written.
            ID = Convert.ToInt32(row["ID"]);
            // Also unguarded, but Convert.ToString maps DBNull.Value to "", so a null StudentRef
            // or AcademicYearID yields an empty string.
            StudentRef = Convert.ToString(row["StudentRef"]);
            AcademicYearID = Convert.ToString(row["AcademicYearID"]);
            // From here on, most cells are read behind Convert.IsDBNull. Calling Convert.ToString
            // on DBNull would give "", and Convert.ToDecimal or ToDateTime on it would throw. The
            // guard lets these fields stay null instead.
            if (!Convert.IsDBNull(row["Surname"]))
            {
                Surname = Convert.ToString(row["Surname"]);
            }
            if (!Convert.IsDBNull(row["Forenames"]))
            {
                Forenames = Convert.ToString(row["Forenames"]);
            }

            // The view-model names differ from the column names here: GroupCode reads
            // "TeachingGroupCode" and GroupTitle reads "TeachingGroupTitle".
            if (!Convert.IsDBNull(row["TeachingGroupCode"]))
            {
                GroupCode = Convert.ToString(row["TeachingGroupCode"]);
            }
            if (!Convert.IsDBNull(row["TeachingGroupTitle"]))
            {
                GroupTitle = Convert.ToString(row["TeachingGroupTitle"]);
            }
            if (!Convert.IsDBNull(row["LearningAimRef"]))
            {
                LearningAimRef = Convert.ToString(row["LearningAimRef"]);
            }
            if (!Convert.IsDBNull(row["LearningAimTitle"]))
            {
                LearningAimTitle = Convert.ToString(row["LearningAimTitle"]);
            }
            if (!Convert.IsDBNull(row["CourseCode"]))
            {
                CourseCode = Convert.ToString(row["CourseCode"]);
            }
            if (!Convert.IsDBNull(row["CourseTitle"]))
            {
                CourseTitle = Convert.ToString(row["CourseTitle"]);
            }
            // Set to "" first so the property is defined even when the optional column is missing.
            // Every other column is assumed to exist.
            DepartmentName = "";
            // Columns.Contains is checked first because this column may be absent from the table.
            // Indexing a missing name would throw.
            if (row.Table.Columns.Contains("CollegeStructure"))
            {
                if (!Convert.IsDBNull(row["CollegeStructure"]))
                {
                    DepartmentName = Convert.ToString(row["CollegeStructure"]);
                }
            }

            // Convert.ToDecimal accepts any numeric cell type. A string cell would be parsed with
            // the current culture.
            if (!Convert.IsDBNull(row["Size"]))
            {
                Size = Convert.ToDecimal(row["Size"]);
            }
            // Convert.ToInt32 rounds a fractional value half to even, for example 2.5 to 2.
            if (!Convert.IsDBNull(row["Duration"]))
            {
                Duration = Convert.ToInt32(row["Duration"]);
            }
            if (!Convert.IsDBNull(row["Cohort"]))
            {
                Cohort = Convert.ToString(row["Cohort"]);
            }
            if (!Convert.IsDBNull(row["VA_Type"]))
            {
                VA_Type = Convert.ToString(row["VA_Type"]);
            }

            if (!Convert.IsDBNull(row["CountOfMappedQOE"]))
            {
                CountOfMappedQOE = Convert.ToInt32(row["CountOfMappedQOE"]);
            }
            // The two QOE totals come from columns ending "College2dp". The property names drop
            // that part.
            if (!Convert.IsDBNull(row["QOEPoints_College2dp"]))
            {
                QOEPointsAll = Convert.ToDecimal(row["QOEPoints_College2dp"]);
            }
            if (!Convert.IsDBNull(row["QOEPoints_GCSE_College2dp"]))
            {
                QOEPointsGCSE = Convert.ToDecimal(row["QOEPoints_GCSE_College2dp"]);
            }
            if (!Convert.IsDBNull(row["AB"]))
            {
                AB = Convert.ToString(row["AB"]);
            }
            if (!Convert.IsDBNull(row["ABAcronym"]))
            {
                ABAcronym = Convert.ToString(row["ABAcronym"]);
            }
            // Only the formatted text is kept. A null end date leaves ActualEndDatestring null
            // rather than "".
            if (!Convert.IsDBNull(row["ActualEndDate"]))
            {
                ActualEndDatestring = Convert.ToDateTime(row["ActualEndDate"]).ToOnegradeDateString();
            }
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
            {
                AgeOn31Aug = Convert.ToString(row["AgeOn31Aug"]);
            }
            // Qualification and QualificationDescription both read this one column, so they hold
            // the same text.
            if (!Convert.IsDBNull(row["QualificationDescription"]))
            {
                Qualification = Convert.ToString(row["QualificationDescription"]);
            }


            if (!Convert.IsDBNull(row["MostRecentCollegeEstPoints2dp"]))
            {
                MostRecentCollegeEstPoints2dp = Convert.ToDecimal(row["MostRecentCollegeEstPoints2dp"]);
            }
            // Reset before the guard so a null cell produces "" rather than leaving a value from
            // an earlier copy.
            MostRecentCollegeEstGrade = "";
            if (!Convert.IsDBNull(row["MostRecentCollegeEstGrade"]))
            {
                MostRecentCollegeEstGrade = Convert.ToString(row["MostRecentCollegeEstGrade"]);
            }
            MostRecentCollegeEstGradePlus = "";
            // The source column is "MostRecentCollegeEstGradeInflated", not a column named with
            // "Plus".
            if (!Convert.IsDBNull(row["MostRecentCollegeEstGradeInflated"]))
            {
                MostRecentCollegeEstGradePlus = Convert.ToString(row["MostRecentCollegeEstGradeInflated"]);
            }

            // Each student user-defined string follows the same two steps: set to "", then
            // overwrite when the cell has a value. Example: a DBNull cell gives "", and "Yes"
            // gives "Yes".
            StudentUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString1"]))
            {
                StudentUserDefinedString1 = Convert.ToString(row["StudentUserDefinedString1"]);
            }
            StudentUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString2"]))
            {
                StudentUserDefinedString2 = Convert.ToString(row["StudentUserDefinedString2"]);
            }
            StudentUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString3"]))
            {
                StudentUserDefinedString3 = Convert.ToString(row["StudentUserDefinedString3"]);
            }
            StudentUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString4"]))
            {
                StudentUserDefinedString4 = Convert.ToString(row["StudentUserDefinedString4"]);
            }
            StudentUserDefinedString5 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString5"]))
            {
                StudentUserDefinedString5 = Convert.ToString(row["StudentUserDefinedString5"]);
            }
            StudentUserDefinedString6 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString6"]))
            {
                StudentUserDefinedString6 = Convert.ToString(row["StudentUserDefinedString6"]);
            }
            StudentUserDefinedString7 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString7"]))
            {
                StudentUserDefinedString7 = Convert.ToString(row["StudentUserDefinedString7"]);
            }
            StudentUserDefinedString8 = "";
            if (!Convert.IsDBNull(row["StudentUserDefinedString8"]))
            {
                StudentUserDefinedString8 = Convert.ToString(row["StudentUserDefinedString8"]);
            }
            // The first number column has no "1" suffix. Renaming it in the query to
            // "StudentUserDefinedNumber1" would make this indexer throw.
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber"]))
            {
                StudentUserDefinedNumber1 = Convert.ToDecimal(row["StudentUserDefinedNumber"]);
            }
            if (!Convert.IsDBNull(row["StudentUserDefinedNumber2"]))
            {
                StudentUserDefinedNumber2 = Convert.ToDecimal(row["StudentUserDefinedNumber2"]);
            }
            // The date is kept as DateTime, not formatted, and is not reset on a null cell.
            if (!Convert.IsDBNull(row["StudentUserDefinedDate"]))
            {
                StudentUserDefinedDate = Convert.ToDateTime(row["StudentUserDefinedDate"]);
            }

            EnrolmentUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString1"]))
            {
                EnrolmentUserDefinedString1 = Convert.ToString(row["EnrolmentUserDefinedString1"]);
            }
            EnrolmentUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString2"]))
            {
                EnrolmentUserDefinedString2 = Convert.ToString(row["EnrolmentUserDefinedString2"]);
            }
            EnrolmentUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString3"]))
            {
                EnrolmentUserDefinedString3 = Convert.ToString(row["EnrolmentUserDefinedString3"]);
            }
            EnrolmentUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString4"]))
            {
                EnrolmentUserDefinedString4 = Convert.ToString(row["EnrolmentUserDefinedString4"]);
            }
            EnrolmentUserDefinedString5 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString5"]))
            {
                EnrolmentUserDefinedString5 = Convert.ToString(row["EnrolmentUserDefinedString5"]);
            }
            EnrolmentUserDefinedString6 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString6"]))
            {
                EnrolmentUserDefinedString6 = Convert.ToString(row["EnrolmentUserDefinedString6"]);
            }
            EnrolmentUserDefinedString7 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString7"]))
            {
                EnrolmentUserDefinedString7 = Convert.ToString(row["EnrolmentUserDefinedString7"]);
            }
            EnrolmentUserDefinedString8 = "";
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedString8"]))
            {
                EnrolmentUserDefinedString8 = Convert.ToString(row["EnrolmentUserDefinedString8"]);
            }
            // Same naming as the student numbers: the first column is "EnrolmentUserDefinedNumber"
            // with no suffix.
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedNumber"]))
            {
                EnrolmentUserDefinedNumber1 = Convert.ToDecimal(row["EnrolmentUserDefinedNumber"]);
            }
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedNumber2"]))
            {
                EnrolmentUserDefinedNumber2 = Convert.ToDecimal(row["EnrolmentUserDefinedNumber2"]);
            }
            if (!Convert.IsDBNull(row["EnrolmentUserDefinedDate"]))
            {
                EnrolmentUserDefinedDate = Convert.ToDateTime(row["EnrolmentUserDefinedDate"]);
            }

            // Only four course user-defined strings are read. Each is reset to "" first.
            CourseUserDefinedString1 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString1"]))
            {
                CourseUserDefinedString1 = Convert.ToString(row["CourseUserDefinedString1"]);
            }
            CourseUserDefinedString2 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString2"]))
            {
                CourseUserDefinedString2 = Convert.ToString(row["CourseUserDefinedString2"]);
            }
            CourseUserDefinedString3 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString3"]))
            {
                CourseUserDefinedString3 = Convert.ToString(row["CourseUserDefinedString3"]);
            }
            CourseUserDefinedString4 = "";
            if (!Convert.IsDBNull(row["CourseUserDefinedString4"]))
            {
                CourseUserDefinedString4 = Convert.ToString(row["CourseUserDefinedString4"]);
            }

            // The point 1 to 4 blocks each read five columns: Grade, Points, vs_Orig2dp, vs_Adj2dp
            // and vs_MostRecent2dp. Grade and both string comparisons are reset to "" first.
            Point1_Grade = "";
            if (!Convert.IsDBNull(row["Point1_Grade"]))
            {
                Point1_Grade = Convert.ToString(row["Point1_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point1_Points"]))
            {
                Point1_Points = Convert.ToDecimal(row["Point1_Points"]);
            }
            Point1_vs_Orig2dp = "";
            if (!Convert.IsDBNull(row["Point1_vs_Orig2dp"]))
            {
                Point1_vs_Orig2dp = Convert.ToString(row["Point1_vs_Orig2dp"]);
            }
            Point1_vs_Adj2dp = "";
            if (!Convert.IsDBNull(row["Point1_vs_Adj2dp"]))
            {
                Point1_vs_Adj2dp = Convert.ToString(row["Point1_vs_Adj2dp"]);
            }
            if (!Convert.IsDBNull(row["Point1_vs_MostRecent2dp"]))
            {
                Point1_vs_MostRecent2dp = Convert.ToDecimal(row["Point1_vs_MostRecent2dp"]);
            }

            Point2_Grade = "";
            if (!Convert.IsDBNull(row["Point2_Grade"]))
            {
                Point2_Grade = Convert.ToString(row["Point2_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point2_Points"]))
            {
                Point2_Points = Convert.ToDecimal(row["Point2_Points"]);
            }
            Point2_vs_Orig2dp = "";
            if (!Convert.IsDBNull(row["Point2_vs_Orig2dp"]))
            {
                Point2_vs_Orig2dp = Convert.ToString(row["Point2_vs_Orig2dp"]);
            }
            Point2_vs_Adj2dp = "";
            if (!Convert.IsDBNull(row["Point2_vs_Adj2dp"]))
            {
                Point2_vs_Adj2dp = Convert.ToString(row["Point2_vs_Adj2dp"]);
            }
            if (!Convert.IsDBNull(row["Point2_vs_MostRecent2dp"]))
            {
                Point2_vs_MostRecent2dp = Convert.ToDecimal(row["Point2_vs_MostRecent2dp"]);
            }

            Point3_Grade = "";
            if (!Convert.IsDBNull(row["Point3_Grade"]))
            {
                Point3_Grade = Convert.ToString(row["Point3_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point3_Points"]))
            {
                Point3_Points = Convert.ToDecimal(row["Point3_Points"]);
            }
            Point3_vs_Orig2dp = "";
            if (!Convert.IsDBNull(row["Point3_vs_Orig2dp"]))
            {
                Point3_vs_Orig2dp = Convert.ToString(row["Point3_vs_Orig2dp"]);
            }
            Point3_vs_Adj2dp = "";
            if (!Convert.IsDBNull(row["Point3_vs_Adj2dp"]))
            {
                Point3_vs_Adj2dp = Convert.ToString(row["Point3_vs_Adj2dp"]);
            }
            if (!Convert.IsDBNull(row["Point3_vs_MostRecent2dp"]))
            {
                Point3_vs_MostRecent2dp = Convert.ToDecimal(row["Point3_vs_MostRecent2dp"]);
            }

            Point4_Grade = "";
            if (!Convert.IsDBNull(row["Point4_Grade"]))
            {
                Point4_Grade = Convert.ToString(row["Point4_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point4_Points"]))
            {
                Point4_Points = Convert.ToDecimal(row["Point4_Points"]);
            }
            Point4_vs_Orig2dp = "";
            if (!Convert.IsDBNull(row["Point4_vs_Orig2dp"]))
            {
                Point4_vs_Orig2dp = Convert.ToString(row["Point4_vs_Orig2dp"]);
            }
            Point4_vs_Adj2dp = "";
            if (!Convert.IsDBNull(row["Point4_vs_Adj2dp"]))
            {
                Point4_vs_Adj2dp = Convert.ToString(row["Point4_vs_Adj2dp"]);
            }
            if (!Convert.IsDBNull(row["Point4_vs_MostRecent2dp"]))
            {
                Point4_vs_MostRecent2dp = Convert.ToDecimal(row["Point4_vs_MostRecent2dp"]);
            }

            // From point 5 on, each block reads only Grade, Points and vs_MostRecent2dp. The
            // vs_Orig2dp and vs_Adj2dp properties of these points are left untouched.
            Point5_Grade = "";
            if (!Convert.IsDBNull(row["Point5_Grade"]))
            {
                Point5_Grade = Convert.ToString(row["Point5_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point5_Points"]))
            {
                Point5_Points = Convert.ToDecimal(row["Point5_Points"]);
            }
            if (!Convert.IsDBNull(row["Point5_vs_MostRecent2dp"]))
            {
                Point5_vs_MostRecent2dp = Convert.ToDecimal(row["Point5_vs_MostRecent2dp"]);
            }

            Point6_Grade = "";
            if (!Convert.IsDBNull(row["Point6_Grade"]))
            {
                Point6_Grade = Convert.ToString(row["Point6_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point6_Points"]))
            {
                Point6_Points = Convert.ToDecimal(row["Point6_Points"]);
            }
            if (!Convert.IsDBNull(row["Point6_vs_MostRecent2dp"]))
            {
                Point6_vs_MostRecent2dp = Convert.ToDecimal(row["Point6_vs_MostRecent2dp"]);
            }

            Point7_Grade = "";
            if (!Convert.IsDBNull(row["Point7_Grade"]))
            {
                Point7_Grade = Convert.ToString(row["Point7_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point7_Points"]))
            {
                Point7_Points = Convert.ToDecimal(row["Point7_Points"]);
            }
            if (!Convert.IsDBNull(row["Point7_vs_MostRecent2dp"]))
            {
                Point7_vs_MostRecent2dp = Convert.ToDecimal(row["Point7_vs_MostRecent2dp"]);
            }

            Point8_Grade = "";
            if (!Convert.IsDBNull(row["Point8_Grade"]))
            {
                Point8_Grade = Convert.ToString(row["Point8_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point8_Points"]))
            {
                Point8_Points = Convert.ToDecimal(row["Point8_Points"]);
            }
            if (!Convert.IsDBNull(row["Point8_vs_MostRecent2dp"]))
            {
                Point8_vs_MostRecent2dp = Convert.ToDecimal(row["Point8_vs_MostRecent2dp"]);
            }

            Point9_Grade = "";
            if (!Convert.IsDBNull(row["Point9_Grade"]))
            {
                Point9_Grade = Convert.ToString(row["Point9_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point9_Points"]))
            {
                Point9_Points = Convert.ToDecimal(row["Point9_Points"]);
            }
            if (!Convert.IsDBNull(row["Point9_vs_MostRecent2dp"]))
            {
                Point9_vs_MostRecent2dp = Convert.ToDecimal(row["Point9_vs_MostRecent2dp"]);
            }

            Point10_Grade = "";
            if (!Convert.IsDBNull(row["Point10_Grade"]))
            {
                Point10_Grade = Convert.ToString(row["Point10_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point10_Points"]))
            {
                Point10_Points = Convert.ToDecimal(row["Point10_Points"]);
            }
            if (!Convert.IsDBNull(row["Point10_vs_MostRecent2dp"]))
            {
                Point10_vs_MostRecent2dp = Convert.ToDecimal(row["Point10_vs_MostRecent2dp"]);
            }

            Point11_Grade = "";
            if (!Convert.IsDBNull(row["Point11_Grade"]))
            {
                Point11_Grade = Convert.ToString(row["Point11_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point11_Points"]))
            {
                Point11_Points = Convert.ToDecimal(row["Point11_Points"]);
            }
            if (!Convert.IsDBNull(row["Point11_vs_MostRecent2dp"]))
            {
                Point11_vs_MostRecent2dp = Convert.ToDecimal(row["Point11_vs_MostRecent2dp"]);
            }

            Point12_Grade = "";
            if (!Convert.IsDBNull(row["Point12_Grade"]))
            {
                Point12_Grade = Convert.ToString(row["Point12_Grade"]);
            }
            if (!Convert.IsDBNull(row["Point12_Points"]))
            {
                Point12_Points = Convert.ToDecimal(row["Point12_Points"]);
            }
            if (!Convert.IsDBNull(row["Point12_vs_MostRecent2dp"]))
            {
                Point12_vs_MostRecent2dp = Convert.ToDecimal(row["Point12_vs_MostRecent2dp"]);
            }

            // The IYMostRecent string fields are reset to "" before their guards, while the Points
            // and RecentTarget2dp decimals stay null on a null cell.
            IYMostRecentGrade = "";
            if (!Convert.IsDBNull(row["IYMostRecentGrade"]))
            {
                IYMostRecentGrade = Convert.ToString(row["IYMostRecentGrade"]);
            }
            if (!Convert.IsDBNull(row["IYMostRecentPoints"]))
            {
                IYMostRecentPoints = Convert.ToDecimal(row["IYMostRecentPoints"]);
            }

            IYMostRecent_vs_Orig2dp = "";
            if (!Convert.IsDBNull(row["IYMostRecent_vs_Orig2dp"]))
            {
                IYMostRecent_vs_Orig2dp = Convert.ToString(row["IYMostRecent_vs_Orig2dp"]);
            }

            IYMostRecent_vs_Adj2dp = "";
            if (!Convert.IsDBNull(row["IYMostRecent_vs_Adj2dp"]))
            {
                IYMostRecent_vs_Adj2dp = Convert.ToString(row["IYMostRecent_vs_Adj2dp"]);
            }

            if (!Convert.IsDBNull(row["IYMostRecent_vs_RecentTarget2dp"]))
            {
                IYMostRecent_vs_RecentTarget2dp = Convert.ToDecimal(row["IYMostRecent_vs_RecentTarget2dp"]);
            }

            IYMostRecent_vs_RecentTarget_NationalBanding = "";
            if (!Convert.IsDBNull(row["IYMostRecent_vs_RecentTarget_NationalBanding"]))
            {
                IYMostRecent_vs_RecentTarget_NationalBanding = Convert.ToString(row["IYMostRecent_vs_RecentTarget_NationalBanding"]);
            }

            IYMostRecentPoint = "";
            if (!Convert.IsDBNull(row["IYMostRecentPoint"]))
            {
                IYMostRecentPoint = Convert.ToString(row["IYMostRecentPoint"]);
            }

            // These three are decimals and are not reset. Compare the string EnrolmentGrade target
            // fields below, which end as "" on a null cell.
            if (!Convert.IsDBNull(row["MostRecentAboveTarget"]))
            {
                MostRecentAboveTarget = Convert.ToDecimal(row["MostRecentAboveTarget"]);
            }
            if (!Convert.IsDBNull(row["MostRecentBelowTarget"]))
            {
                MostRecentBelowTarget = Convert.ToDecimal(row["MostRecentBelowTarget"]);
            }
            if (!Convert.IsDBNull(row["MostRecentAtTarget"]))
            {
                MostRecentAtTarget = Convert.ToDecimal(row["MostRecentAtTarget"]);
            }

            EnrolmentGrade = "";
            if (!Convert.IsDBNull(row["EnrolmentGrade"]))
            {
                EnrolmentGrade = Convert.ToString(row["EnrolmentGrade"]);
            }
            // Points are copied as text here, formatted by Convert.ToString with the current
            // culture.
            EnrolmentPoints = "";
            if (!Convert.IsDBNull(row["EnrolmentPoints"]))
            {
                EnrolmentPoints = Convert.ToString(row["EnrolmentPoints"]);
            }
            EnrolmentGradeVAScore_vs_MostRecent = "";
            // The column keeps its "2dp" suffix while the property does not.
            if (!Convert.IsDBNull(row["EnrolmentGradeVAScore_vs_MostRecent2dp"]))
            {
                EnrolmentGradeVAScore_vs_MostRecent = Convert.ToString(row["EnrolmentGradeVAScore_vs_MostRecent2dp"]);
            }

            EnrolmentGradeVAScore_vs_MostRecent_NationalBanding = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"]))
            {
                EnrolmentGradeVAScore_vs_MostRecent_NationalBanding = Convert.ToString(row["EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"]);
            }
            EnrolmentGradeAboveTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeAboveTarget"]))
            {
                EnrolmentGradeAboveTarget = Convert.ToString(row["EnrolmentGradeAboveTarget"]);
            }
            EnrolmentGradeBelowTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeBelowTarget"]))
            {
                EnrolmentGradeBelowTarget = Convert.ToString(row["EnrolmentGradeBelowTarget"]);
            }
            EnrolmentGradeAtTarget = "";
            if (!Convert.IsDBNull(row["EnrolmentGradeAtTarget"]))
            {
                EnrolmentGradeAtTarget = Convert.ToString(row["EnrolmentGradeAtTarget"]);
            }
            // This run of fields, from CA_LearningAimRef through WholeQualID, has no reset. A null
            // cell leaves the property null on a fresh instance, or with its earlier value on a
            // reused one.
            if (!Convert.IsDBNull(row["CA_LearningAimRef"]))
            {
                CA_LearningAimRef = Convert.ToString(row["CA_LearningAimRef"]);
            }
            if (!Convert.IsDBNull(row["CA_LearningAimTitle"]))
            {
                CA_LearningAimTitle = Convert.ToString(row["CA_LearningAimTitle"]);
            }
            if (!Convert.IsDBNull(row["CA_QualTypeDescription"]))
            {
                CA_QualTypeDescription = Convert.ToString(row["CA_QualTypeDescription"]);
            }
            if (!Convert.IsDBNull(row["CollegeMapped"]))
            {
                CollegeMapped = Convert.ToString(row["CollegeMapped"]);
            }
            if (!Convert.IsDBNull(row["CompletionDescription"]))
            {
                CompletionDescription = Convert.ToString(row["CompletionDescription"]);
            }
            if (!Convert.IsDBNull(row["CompletionID"]))
            {
                CompletionID = Convert.ToString(row["CompletionID"]);
            }
            if (!Convert.IsDBNull(row["DC"]))
            {
                DC = Convert.ToString(row["DC"]);
            }
            if (!Convert.IsDBNull(row["DCName"]))
            {
                DCName = Convert.ToString(row["DCName"]);
            }
            if (!Convert.IsDBNull(row["DCType"]))
            {
                DCType = Convert.ToString(row["DCType"]);
            }
            // DOBstring is reset to "" but DOB is not. After a null cell, DOBstring is "" while
            // DOB keeps its earlier value, which is null on a fresh instance.
            DOBstring = "";
            if (!Convert.IsDBNull(row["DOB"]))
            {
                DOB = Convert.ToDateTime(row["DOB"]);
                // The same cell is converted a second time for the text form, so DOB and DOBstring
                // describe the same date.
                DOBstring = Convert.ToDateTime(row["DOB"]).ToOnegradeDateString();
            }
            if (!Convert.IsDBNull(row["EthnicityCode"]))
            {
                EthnicityCode = Convert.ToString(row["EthnicityCode"]);
            }
            if (!Convert.IsDBNull(row["EthnicityDefinition"]))
            {
                EthnicityDefinition = Convert.ToString(row["EthnicityDefinition"]);
            }
            if (!Convert.IsDBNull(row["FreeSchoolMeal"]))
            {
                FreeSchoolMeal = Convert.ToString(row["FreeSchoolMeal"]);
            }
            if (!Convert.IsDBNull(row["Gender"]))
            {
                Gender = Convert.ToString(row["Gender"]);
            }
            if (!Convert.IsDBNull(row["GradeRange"]))
            {
                GradeRange = Convert.ToString(row["GradeRange"]);
            }
            if (!Convert.IsDBNull(row["InScope"]))
            {
                InScope = Convert.ToString(row["InScope"]);
            }
            if (!Convert.IsDBNull(row["IsGraded"]))
            {
                IsGraded = Convert.ToString(row["IsGraded"]);
            }

            if (!Convert.IsDBNull(row["LLDDandHealthProblemCode"]))
            {
                LLDDandHealthProblemCode = Convert.ToString(row["LLDDandHealthProblemCode"]);
            }
            if (!Convert.IsDBNull(row["LLDDandHealthProblemDefinition"]))
            {
                LLDDandHealthProblemDefinition = Convert.ToString(row["LLDDandHealthProblemDefinition"]);
            }
            if (!Convert.IsDBNull(row["MappingInfo"]))
            {
                MappingInfo = Convert.ToString(row["MappingInfo"]);
            }
            if (!Convert.IsDBNull(row["NVQLevel"]))
            {
                NVQLevel = Convert.ToString(row["NVQLevel"]);
            }
            if (!Convert.IsDBNull(row["OutcomeDescription"]))
            {
                OutcomeDescription = Convert.ToString(row["OutcomeDescription"]);
            }
            if (!Convert.IsDBNull(row["OutcomeID"]))
            {
                OutcomeID = Convert.ToString(row["OutcomeID"]);
            }
            // Like the start and actual end dates, only the formatted string is stored, and it
            // stays null on a null cell.
            if (!Convert.IsDBNull(row["PlannedEndDate"]))
            {
                PlannedEndDatestring = Convert.ToDateTime(row["PlannedEndDate"]).ToOnegradeDateString();
            }

            // This is the second read of "QualificationDescription". It gives this property the
            // same text that Qualification received earlier.
            if (!Convert.IsDBNull(row["QualificationDescription"]))
            {
                QualificationDescription = Convert.ToString(row["QualificationDescription"]);
            }
            if (!Convert.IsDBNull(row["StartDate"]))
            {
                StartDatestring = Convert.ToDateTime(row["StartDate"]).ToOnegradeDateString();
            }
            if (!Convert.IsDBNull(row["TargetFrozenAcademicYearID"]))
            {
                TargetFrozenAcademicYearID = Convert.ToString(row["TargetFrozenAcademicYearID"]);
            }
            if (!Convert.IsDBNull(row["TutorGroupCode"]))
            {
                TutorGroupCode = Convert.ToString(row["TutorGroupCode"]);
            }
            // Converted with Convert.ToInt32, so a fractional source value is rounded half to
            // even.
            if (!Convert.IsDBNull(row["WDNumDaysAfterStart"]))
            {
                WDNumDaysAfterStart = Convert.ToInt32(row["WDNumDaysAfterStart"]);
            }
            if (!Convert.IsDBNull(row["WholeQualID"]))
            {
                WholeQualID = Convert.ToString(row["WholeQualID"]);
            }

            #endregion
        }

        #endregion

        /// <summary>
        /// Leaves every property at its default: null for strings, nullables and PTGGradeOb, and 0
        /// for ID and GroupID. Data arrives only through CopyDatasetToViewModel or direct
        /// assignment.
        /// </summary>
        public StudentReportingViewModel()
        {

        }
    }
}
