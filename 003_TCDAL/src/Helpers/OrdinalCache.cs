using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.Helpers
{
    /// <summary>
    /// Column name → ordinal, case-insensitive. Does not assume result set column order.
    /// </summary>
    public static class OrdinalCache
    {
        /// <summary>
        /// Builds a per-read map from the reader (e.g. after a new <see cref="SqlDataReader"/> or proc execution).
        /// </summary>
        public static Dictionary<string, int> GetColumnOrdinals(SqlDataReader reader)
        {
            // Case-insensitive, so "StudentRef" and "studentref" resolve to the same ordinal.
            var map = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < reader.FieldCount; i++)
            {
                // When a name repeats, the last ordinal wins.
                map[reader.GetName(i)] = i;
            }
            return map;
        }
    }
}
