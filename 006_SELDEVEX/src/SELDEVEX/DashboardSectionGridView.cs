/*
 * Defines a single row shape that can hold the result of any dashboard query, whatever its column
 * layout. A row has a key plus a fixed set of numbered slots for each data type. Every slot that
 * is not a string is nullable, so both a database NULL and an unused slot read as null, not as a
 * default such as 0 or false.
 */
using System;

namespace SELDEVEX
{
    /// <summary>
    /// Row of a dashboard section grid. DashboardSectionGrid maps each result column onto the next
    /// free numbered property of the column's type (String1, Int1, ...), so a section query can
    /// have up to 20 text columns and 10 of each other type.
    /// </summary>
    public class DashboardSectionGridView : baseView
    {
        /// <summary>
        /// Identifies the row, apart from whichever typed slots a query fills.
        /// </summary>
        public int PrimaryKey { get; set; }

        /// <summary>
        /// There are twenty text slots, twice as many as for any other type. For example, a query
        /// that returns three text columns and one integer column fills String1 to String3 and
        /// Int1, and every other slot stays null.
        /// </summary>
        public string String1 { get; set; } public string String2 { get; set; } public string String3 { get; set; } public string String4 { get; set; } public string String5 { get; set; }
        public string String6 { get; set; } public string String7 { get; set; } public string String8 { get; set; } public string String9 { get; set; } public string String10 { get; set; }
        public string String11 { get; set; } public string String12 { get; set; } public string String13 { get; set; } public string String14 { get; set; } public string String15 { get; set; }
        public string String16 { get; set; } public string String17 { get; set; } public string String18 { get; set; } public string String19 { get; set; } public string String20 { get; set; }

        /// <summary>
        /// These are nullable so that a NULL result and an unused slot both read as null; a plain
        /// int would show 0.
        /// </summary>
        public int? Int1 { get; set; } public int? Int2 { get; set; } public int? Int3 { get; set; } public int? Int4 { get; set; } public int? Int5 { get; set; }
        public int? Int6 { get; set; } public int? Int7 { get; set; } public int? Int8 { get; set; } public int? Int9 { get; set; } public int? Int10 { get; set; }

        /// <summary>
        /// Decimal and floating-point values have separate slot sets, so a decimal column never
        /// takes a Double slot.
        /// </summary>
        public decimal? Decimal1 { get; set; } public decimal? Decimal2 { get; set; } public decimal? Decimal3 { get; set; } public decimal? Decimal4 { get; set; } public decimal? Decimal5 { get; set; }
        public decimal? Decimal6 { get; set; } public decimal? Decimal7 { get; set; } public decimal? Decimal8 { get; set; } public decimal? Decimal9 { get; set; } public decimal? Decimal10 { get; set; }

        public double? Double1 { get; set; } public double? Double2 { get; set; } public double? Double3 { get; set; } public double? Double4 { get; set; } public double? Double5 { get; set; }
        public double? Double6 { get; set; } public double? Double7 { get; set; } public double? Double8 { get; set; } public double? Double9 { get; set; } public double? Double10 { get; set; }

        /// <summary>
        /// A NULL bit value stays null here instead of reading as false.
        /// </summary>
        public bool? Boolean1 { get; set; } public bool? Boolean2 { get; set; } public bool? Boolean3 { get; set; } public bool? Boolean4 { get; set; } public bool? Boolean5 { get; set; }
        public bool? Boolean6 { get; set; } public bool? Boolean7 { get; set; } public bool? Boolean8 { get; set; } public bool? Boolean9 { get; set; } public bool? Boolean10 { get; set; }

        /// <summary>
        /// There are only ten date-time slots, so an eleventh date-time column in a query has
        /// nowhere to go.
        /// </summary>
        public DateTime? DateTime1 { get; set; } public DateTime? DateTime2 { get; set; } public DateTime? DateTime3 { get; set; } public DateTime? DateTime4 { get; set; } public DateTime? DateTime5 { get; set; }
        public DateTime? DateTime6 { get; set; } public DateTime? DateTime7 { get; set; } public DateTime? DateTime8 { get; set; } public DateTime? DateTime9 { get; set; } public DateTime? DateTime10 { get; set; }

        /// <summary>
        /// ADO.NET returns SQL time values as TimeSpan, so time-of-day columns land in these slots.
        /// </summary>
        public TimeSpan? TimeSpan1 { get; set; } public TimeSpan? TimeSpan2 { get; set; } public TimeSpan? TimeSpan3 { get; set; } public TimeSpan? TimeSpan4 { get; set; } public TimeSpan? TimeSpan5 { get; set; }
        public TimeSpan? TimeSpan6 { get; set; } public TimeSpan? TimeSpan7 { get; set; } public TimeSpan? TimeSpan8 { get; set; } public TimeSpan? TimeSpan9 { get; set; } public TimeSpan? TimeSpan10 { get; set; }
    }
}
