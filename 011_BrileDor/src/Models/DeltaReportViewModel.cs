/*
 * Turns one DataRow of a per-student report dataset into a flat view model for the report page.
 * CopyDatasetToViewModel reads the fixed student columns by name, guarding most of them against
 * DBNull. Text fields fall back to an empty string, while nullable numbers and dates stay null.
 * Values for up to twenty Delta categories are found through the supplied DeltaCategoryListDTO:
 * for each sequence number, GetDeltaCatStudentValue builds a column name from that category's
 * SystemName plus a suffix, and reads it only when the column exists. Overall score, trend and
 * dates are kept twice, once as a display string and once as a typed value for sorting.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Data;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;

namespace BrileDor.Models
{
    /// <summary>
    /// The Display, DataType, Editable and ScaffoldColumn attributes tell MVC display and editor
    /// templates how to show each field. Properties without them use the template defaults.
    /// </summary>
    public class DeltaReportViewModel
    {
        /// <summary>
        /// Filled from the "ID" column with Convert.ToInt32, so the row must hold a non-null
        /// integer-convertible value there.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Filled from the "IsInWatchlist" column with no DBNull guard, so that column must carry a
        /// value convertible to bool.
        /// </summary>
        public bool WatchListed { get; set; }

        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Dummy { get; set; }

        [Display(Name = "AcademicYearID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }

        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CurrentYear { get; set; }

        [Display(Name = "StudentRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StudentRef { get; set; }

        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Surname { get; set; }

        [Display(Name = "Forenames")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Forenames { get; set; }

        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Age { get; set; }

        [Display(Name = "Age On 31Aug")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AgeOn31Aug { get; set; }

        /// <summary>
        /// Formatted display text for the date of birth. It is empty rather than null when the
        /// row's DOB is DBNull, so a view can print it without a null check.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }

        /// <summary>
        /// Typed counterpart of DOBstring, set from the same "DOB" column. It stays null when the
        /// column is DBNull, so it can be used for date sorting.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [Editable(false)]
        public DateTime? DOB { get; set; }

        /// <summary>
        /// CopyDatasetToViewModel sets the string properties from CompletionStatus to
        /// StudentUserDefinedField8 to String.Empty first, then overwrites each one only when its
        /// source column is not DBNull. EthnicityCode and LLDDandHealthProblemCode are not among
        /// them.
        /// </summary>
        public string CompletionStatus { get; set; }
        public string EthnicityCode { get; set; }
        public string EthnicityDefinition { get; set; }
        public string FreeSchoolMeal { get; set; }
        public string Gender { get; set; }
        public string LLDDandHealthProblemCode { get; set; }
        public string LLDDandHealthProblemDefinition { get; set; }
        public string StudentUserDefinedField1 { get; set; }
        public string StudentUserDefinedField2 { get; set; }
        public string StudentUserDefinedField3 { get; set; }
        public string StudentUserDefinedField4 { get; set; }
        public string StudentUserDefinedField5 { get; set; }
        public string StudentUserDefinedField6 { get; set; }
        public string StudentUserDefinedField7 { get; set; }
        public string StudentUserDefinedField8 { get; set; }
        /// <summary>
        /// These nullable values are assigned only when their source column holds data, so on a
        /// fresh instance a DBNull column leaves them null.
        /// </summary>
        public decimal? StudentUserDefinedNumber1 { get; set; }
        public decimal? StudentUserDefinedNumber2 { get; set; }
        public DateTime? StudentUserDefinedDate { get; set; }
        /// <summary>
        /// Flag1–Flag12 are true only when the source column's text, upper-cased, equals "TRUE".
        /// Any other text, or a DBNull column, leaves them at their prior value, which is false on
        /// a fresh instance.
        /// </summary>
        public bool Flag1 { get; set; }
        public bool Flag2 { get; set; }
        public bool Flag3 { get; set; }
        public bool Flag4 { get; set; }
        public bool Flag5 { get; set; }
        public bool Flag6 { get; set; }
        public bool Flag7 { get; set; }
        public bool Flag8 { get; set; }
        public bool Flag9 { get; set; }
        public bool Flag10 { get; set; }
        public bool Flag11 { get; set; }
        public bool Flag12 { get; set; }
        /// <summary>
        /// Flag13–Flag18 keep the source column's raw text unchanged. They stay null when the
        /// column is DBNull.
        /// </summary>
        public string Flag13 { get; set; }
        public string Flag14 { get; set; }
        public string Flag15 { get; set; }
        public string Flag16 { get; set; }
        public string Flag17 { get; set; }
        public string Flag18 { get; set; }

        /// <summary>
        /// Display text of the overall score. It is empty when the source column is DBNull, and
        /// otherwise it is the column value's ToString output, so its format follows the stored
        /// type.
        /// </summary>
        public string DeltaOverallScore { get; set; }
        /// <summary>
        /// Only used for sorting on the report
        /// </summary>
        public decimal? DeltaOverallScoreForSorting { get; set; }

        public string DeltaOverallTrend { get; set; }
        /// <summary>
        /// Only used for sorting on the report
        /// </summary>
        public decimal? DeltaOverallTrendForSorting { get; set; }

        /// <summary>
        /// DeltaLatestDate holds the typed date and DeltaLatestDateString its formatted text. They
        /// come from the same "Latest_Data_Date" column and follow the same DBNull handling as DOB
        /// and DOBstring.
        /// </summary>
        public DateTime? DeltaLatestDate { get; set; }
        public string DeltaLatestDateString { get; set; }

        /// <summary>
        /// Each numbered triple (Value, Score, Trend) belongs to the Delta category whose sequence
        /// number equals the suffix. It is read from the columns named SystemName + "_Value",
        /// "_Score" and "_ScoreTrend". Any of the three is null when the category, its column or
        /// its data is missing.
        /// </summary>
        public decimal? DeltaCatValue1 { get; set; }
        public decimal? DeltaCatScore1 { get; set; }
        public decimal? DeltaCatTrend1 { get; set; }
        public decimal? DeltaCatValue2 { get; set; }
        public decimal? DeltaCatScore2 { get; set; }
        public decimal? DeltaCatTrend2 { get; set; }
        public decimal? DeltaCatValue3 { get; set; }
        public decimal? DeltaCatScore3 { get; set; }
        public decimal? DeltaCatTrend3 { get; set; }
        public decimal? DeltaCatValue4 { get; set; }
        public decimal? DeltaCatScore4 { get; set; }
        public decimal? DeltaCatTrend4 { get; set; }
        public decimal? DeltaCatValue5 { get; set; }
        public decimal? DeltaCatScore5 { get; set; }
        public decimal? DeltaCatTrend5 { get; set; }
        public decimal? DeltaCatValue6 { get; set; }
        public decimal? DeltaCatScore6 { get; set; }
        public decimal? DeltaCatTrend6 { get; set; }
        public decimal? DeltaCatValue7 { get; set; }
        public decimal? DeltaCatScore7 { get; set; }
        public decimal? DeltaCatTrend7 { get; set; }
        public decimal? DeltaCatValue8 { get; set; }
        public decimal? DeltaCatScore8 { get; set; }
        public decimal? DeltaCatTrend8 { get; set; }
        public decimal? DeltaCatValue9 { get; set; }
        public decimal? DeltaCatScore9 { get; set; }
        public decimal? DeltaCatTrend9 { get; set; }
        public decimal? DeltaCatValue10 { get; set; }
        public decimal? DeltaCatScore10 { get; set; }
        public decimal? DeltaCatTrend10 { get; set; }
        public decimal? DeltaCatValue11 { get; set; }
        public decimal? DeltaCatScore11 { get; set; }
        public decimal? DeltaCatTrend11 { get; set; }
        public decimal? DeltaCatValue12 { get; set; }
        public decimal? DeltaCatScore12 { get; set; }
        public decimal? DeltaCatTrend12 { get; set; }
        public decimal? DeltaCatValue13 { get; set; }
        public decimal? DeltaCatScore13 { get; set; }
        public decimal? DeltaCatTrend13 { get; set; }
        public decimal? DeltaCatValue14 { get; set; }
        public decimal? DeltaCatScore14 { get; set; }
        public decimal? DeltaCatTrend14 { get; set; }
        public decimal? DeltaCatValue15 { get; set; }
        public decimal? DeltaCatScore15 { get; set; }
        public decimal? DeltaCatTrend15 { get; set; }
        public decimal? DeltaCatValue16 { get; set; }
        public decimal? DeltaCatScore16 { get; set; }
        public decimal? DeltaCatTrend16 { get; set; }
        public decimal? DeltaCatValue17 { get; set; }
        public decimal? DeltaCatScore17 { get; set; }
        public decimal? DeltaCatTrend17 { get; set; }
        public decimal? DeltaCatValue18 { get; set; }
        public decimal? DeltaCatScore18 { get; set; }
        public decimal? DeltaCatTrend18 { get; set; }
        public decimal? DeltaCatValue19 { get; set; }
        public decimal? DeltaCatScore19 { get; set; }
        public decimal? DeltaCatTrend19 { get; set; }
        public decimal? DeltaCatValue20 { get; set; }
        public decimal? DeltaCatScore20 { get; set; }
        public decimal? DeltaCatTrend20 { get; set; }

        /// <summary>
        /// Copies every mapped column from row into this instance. Fixed student columns are
        /// indexed by name, and DataRow throws ArgumentException if one is absent. Category columns
        /// are probed before reading, so a dataset without them is accepted. deltaCategoriesDTO is
        /// dereferenced for each category, so it must not be null.
        /// </summary>
        public void CopyDatasetToViewModel(DataRow row, DeltaCategoryListDTO deltaCategoriesDTO)
        {
            // ID and IsInWatchlist go through Convert.ToInt32 and Convert.ToBoolean without a
            // DBNull check, and those conversions throw on DBNull. StudentRef goes through
            // Convert.ToString, which yields an empty string for DBNull rather than throwing.
            WatchListed = Convert.ToBoolean(row["IsInWatchlist"]);

            ID = Convert.ToInt32(row["ID"]);
            StudentRef = Convert.ToString(row["StudentRef"]);

            // Surname and Forenames have no empty-string default. On DBNull they keep whatever
            // they held before, which is null on a new instance.
            if (!Convert.IsDBNull(row["Surname"]))
            {
                Surname = Convert.ToString(row["Surname"]);
            }

            if (!Convert.IsDBNull(row["Forenames"]))
            {
                Forenames = Convert.ToString(row["Forenames"]);
            }

            // The field is reset to empty before the guarded read, so a reused instance cannot
            // carry over an earlier row's text when this row's column is DBNull.
            CompletionStatus = String.Empty;
            if (!Convert.IsDBNull(row["CompletionStatus"]))
            {
                CompletionStatus = Convert.ToString(row["CompletionStatus"]);
            }

            Gender = String.Empty;
            if (!Convert.IsDBNull(row["Gender"]))
            {
                Gender = Convert.ToString(row["Gender"]);
            }

            // The DOB column is converted twice: once into formatted text with the date-to-string
            // extension method and once into the typed property. DOB itself is not reset, so a
            // reused instance would keep the previous row's date when this row's DOB is DBNull.
            DOBstring = String.Empty;
            if (!Convert.IsDBNull(row["DOB"]))
            {
                DOBstring = Convert.ToDateTime(row["DOB"]).ToQuavaroDateString();
                DOB = Convert.ToDateTime(row["DOB"]);
            }

            EthnicityDefinition = String.Empty;
            if (!Convert.IsDBNull(row["Ethnicity"]))
            {
                EthnicityDefinition = Convert.ToString(row["Ethnicity"]);
            }

            FreeSchoolMeal = String.Empty;
            if (!Convert.IsDBNull(row["FreeSchoolMeal"]))
            {
                FreeSchoolMeal = Convert.ToString(row["FreeSchoolMeal"]);
            }

            LLDDandHealthProblemDefinition = String.Empty;
            if (!Convert.IsDBNull(row["LLDDandHealthProblem"]))
            {
                LLDDandHealthProblemDefinition = Convert.ToString(row["LLDDandHealthProblem"]);
            }

            StudentUserDefinedField1 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString1"]))
            {
                StudentUserDefinedField1 = Convert.ToString(row["UserDefinedString1"]);
            }

            StudentUserDefinedField2 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString2"]))
            {
                StudentUserDefinedField2 = Convert.ToString(row["UserDefinedString2"]);
            }

            StudentUserDefinedField3 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString3"]))
            {
                StudentUserDefinedField3 = Convert.ToString(row["UserDefinedString3"]);
            }

            StudentUserDefinedField4 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString4"]))
            {
                StudentUserDefinedField4 = Convert.ToString(row["UserDefinedString4"]);
            }

            StudentUserDefinedField5 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString5"]))
            {
                StudentUserDefinedField5 = Convert.ToString(row["UserDefinedString5"]);
            }

            StudentUserDefinedField6 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString6"]))
            {
                StudentUserDefinedField6 = Convert.ToString(row["UserDefinedString6"]);
            }

            StudentUserDefinedField7 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString7"]))
            {
                StudentUserDefinedField7 = Convert.ToString(row["UserDefinedString7"]);
            }

            StudentUserDefinedField8 = String.Empty;
            if (!Convert.IsDBNull(row["UserDefinedString8"]))
            {
                StudentUserDefinedField8 = Convert.ToString(row["UserDefinedString8"]);
            }

            // Convert.ToDecimal and Convert.ToDateTime throw if a non-null column holds text that
            // cannot be parsed in the current culture.
            if (!Convert.IsDBNull(row["UserDefinedNumber"]))
            {
                StudentUserDefinedNumber1 = Convert.ToDecimal(row["UserDefinedNumber"]);
            }

            if (!Convert.IsDBNull(row["UserDefinedNumber2"]))
            {
                StudentUserDefinedNumber2 = Convert.ToDecimal(row["UserDefinedNumber2"]);
            }

            if (!Convert.IsDBNull(row["UserDefinedDate"]))
            {
                StudentUserDefinedDate = Convert.ToDateTime(row["UserDefinedDate"]);
            }

            // The comparison is against the text form, so a bool column and a string column both
            // work. For example, a bool true gives "True", upper-cased to "TRUE", which is true; a
            // string "yes" or "1" gives false.
            if (!Convert.IsDBNull(row["StudentFlagValue1"]))
            {
                Flag1 = row["StudentFlagValue1"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue2"]))
            {
                Flag2 = row["StudentFlagValue2"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue3"]))
            {
                Flag3 = row["StudentFlagValue3"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue4"]))
            {
                Flag4 = row["StudentFlagValue4"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue5"]))
            {
                Flag5 = row["StudentFlagValue5"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue6"]))
            {
                Flag6 = row["StudentFlagValue6"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue7"]))
            {
                Flag7 = row["StudentFlagValue7"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue8"]))
            {
                Flag8 = row["StudentFlagValue8"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue9"]))
            {
                Flag9 = row["StudentFlagValue9"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue10"]))
            {
                Flag10 = row["StudentFlagValue10"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue11"]))
            {
                Flag11 = row["StudentFlagValue11"].ToString().ToUpper() == "TRUE";
            }

            if (!Convert.IsDBNull(row["StudentFlagValue12"]))
            {
                Flag12 = row["StudentFlagValue12"].ToString().ToUpper() == "TRUE";
            }

            // Flags 13–18 skip the boolean comparison and store the text as it is.
            if (!Convert.IsDBNull(row["StudentFlagValue13"]))
            {
                Flag13 = row["StudentFlagValue13"].ToString();
            }

            if (!Convert.IsDBNull(row["StudentFlagValue14"]))
            {
                Flag14 = row["StudentFlagValue14"].ToString();
            }

            if (!Convert.IsDBNull(row["StudentFlagValue15"]))
            {
                Flag15 = row["StudentFlagValue15"].ToString();
            }

            if (!Convert.IsDBNull(row["StudentFlagValue16"]))
            {
                Flag16 = row["StudentFlagValue16"].ToString();
            }

            if (!Convert.IsDBNull(row["StudentFlagValue17"]))
            {
                Flag17 = row["StudentFlagValue17"].ToString();
            }

            if (!Convert.IsDBNull(row["StudentFlagValue18"]))
            {
                Flag18 = row["StudentFlagValue18"].ToString();
            }

            // When the overall score is present, it is stored twice: as a decimal for ordering and
            // as text for display. A non-numeric string in this column makes Convert.ToDecimal
            // throw before the display text is set. When the column is DBNull, the sort value
            // stays null and the text stays empty.
            DeltaOverallScore = String.Empty;
            if (!Convert.IsDBNull(row["DeltaScore_Overall"]))
            {
                DeltaOverallScoreForSorting = Convert.ToDecimal(row["DeltaScore_Overall"]);
                DeltaOverallScore = row["DeltaScore_Overall"].ToString();
            }

            DeltaOverallTrend = String.Empty;
            if (!Convert.IsDBNull(row["DeltaScore_Overall_Trend"]))
            {
                DeltaOverallTrendForSorting = Convert.ToDecimal(row["DeltaScore_Overall_Trend"]);
                DeltaOverallTrend = row["DeltaScore_Overall_Trend"].ToString();
            }

            // Same pattern as DOB: the text defaults to empty, and the typed date is set only when
            // a value exists.
            DeltaLatestDateString = String.Empty;
            if (!Convert.IsDBNull(row["Latest_Data_Date"]))
            {
                DeltaLatestDateString = Convert.ToDateTime(row["Latest_Data_Date"]).ToQuavaroDateString();
                DeltaLatestDate = Convert.ToDateTime(row["Latest_Data_Date"]);
            }

            // Sequence numbers 1–20 are fixed here. A category list with more entries has the
            // extras ignored, and one with fewer yields null triples for the missing sequence
            // numbers. Each call looks the category up again by sequence number.
            DeltaCatValue1 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 1, "_Value");
            DeltaCatScore1 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 1, "_Score");
            DeltaCatTrend1 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 1, "_ScoreTrend");

            DeltaCatValue2 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 2, "_Value");
            DeltaCatScore2 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 2, "_Score");
            DeltaCatTrend2 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 2, "_ScoreTrend");

            DeltaCatValue3 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 3, "_Value");
            DeltaCatScore3 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 3, "_Score");
            DeltaCatTrend3 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 3, "_ScoreTrend");

            DeltaCatValue4 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 4, "_Value");
            DeltaCatScore4 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 4, "_Score");
            DeltaCatTrend4 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 4, "_ScoreTrend");

            DeltaCatValue5 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 5, "_Value");
            DeltaCatScore5 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 5, "_Score");
            DeltaCatTrend5 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 5, "_ScoreTrend");

            DeltaCatValue6 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 6, "_Value");
            DeltaCatScore6 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 6, "_Score");
            DeltaCatTrend6 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 6, "_ScoreTrend");

            DeltaCatValue7 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 7, "_Value");
            DeltaCatScore7 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 7, "_Score");
            DeltaCatTrend7 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 7, "_ScoreTrend");

            DeltaCatValue8 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 8, "_Value");
            DeltaCatScore8 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 8, "_Score");
            DeltaCatTrend8 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 8, "_ScoreTrend");

            DeltaCatValue9 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 9, "_Value");
            DeltaCatScore9 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 9, "_Score");
            DeltaCatTrend9 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 9, "_ScoreTrend");

            DeltaCatValue10 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 10, "_Value");
            DeltaCatScore10 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 10, "_Score");
            DeltaCatTrend10 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 10, "_ScoreTrend");

            DeltaCatValue11 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 11, "_Value");
            DeltaCatScore11 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 11, "_Score");
            DeltaCatTrend11 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 11, "_ScoreTrend");

            DeltaCatValue12 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 12, "_Value");
            DeltaCatScore12 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 12, "_Score");
            DeltaCatTrend12 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 12, "_ScoreTrend");

            DeltaCatValue13 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 13, "_Value");
            DeltaCatScore13 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 13, "_Score");
            DeltaCatTrend13 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 13, "_ScoreTrend");

            DeltaCatValue14 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 14, "_Value");
            DeltaCatScore14 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 14, "_Score");
            DeltaCatTrend14 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 14, "_ScoreTrend");

            DeltaCatValue15 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 15, "_Value");
            DeltaCatScore15 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 15, "_Score");
            DeltaCatTrend15 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 15, "_ScoreTrend");

            DeltaCatValue16 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 16, "_Value");
            DeltaCatScore16 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 16, "_Score");
            DeltaCatTrend16 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 16, "_ScoreTrend");

            DeltaCatValue17 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 17, "_Value");
            DeltaCatScore17 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 17, "_Score");
            DeltaCatTrend17 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 17, "_ScoreTrend");

            DeltaCatValue18 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 18, "_Value");
            DeltaCatScore18 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 18, "_Score");
            DeltaCatTrend18 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 18, "_ScoreTrend");

            DeltaCatValue19 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 19, "_Value");
            DeltaCatScore19 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 19, "_Score");
            DeltaCatTrend19 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 19, "_ScoreTrend");

            DeltaCatValue20 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 20, "_Value");
            DeltaCatScore20 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 20, "_Score");
            DeltaCatTrend20 = GetDeltaCatStudentValue(deltaCategoriesDTO, row, 20, "_ScoreTrend");
        }

        /// <summary>
        /// Returns the decimal in row for the category at seqID and the given column suffix, or
        /// null. It returns null when no category is found for seqID, when the category's
        /// SystemName is null or empty, when the built column is not in the row's table, or when
        /// the column holds DBNull. For example, seqID 3 with SystemName "CatA" and suffix "_Score"
        /// reads column "CatA_Score".
        /// </summary>
        private static decimal? GetDeltaCatStudentValue(DeltaCategoryListDTO deltaCategoriesDTO, DataRow row, int seqID, string fieldSuffix)
        {
            // Starts as null so that every early-exit path falls through to the single return with
            // no value.
            decimal? value = null;

            // A null result means the list has no category at this sequence number, and the whole
            // triple for that slot stays null.
            DeltaCategoryDTO deltaCat = deltaCategoriesDTO.GetDeltaCategory(seqID);
            if (deltaCat != null)
            {
                string systemName = deltaCat.SystemName;
                // An empty or null SystemName would build a column name from the suffix alone, so
                // it is skipped.
                if (!String.IsNullOrEmpty(systemName))
                {
                    // Column names follow the SystemName + suffix convention. Renaming a
                    // category's SystemName, or changing a suffix here, changes which dataset
                    // column is read.
                    string studentDatasetName = systemName + fieldSuffix;
                    // Columns.Contains is checked first because indexing a missing column throws.
                    // The DBNull check comes second so that a present but empty cell returns null
                    // instead of failing in Convert.ToDecimal.
                    if (row.Table.Columns.Contains(studentDatasetName) && !Convert.IsDBNull(row[studentDatasetName]))
                    {
                        // The cell must be convertible to decimal; numeric types convert directly,
                        // and text is parsed using the current culture.
                        value = Convert.ToDecimal(row[studentDatasetName]);
                    }
                }
            }

            return value;
        }
    }
}
