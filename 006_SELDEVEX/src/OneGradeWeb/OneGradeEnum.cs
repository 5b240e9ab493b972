/*
 * Holds enumerations for the grading code: the core, maths and English split, the grade types, how
 * a staff grouping was associated, and graph column colours.
 */
using System.Web;
using SELDEVEX;

namespace OneGradeEnum
{
        public enum CoreEngMat
        {
            Core,
            Maths,
            English
        }

        public enum GradeType
        {
            L3VA,
            CA,
            PassOnly,
            OfqualGraded,
            NoGrade,
            Maths,
            English,
            QUAL
        }

        public enum StaffGroupingAssociation
        {
            Imported,
            Manual,
            None
        }

        public enum GraphColumnColour
        {
            /// <summary>
            /// The values start at 1, so default(GraphColumnColour), which is 0, matches no named
            /// colour.
            /// </summary>
            blue = 1,
            green = 2,
            gold = 3,
            orange = 4,
            red = 5,
            gray = 6,
            pink = 7,
            brown = 8
        }

}
