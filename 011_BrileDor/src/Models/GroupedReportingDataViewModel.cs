/*
 * Holds one row of grouped reporting figures as plain auto-properties, with no logic, constructors
 * or validation of its own. Identity and grouping keys come first. Most of the measures after them
 * are stored as a nullable decimal value beside two strings named _Dividend and _Divisor, so each
 * result travels with its parts but is never recomputed here. Twelve numbered point blocks repeat
 * one shape. The DataAnnotations attributes only add metadata for code that renders or generates
 * UI from the model, and every setter stays public, so whoever fills the row decides every value
 * and whether the values agree.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    /// <summary>
    /// Every property is independent: setting one never changes another. A new instance starts with
    /// every int?, decimal? and string at null, so a reader must treat null as "not supplied"
    /// rather than as zero or an empty string.
    /// </summary>
    public class GroupedReportingDataViewModel
    {

        #region "IDs and year etc."

        /// <summary>
        /// ScaffoldColumn(false) tells scaffolding and templated display helpers to leave this key
        /// out of generated columns. Code can still read and write it through the public setter.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// This key is text and carries no display or editability metadata, unlike the descriptive
        /// fields that follow, so templates handle it with default settings.
        /// </summary>
        public string AcademicYearID { get; set; }

        /// <summary>
        /// DataType.Text is only a rendering hint, and Editable(false) only marks the metadata as
        /// read-only. Neither blocks the public setter, so the code that builds the row can assign
        /// this field and every other field marked the same way.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string MainCode { get; set; }

        /// <summary>
        /// This field uses the same text hint and read-only metadata as the field above. It is a
        /// free string, and this class does not restrict it to any set of allowed values.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string VA_Type { get; set; }

        /// <summary>
        /// This is a free string like the fields around it. Nothing here parses it, orders it or
        /// checks it against AcademicYearID.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Cohort { get; set; }

        /// <summary>
        /// This is a free text label for the row. Its value is independent of CA_QualTypeID and
        /// QualificationID further down, and no link between them is kept here.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string QualificationType { get; set; }

        #endregion

        #region "Grouping..."

        /// <summary>
        /// There are four grouping levels, each a code paired with its description. The class does
        /// not tie a code to its description, so both must be set together by whoever fills the
        /// row. A level that is unused simply stays null.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping1 { get; set; }

        /// <summary>
        /// The description sits in its own property next to the code it belongs to. Changing one
        /// never updates the other.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping1Description { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping2 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping2Description { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping3 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping3Description { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping4 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string Grouping4Description { get; set; }

        #endregion

        #region "Cluster Row Counts"

        /// <summary>
        /// Counts are nullable, so null (no figure) and 0 (a figure of zero) stay distinct. The
        /// DataType.Text hint here, and on the decimal fields below, may affect how templates
        /// render the value but does not change its numeric type.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountOfEnrol { get; set; }

        /// <summary>
        /// This count is separate from the enrolment count above. Nothing here checks that one is
        /// at least as large as the other.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountOfStudent { get; set; }

        /// <summary>
        /// This is the first of many value, dividend and divisor triples. The value is a decimal?,
        /// while its two parts are strings. Any code that wants to recheck or recombine them must
        /// first parse the strings and handle null or non-numeric text. For example, a row could
        /// carry 4.5 with "45" and "10", or with parts that do not divide to 4.5, because nothing
        /// here compares them.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingQOEPoints_College { get; set; }

        /// <summary>
        /// The dividend is stored as text, not as a number. The property's name stem is the only
        /// link it has to the decimal above.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingQOEPoints_College_Dividend { get; set; }

        /// <summary>
        /// The divisor is also text. Because nothing here divides, a divisor of "0" or null causes
        /// no error in this class.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingQOEPoints_College_Divisor { get; set; }

        /// <summary>
        /// This triple has the same shape as the one above but holds a separate set of figures. The
        /// two triples share no storage.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingQOEPoints_GCSE_College { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingQOEPoints_GCSE_College_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingQOEPoints_GCSE_College_Divisor { get; set; }

        /// <summary>
        /// This is another value, dividend and divisor triple. The three names share one stem, and
        /// that stem is all that links them, so renaming one means renaming all three together.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingIYMostRecentPoints { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecentPoints_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecentPoints_Divisor { get; set; }

        /// <summary>
        /// The grade and the grade number are both strings. A grade number is therefore not ordered
        /// or compared numerically by this class.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecentGrade { get; set; }

        /// <summary>
        /// This is text even though its name says number, so string comparison would order "10"
        /// before "9".
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecentGradeNo { get; set; }

        /// <summary>
        /// In this most-recent block, the above, below and equal tallies and CountofIYEnrol are
        /// decimal?. The numbered point blocks below hold the same-named tallies as strings and
        /// their enrol counts as int?. Code that copies values between blocks must convert the
        /// types.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingIYMostRecentAboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingIYMostRecentBelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingIYMostRecentEqualEstGradeNo { get; set; }

        /// <summary>
        /// This enrol count is decimal?, whereas CountOfEnrol and the per-point counts are int?.
        /// Assigning between them needs an explicit cast.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? CountofIYEnrol { get; set; }

        /// <summary>
        /// This comparison value is a decimal? with string parts. Its banding is carried separately
        /// as free text in the field after the divisor.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingIYMostRecent_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecent_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecent_vs_RecentTarget_Divisor { get; set; }

        /// <summary>
        /// The banding is free text, and no list of allowed banding values is enforced here.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYMostRecent_vs_RecentTarget_NationalBanding { get; set; }







        /// <summary>
        /// This starts the twelve numbered point blocks, 1 to 12. Each block holds the same twelve
        /// properties in the same order and with the same types, differing only in the digit in
        /// their names. A change meant for every point has to be made twelve times.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint1Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1Points_Divisor { get; set; }

        /// <summary>
        /// The grade and the grade number for this point are both strings, as they are in the
        /// most-recent block.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1GradeNo { get; set; }

        /// <summary>
        /// The point's comparison against the recent target is a decimal?, with its dividend and
        /// divisor stored beside it as strings.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint1_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint1_vs_RecentTarget_Divisor { get; set; }

        /// <summary>
        /// The per-point enrol count is an int?, so a null here is distinct from a count of zero.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint1 { get; set; }

        /// <summary>
        /// The above, below and equal tallies for each numbered point are strings, unlike the
        /// decimal? tallies of the most-recent block. Summing or comparing them needs parsing
        /// first.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint1AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint1BelowEstGradeNo { get; set; }

        /// <summary>
        /// This closes point 1's group of twelve properties. Point 2 follows with the same members.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint1EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 2 repeats point 1's twelve properties exactly. Keep its order and types aligned
        /// with point 1.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint2Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint2_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint2_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint2 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint2AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint2BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint2EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 3 has the same twelve-property shape as point 1.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint3Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint3_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint3_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint3 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint3AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint3BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint3EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 4 has the same shape, with its tallies again stored as strings.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint4Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint4_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint4_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint4 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint4AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint4BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint4EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 5 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint5Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint5_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint5_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint5 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint5AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint5BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint5EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 6 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint6Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint6_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint6_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint6 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint6AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint6BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint6EqualEstGradeNo { get; set; }


        /// <summary>
        /// Point 7 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint7Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint7_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint7_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint7 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint7AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint7BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint7EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 8 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint8Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint8_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint8_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint8 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint8AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint8BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint8EqualEstGradeNo { get; set; }







        /// <summary>
        /// Point 9 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint9Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint9_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint9_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint9 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint9AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint9BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint9EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 10 has the same shape. From here on, the number in each name has two digits.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint10Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint10_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint10_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint10 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint10AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint10BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint10EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 11 has the same shape as the earlier points.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint11Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint11_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint11_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint11 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint11AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint11BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint11EqualEstGradeNo { get; set; }



        /// <summary>
        /// Point 12 is the last numbered block and keeps the same twelve properties.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint12Points { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12Points_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12Points_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12Grade { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12GradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingPoint12_vs_RecentTarget { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12_vs_RecentTarget_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingPoint12_vs_RecentTarget_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofIYEnrolPoint12 { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint12AboveEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint12BelowEstGradeNo { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingIYPoint12EqualEstGradeNo { get; set; }




        /// <summary>
        /// This is an estimated-points triple plus a grade string. Unlike the point blocks, this
        /// block has no grade number and no above, below or equal tallies.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingMostRecentCollegeEstPoints { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingMostRecentCollegeEstPoints_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingMostRecentCollegeEstPoints_Divisor { get; set; }

        /// <summary>
        /// The estimated grade is plain text, and no link to the estimated points above is kept.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingMostRecentCollegeEstGrade { get; set; }




        /// <summary>
        /// Unlike the enrolment-grade version below, whose value is decimal?, this value is a
        /// string. It cannot be compared or averaged numerically without parsing.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingVAScore_vs_MostRecent { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingVAScore_vs_MostRecent_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingVAScore_vs_MostRecent_Divisor { get; set; }

        /// <summary>
        /// This is a decimal? value with string parts and a free-text banding. It has the same
        /// shape as the most-recent versus target group above.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingEnrolmentGradeVAScore_vs_MostRecent { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor { get; set; }

        /// <summary>
        /// This banding is free text, like the other banding field, and is independent of the value
        /// above it.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding { get; set; }

        /// <summary>
        /// This is an enrolment points triple followed by its grade string. The tallies against it
        /// are held as int? further down.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public decimal? GroupingEnrolmentPoints { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentPoints_Dividend { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentPoints_Divisor { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string GroupingEnrolmentGrade { get; set; }

        /// <summary>
        /// These two identifiers are stored as text among the counts. They carry the same read-only
        /// display metadata as the measures around them.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string CA_QualTypeID { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public string QualificationID { get; set; }

        /// <summary>
        /// These hold two counts of enrolments, all and GCSE, as int?. They are the last properties
        /// that carry DataType and Editable metadata.
        /// </summary>
        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofEnrolsWithQOE_All { get; set; }

        [DataTypeAttribute(DataType.Text)]
        [Editable(false)]
        public int? CountofEnrolsWithQOE_GCSE { get; set; }

        /// <summary>
        /// From here on, the properties carry no DataAnnotations attributes. Metadata-driven UI
        /// therefore treats them as editable by default and picks templates from their types alone.
        /// </summary>
        public int? CountofEnrolsWithIYPoints { get; set; }

        /// <summary>
        /// This pairs with the count above: one holds enrolments with IY points and this one those
        /// without. Nothing here checks that the two add up to CountOfEnrol or to any other total.
        /// </summary>
        public int? CountofEnrolsWithMissingIYPoints { get; set; }

        /// <summary>
        /// This is the with and missing pair for enrolment points, typed int? like the IY pair.
        /// Again, no total is enforced.
        /// </summary>
        public int? CountofEnrolsWithEnrolmentPoints { get; set; }

        public int? CountofEnrolsWithMissingEnrolPoints { get; set; }

        /// <summary>
        /// The enrolment-grade tallies for above, below and equal are int?. This is a third typing
        /// of the same trio, after the decimal? most-recent tallies and the string tallies in the
        /// point blocks.
        /// </summary>
        public int? GroupingEnrolmentGradeAboveEstGradeNo { get; set; }

        public int? GroupingEnrolmentGradeBelowEstGradeNo { get; set; }

        public int? GroupingEnrolmentGradeEqualEstGradeNo { get; set; }

        /// <summary>
        /// Both point markers are strings, and no relation between them is enforced or evaluated in
        /// this class.
        /// </summary>
        public string IYMostrecentPointMax { get; set; }

        /// <summary>
        /// The capitalisation differs from the property above (IYMostrecentPointMax versus
        /// IYMostRecentPoint). Each must be written exactly as declared wherever C# code refers to
        /// it.
        /// </summary>
        public string IYMostRecentPoint { get; set; }



        #endregion

    }
}
