/*
 * Records single audit entries in the AuditTrail table and reads paged, filtered, sorted pages
 * back from three SQL Server audit tables. Every read follows one path: clamp the page size, turn
 * the optional date range and column filters into AND-joined WHERE parts plus a parallel parameter
 * list, run COUNT(*) with that WHERE for the total, then run the OFFSET/FETCH select and map each
 * row into an AuditTrailDTO. Column and sort names enter the SQL text only after the identifier
 * pattern accepts them, and filter values always travel as parameters. Each call opens and
 * disposes its own connection built from the inherited connection string, so calls share nothing
 * but the static pattern.
 */
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.Data;
using System.Text;
using System.Data.SqlClient;
using Newtonsoft.Json;
using TC.DAL.DataMGT.DTO;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Linq;
using static TC.DAL.DataMGT.AuditTrailMGR;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// The constructor refuses to build a manager without a connection string, so every method
    /// below can open a connection without checking _ConnectionString first.
    /// </summary>
    public class AuditTrailMGR : BaseMGR
    {
        /// <summary>
        /// Pattern for a bare identifier: a letter or underscore, then letters, digits or
        /// underscores. "AuditBy" and "_x1" match; "1col", "Audit By" and "dbo.AuditTrail" do not,
        /// because digits may not lead and spaces, dots, brackets and quotes are outside the
        /// allowed set.
        /// </summary>
        private static readonly Regex SafeIdentifier = new Regex("^[A-Za-z_][A-Za-z0-9_]*$");

        /// <summary>
        /// A null or empty connection string left by the base constructor fails here, at
        /// construction, rather than at the first query.
        /// </summary>
        public AuditTrailMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams)
            : base(sessionParams)
        {
            if (string.IsNullOrEmpty(_ConnectionString))
                throw new Exception("Missing Connection String");
        }

        /// <summary>
        /// Gate for every name that is pasted into SQL text instead of bound as a parameter. It
        /// checks shape only, not that the column exists, so a well-formed name that is not a
        /// column of the queried table makes the server reject the whole query.
        /// </summary>
        private static bool IsSafeIdentifier(string name)
        {
            return !string.IsNullOrEmpty(name) && SafeIdentifier.IsMatch(name);
        }




        /// <summary>
        /// Inserts one audit row and returns true when the server reports at least one affected
        /// row. A null DTO or a blank user name throws before any connection is opened; database
        /// errors reach the caller unchanged.
        /// </summary>
        public bool InsertAuditTrail(AuditTrailInputDTO auditTrail)
        {
            if (auditTrail == null)
            {
                throw new Exception("auditTrail == null");
            }

            if (String.IsNullOrWhiteSpace(auditTrail.UserName))
            {
                throw new Exception("string.IsNullOrWhiteSpace(auditTrail.UserName)");
            }

            // The lower-cased name is written back into the caller's DTO, so the caller sees the
            // change after the call; the read methods upper-case AuditBy again when returning
            // rows.
            auditTrail.UserName = auditTrail.UserName.ToLower();

            // The audit time is stored as wall-clock time in the zone with the Windows ID "GMT
            // Standard Time", which follows daylight saving, not as UTC. The date-range filters in
            // the read methods compare against these stored local values.
            TimeZoneInfo timezone = TimeZoneInfo.FindSystemTimeZoneById("GMT Standard Time");

            try
            {
                using (SqlConnection _Connection = new SqlConnection(_ConnectionString))
                {
                    _Connection.Open();

                    using (SqlCommand _SqlCommand = new SqlCommand("INSERT INTO AuditTrail\r\n" +
                                                                   "                                       (AuditDate, AuditBy, AuditChange, TableName, RowID, RowDescription, \r\n" +
                                                                   "                                        FieldName, OldValue, NewValue, OldValueDescription, NewValueDescription)\r\n" +
                                                                   "                                   VALUES\r\n" +
                                                                   "                                       (@DateNow, @UserName, @TypeOfChange, @TableName, @RowID, @RowDescription, \r\n" +
                                                                   "                                        @FieldName, @OldValue, @NewValue, @OldValueDescription, @NewValueDescription)", _Connection))
                    {
                        _SqlCommand.Parameters.AddWithValue("@UserName", auditTrail.UserName);
                        // TypeOfChange is stored in its string form, so AuditChange holds text and
                        // the read methods read it back with GetString.
                        _SqlCommand.Parameters.AddWithValue("@TypeOfChange", Convert.ToString(auditTrail.TypeOfChange));
                        _SqlCommand.Parameters.AddWithValue("@TableName", auditTrail.TableName);
                        _SqlCommand.Parameters.AddWithValue("@RowID", auditTrail.RowID);
                        _SqlCommand.Parameters.AddWithValue("@RowDescription", auditTrail.RowDescription);
                        _SqlCommand.Parameters.AddWithValue("@FieldName", auditTrail.FieldName);
                        // Casting to object lets ?? choose DBNull.Value for a null string, so the
                        // column receives SQL NULL; a parameter whose value is plain null is
                        // treated by SqlClient as not supplied and the command fails.
                        _SqlCommand.Parameters.AddWithValue("@OldValue", (object)auditTrail.OldValue ?? DBNull.Value);
                        _SqlCommand.Parameters.AddWithValue("@NewValue", (object)auditTrail.NewValue ?? DBNull.Value);
                        _SqlCommand.Parameters.AddWithValue("@OldValueDescription", (object)auditTrail.OldValueDescription ?? DBNull.Value);
                        _SqlCommand.Parameters.AddWithValue("@NewValueDescription", (object)auditTrail.NewValueDescription ?? DBNull.Value);
                        // The current UTC instant is converted into that zone at insert time; for
                        // example 12:00 UTC during summer time is stored as 13:00, and in winter
                        // as 12:00.
                        _SqlCommand.Parameters.AddWithValue("@DateNow", TimeZoneInfo.ConvertTimeFromUtc(DateTime.UtcNow, timezone));


                        // ExecuteNonQuery returns the affected-row count, so a single successful
                        // insert gives 1 and true.
                        return _SqlCommand.ExecuteNonQuery() > 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // throw; rethrows with the original stack trace; the catch adds no handling of its
                // own.
                throw;
            }
        }





        /// <summary>
        /// Kinds of change an audit row can record; as enum members they take the values 0, 1 and 2
        /// in declared order.
        /// </summary>
        public enum AuditChange
        {
            UPDATE, INSERT, DELETE
        }





        /// <summary>
        /// Returns one page of AuditTrail rows plus the total number of matching rows across all
        /// pages. Filters are combined with AND; a filter whose field fails the identifier check or
        /// whose operator is not recognised is dropped silently rather than reported.
        /// </summary>
        public AuditTrailPageDTO GetGeneralAuditTrailData(int pageNumber, int pageSize, DateTime? startDate, DateTime? endDate, IEnumerable<ColumnFilter> filters, string sortField, bool isAscending)
        {
            // FETCH NEXT needs a row count above zero, so a page size of 0 or -5 becomes 1.
            // pageNumber is not adjusted and must be 1 or more, because a smaller value yields a
            // negative OFFSET, which the server rejects.
            pageSize = Math.Max(1, pageSize);
            var result = new AuditTrailPageDTO { AuditTrailList = new List<AuditTrailDTO>(), Total = 0 };
            var direction = isAscending ? "ASC" : "DESC";
            string orderBy = "";

            // A sort field is used only when it passes the identifier check; a blank or rejected
            // one falls back to newest ID first. OFFSET/FETCH requires an ORDER BY, so the
            // fallback guarantees one, and the direction is always one of two fixed keywords,
            // never caller text.
            if (!string.IsNullOrWhiteSpace(sortField) && IsSafeIdentifier(sortField))
            {
                orderBy = $" order by {sortField} {direction}";
            }
            else
            {
                orderBy = " order by id desc";
            }

            using (var connection = new SqlConnection(_ConnectionString))
            {
                connection.Open();

                // --- build the WHERE clause once ---
                var whereParts = new List<string>();
                var parameters = new List<SqlParameter>();

                // Both bounds are inclusive. Because AuditDate carries a time of day, an endDate
                // at midnight leaves out entries made later on that same day.
                if (startDate.HasValue)
                {
                    whereParts.Add("AuditDate >= @StartDate");
                    parameters.Add(new SqlParameter("@StartDate", SqlDbType.DateTime) { Value = startDate.Value });
                }
                if (endDate.HasValue)
                {
                    whereParts.Add("AuditDate <= @EndDate");
                    parameters.Add(new SqlParameter("@EndDate", SqlDbType.DateTime) { Value = endDate.Value });
                }

                // Now add your dynamic filters
                int f = 0;
                // A null filter list behaves like an empty one, leaving only the date bounds.
                foreach (var f2 in (filters ?? Enumerable.Empty<ColumnFilter>()))
                {
                    // The number is taken before the checks, so a skipped filter still uses one
                    // up: with filters [rejected field, good field] the only parameter is @f1.
                    // Each filter gets its own number, so names never collide.
                    var paramName = string.Format("@f{0}", f++);
                    // Each entry must be non-null because f2.Field is read directly; a field that
                    // fails the identifier check adds neither a clause nor a parameter.
                    if (!IsSafeIdentifier(f2.Field))
                        continue;
                    // Operator is lower-cased without a null check here, so each filter that
                    // reaches this line must carry an operator; an operator matching none of the
                    // cases adds nothing and the filter is ignored.
                    switch (f2.Operator.ToLowerInvariant())
                    {
                        // LIKE operators wrap the value's text in % wildcards: "smith" becomes
                        // "%smith%" for contains, "smith%" for startswith and "%smith" for
                        // endswith. A null value formats as empty text, so contains yields "%%",
                        // which matches every non-null entry.
                        case "contains":
                            whereParts.Add($"{f2.Field} LIKE {paramName}");
                            parameters.Add(new SqlParameter(paramName, string.Format("%{0}%", f2.Value)));
                            break;
                        case "startswith":
                            whereParts.Add($"{f2.Field} LIKE {paramName}");
                            parameters.Add(new SqlParameter(paramName, string.Format("{0}%", f2.Value)));
                            break;
                        case "endswith":
                            whereParts.Add($"{f2.Field} LIKE {paramName}");
                            parameters.Add(new SqlParameter(paramName, string.Format("%{0}", f2.Value)));
                            break;
                        // Comparison operators bind the raw value, sending null as DBNull. Under
                        // SQL's standard NULL handling "= NULL" is true for no row, so an eq
                        // filter with a null value returns an empty page.
                        case "eq":
                            whereParts.Add($"{f2.Field} = {paramName}");
                            parameters.Add(new SqlParameter(paramName, f2.Value ?? DBNull.Value));
                            break;
                        case "neq":
                            whereParts.Add($"{f2.Field} <> {paramName}");
                            parameters.Add(new SqlParameter(paramName, f2.Value ?? DBNull.Value));
                            break;
                        // gte and lte are honoured only in this method; the two structure-audit
                        // methods ignore them.
                        case "gte":
                            whereParts.Add($"{f2.Field} >= {paramName}");
                            parameters.Add(new SqlParameter(paramName, f2.Value ?? DBNull.Value));
                            break;
                        case "lte":
                            whereParts.Add($"{f2.Field} <= {paramName}");
                            parameters.Add(new SqlParameter(paramName, f2.Value ?? DBNull.Value));
                            break;
                    }
                }

                // With no date bounds and no accepted filters the WHERE is empty and every row is
                // counted and paged. Example: a startDate plus one contains filter on AuditBy
                // gives "WHERE AuditDate >= @StartDate AND AuditBy LIKE @f0".
                string whereClause = whereParts.Count > 0
                    ? "WHERE " + string.Join(" AND ", whereParts)
                    : string.Empty;

                // --- get total count ---
                using (var countCmd = new SqlCommand($"SELECT COUNT(*) FROM AuditTrail {whereClause};", connection))
                {
                    // re‑clone parameters to avoid “parameter already added” if you ever reuse this for SELECT
                    var cloned = parameters.Select(p => new SqlParameter(p.ParameterName, p.Value ?? DBNull.Value)).ToArray();
                    // A SqlParameter can belong to only one command's collection at a time, so
                    // each command gets fresh copies built from the shared list. These copies
                    // carry only name and value, so their SQL type is inferred from the value
                    // rather than taken from the declared type.
                    countCmd.Parameters.AddRange(cloned);
                    // COUNT(*) comes back as an int, so the direct cast holds. The count uses the
                    // same WHERE as the page query, so Total reflects all matching rows, not just
                    // the page returned.
                    result.Total = (int)countCmd.ExecuteScalar();
                }

                // --- build paged SELECT ---
                string sql = $@"
            SELECT
                ID, AuditDate, AuditBy, AuditChange, TableName, RowID,
                RowDescription, FieldName, OldValue, NewValue,
                OldValueDescription, NewValueDescription
            FROM AuditTrail
            {whereClause}
            {orderBy}
            OFFSET (@PageNumber - 1) * @PageSize ROWS
            FETCH NEXT @PageSize ROWS ONLY;";

                // Page n skips (n - 1) * pageSize rows: pageNumber 3 with pageSize 20 skips 40
                // rows and returns rows 41 to 60 in the chosen order. A page beyond the last one
                // returns an empty list while Total still holds the full count.
                using (var cmd = new SqlCommand(sql, connection))
                {
                    // The paging parameters are added only to this command, because the count
                    // query has no OFFSET and needs only the filter parameters.
                    cmd.Parameters.AddWithValue("@PageNumber", pageNumber);
                    cmd.Parameters.AddWithValue("@PageSize", pageSize);

                    // clone parameters again
                    var cloned = parameters.Select(p => new SqlParameter(p.ParameterName, p.Value ?? DBNull.Value)).ToArray();
                    cmd.Parameters.AddRange(cloned);

                    using (var rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // AuditBy is upper-cased with the invariant culture. The ID, date and
                            // non-nullable text columns are read directly, and GetString or
                            // GetDateTime throws if such a column holds NULL; the four value
                            // columns map NULL to null.
                            result.AuditTrailList.Add(new AuditTrailDTO
                            {
                                ID = rdr.GetInt32(rdr.GetOrdinal("ID")),
                                AuditDate = rdr.GetDateTime(rdr.GetOrdinal("AuditDate")),
                                AuditBy = rdr.GetString(rdr.GetOrdinal("AuditBy")).ToUpperInvariant(),
                                AuditChange = rdr.GetString(rdr.GetOrdinal("AuditChange")),
                                TableName = rdr.GetString(rdr.GetOrdinal("TableName")),
                                RowID = rdr.GetString(rdr.GetOrdinal("RowID")),
                                RowDescription = rdr.GetString(rdr.GetOrdinal("RowDescription")),
                                FieldName = rdr.GetString(rdr.GetOrdinal("FieldName")),
                                OldValue = rdr.IsDBNull(rdr.GetOrdinal("OldValue"))
                                            ? null
                                            : rdr.GetString(rdr.GetOrdinal("OldValue")),
                                NewValue = rdr.IsDBNull(rdr.GetOrdinal("NewValue"))
                                            ? null
                                            : rdr.GetString(rdr.GetOrdinal("NewValue")),
                                OldValueDescription = rdr.IsDBNull(rdr.GetOrdinal("OldValueDescription"))
                                            ? null
                                            : rdr.GetString(rdr.GetOrdinal("OldValueDescription")),
                                NewValueDescription = rdr.IsDBNull(rdr.GetOrdinal("NewValueDescription"))
                                            ? null
                                            : rdr.GetString(rdr.GetOrdinal("NewValueDescription"))
                            });
                        }
                    }
                }
            }

            // With no matches the caller gets an empty list and Total 0, never a null list.
            return result;
        }


        /// <summary>
        /// Pages OGP_MarkbookStructureAudit with the same count-then-page scheme and date bounds,
        /// but filters are stricter: an entry is skipped when it is null, its field is blank or
        /// fails the identifier check, or its value is null, and only contains, eq, neq, startswith
        /// and endswith are honoured.
        /// </summary>
        public AuditTrailPageDTO GetMarkbookStructureAuditTrailData(
            int pageNumber,
            int pageSize,
            DateTime? startDate,
            DateTime? endDate,
            string sortField,
            bool isAscending,
            IList<ColumnFilter> filters)
        {
            // Keeps the FETCH NEXT count above zero, exactly as in the general query; pageNumber
            // again must be at least 1.
            pageSize = Math.Max(1, pageSize);

            var result = new AuditTrailPageDTO
            {
                AuditTrailList = new List<AuditTrailDTO>(),
                Total = 0
            };

            try
            {
                using (var connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    var whereClauses = new List<string>();
                    var parameters = new List<SqlParameter>();

                    // Base filters for date range
                    if (startDate.HasValue)
                    {
                        whereClauses.Add("AuditDate >= @StartDate");
                        parameters.Add(new SqlParameter("@StartDate", SqlDbType.DateTime) { Value = startDate.Value });
                    }

                    if (endDate.HasValue)
                    {
                        whereClauses.Add("AuditDate <= @EndDate");
                        parameters.Add(new SqlParameter("@EndDate", SqlDbType.DateTime) { Value = endDate.Value });
                    }

                    if (filters != null)
                    {
                        int i = 0;
                        foreach (var filter in filters)
                        {
                            // filter?.Field lets a null entry in the list fall into the skip
                            // instead of throwing, and checking Value for null here means no
                            // parameter is ever bound to DBNull.
                            if (string.IsNullOrWhiteSpace(filter?.Field) || filter.Value == null || !IsSafeIdentifier(filter.Field))
                                continue;

                            // The counter advances only for filters that passed the skip check,
                            // but before the operator switch, so an unsupported operator still
                            // consumes a number; it adds no parameter, so the gap does no harm.
                            var paramName = $"@param{i++}";
                            string clause = "";

                            // Operator?.ToLower() turns a missing operator into a null switch
                            // value, which matches no case and leaves the clause empty.
                            switch (filter.Operator?.ToLower())
                            {
                                case "contains":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    // Every filter value is declared NVarChar, so even an eq
                                    // filter on a non-text column compares against a string
                                    // parameter.
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"%{filter.Value}%" });
                                    break;
                                case "eq":
                                    clause = $"{filter.Field} = {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = filter.Value });
                                    break;
                                case "neq":
                                    clause = $"{filter.Field} <> {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = filter.Value });
                                    break;
                                case "startswith":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"{filter.Value}%" });
                                    break;
                                case "endswith":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"%{filter.Value}" });
                                    break;
                            }

                            // Only operators that built a clause join the WHERE list, so clauses
                            // and parameters stay in step.
                            if (!string.IsNullOrEmpty(clause))
                                whereClauses.Add(clause);
                        }
                    }


                    var whereSql = whereClauses.Count > 0 ? "WHERE " + string.Join(" AND ", whereClauses) : "";
                    var direction = isAscending ? "ASC" : "DESC";
                    // Same rule as the general method: a sort field is used only when it is a
                    // valid identifier, otherwise newest ID first, and OFFSET always has an ORDER
                    // BY.
                    var orderBy = !string.IsNullOrWhiteSpace(sortField) && IsSafeIdentifier(sortField) ? "ORDER BY " + sortField + " " + direction : "ORDER BY ID DESC";



                    // === TOTAL COUNT ===
                    using (var countCommand = new SqlCommand($@"SELECT COUNT(*) FROM OGP_MarkbookStructureAudit {whereSql};", connection))
                    {
                        // Copies keep both name and declared SqlDbType, so NVarChar and DateTime
                        // reach the command as set; fresh copies are needed because a parameter
                        // may sit in only one command's collection.
                        foreach (var p in parameters)
                            countCommand.Parameters.Add(new SqlParameter(p.ParameterName, p.SqlDbType) { Value = p.Value });

                        // Total counts every matching row across all pages, using the same WHERE
                        // as the data query.
                        result.Total = (int)countCommand.ExecuteScalar();
                    }

                    // === PAGINATED DATA ===
                    string dataQuery = $@"
                SELECT ID, AuditDate, AuditBy, AuditChange, TableName, RowID, 
                       CourseName, ElementName, GroupCode,
                       RowDescription, FieldName, OldValueDescription, NewValueDescription
                FROM OGP_MarkbookStructureAudit
                {whereSql}
                {orderBy}
                OFFSET (@PageNumber - 1) * @PageSize ROWS
                FETCH NEXT @PageSize ROWS ONLY;
            ";

                    using (var command = new SqlCommand(dataQuery, connection))
                    {
                        // Page arguments are declared Int; pageNumber 2 with pageSize 10 skips 10
                        // rows and returns rows 11 to 20.
                        command.Parameters.Add(new SqlParameter("@PageNumber", SqlDbType.Int) { Value = pageNumber });
                        command.Parameters.Add(new SqlParameter("@PageSize", SqlDbType.Int) { Value = pageSize });

                        foreach (var p in parameters)
                            command.Parameters.Add(new SqlParameter(p.ParameterName, p.SqlDbType) { Value = p.Value });

                        using (var reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {

                                // Unlike the general method, nullable text columns map to ""
                                // rather than null here, and OldValue and NewValue are not
                                // selected, so they are always "". AuditBy is upper-cased with the
                                // current culture.
                                var auditItem = new AuditTrailDTO
                                {
                                    ID = reader.GetInt32(reader.GetOrdinal("ID")),
                                    AuditDate = reader.GetDateTime(reader.GetOrdinal("AuditDate")),
                                    AuditBy = reader.GetString(reader.GetOrdinal("AuditBy"))?.ToUpper() ?? "NOT FOUND",
                                    AuditChange = reader.GetString(reader.GetOrdinal("AuditChange")),
                                    TableName = reader.GetString(reader.GetOrdinal("TableName")),
                                    RowID = reader.GetString(reader.GetOrdinal("RowID")),
                                    RowDescription = reader.GetString(reader.GetOrdinal("RowDescription")),
                                    FieldName = reader.IsDBNull(reader.GetOrdinal("FieldName")) ? "" : reader.GetString(reader.GetOrdinal("FieldName")),
                                    CourseName = reader.IsDBNull(reader.GetOrdinal("CourseName")) ? "" : reader.GetString(reader.GetOrdinal("CourseName")),
                                    GroupCode = reader.IsDBNull(reader.GetOrdinal("GroupCode")) ? "" : reader.GetString(reader.GetOrdinal("GroupCode")),
                                    ElementName = reader.IsDBNull(reader.GetOrdinal("ElementName")) ? "" : reader.GetString(reader.GetOrdinal("ElementName")),
                                    OldValue = "",
                                    NewValue = "",
                                    OldValueDescription = reader.IsDBNull(reader.GetOrdinal("OldValueDescription")) ? "" : reader.GetString(reader.GetOrdinal("OldValueDescription")),
                                    NewValueDescription = reader.IsDBNull(reader.GetOrdinal("NewValueDescription")) ? "" : reader.GetString(reader.GetOrdinal("NewValueDescription"))
                                };
                                result.AuditTrailList.Add(auditItem);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // throw; passes the exception on with its original stack trace.
                throw;
            }

            return result;
        }




        /// <summary>
        /// Pages ILP_StructureAudit with the same date, filter and sort rules as the markbook
        /// method, selecting only the seven columns this table is read for.
        /// </summary>
        public AuditTrailPageDTO GetILPStructureAuditTrailData(
            int pageNumber,
            int pageSize,
            DateTime? startDate,
            DateTime? endDate,
            string sortField,
            bool isAscending,
            IList<ColumnFilter> filters)
        {
            // Same clamp: a page size below 1 becomes 1 so FETCH NEXT stays valid.
            pageSize = Math.Max(1, pageSize);

            var result = new AuditTrailPageDTO
            {
                AuditTrailList = new List<AuditTrailDTO>(),
                Total = 0
            };

            try
            {
                using (var connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    var whereClauses = new List<string>();
                    var parameters = new List<SqlParameter>();

                    // Base filters for date range
                    if (startDate.HasValue)
                    {
                        whereClauses.Add("AuditDate >= @StartDate");
                        parameters.Add(new SqlParameter("@StartDate", SqlDbType.DateTime) { Value = startDate.Value });
                    }

                    if (endDate.HasValue)
                    {
                        whereClauses.Add("AuditDate <= @EndDate");
                        parameters.Add(new SqlParameter("@EndDate", SqlDbType.DateTime) { Value = endDate.Value });
                    }

                    if (filters != null)
                    {
                        int i = 0;
                        foreach (var filter in filters)
                        {
                            // Null entries, blank or rejected fields and null values are skipped,
                            // as in the markbook method.
                            if (string.IsNullOrWhiteSpace(filter?.Field) || filter.Value == null || !IsSafeIdentifier(filter.Field))
                                continue;

                            // Parameter numbers follow accepted filters only, so the first
                            // accepted filter is always @param0.
                            var paramName = $"@param{i++}";
                            string clause = "";

                            switch (filter.Operator?.ToLower())
                            {
                                case "contains":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"%{filter.Value}%" });
                                    break;
                                case "eq":
                                    clause = $"{filter.Field} = {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = filter.Value });
                                    break;
                                case "neq":
                                    clause = $"{filter.Field} <> {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = filter.Value });
                                    break;
                                case "startswith":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"{filter.Value}%" });
                                    break;
                                case "endswith":
                                    clause = $"{filter.Field} LIKE {paramName}";
                                    parameters.Add(new SqlParameter(paramName, SqlDbType.NVarChar) { Value = $"%{filter.Value}" });
                                    break;
                            }

                            if (!string.IsNullOrEmpty(clause))
                                whereClauses.Add(clause);
                        }
                    }


                    var whereSql = whereClauses.Count > 0 ? "WHERE " + string.Join(" AND ", whereClauses) : "";
                    var direction = isAscending ? "ASC" : "DESC";
                    // A rejected or blank sort field falls back to ID descending, keeping the
                    // ORDER BY that OFFSET requires.
                    var orderBy = !string.IsNullOrWhiteSpace(sortField) && IsSafeIdentifier(sortField) ? "ORDER BY " + sortField + " " + direction : "ORDER BY ID DESC";



                    // === TOTAL COUNT ===
                    using (var countCommand = new SqlCommand($@"SELECT COUNT(*) FROM ILP_StructureAudit {whereSql};", connection))
                    {
                        // Each command receives its own copies of the parameters, keeping their
                        // declared types.
                        foreach (var p in parameters)
                            countCommand.Parameters.Add(new SqlParameter(p.ParameterName, p.SqlDbType) { Value = p.Value });

                        result.Total = (int)countCommand.ExecuteScalar();
                    }

                    // === PAGINATED DATA ===
                    string dataQuery = $@"
                SELECT ID, AuditDate, AuditBy, AuditChange, TableName, RowID, RowDescription
                FROM ILP_StructureAudit
                {whereSql}
                {orderBy}
                OFFSET (@PageNumber - 1) * @PageSize ROWS
                FETCH NEXT @PageSize ROWS ONLY;
            ";

                    // The data query repeats the count query's WHERE, so the page is a slice of
                    // the rows counted in Total.
                    using (var command = new SqlCommand(dataQuery, connection))
                    {
                        command.Parameters.Add(new SqlParameter("@PageNumber", SqlDbType.Int) { Value = pageNumber });
                        command.Parameters.Add(new SqlParameter("@PageSize", SqlDbType.Int) { Value = pageSize });

                        foreach (var p in parameters)
                            command.Parameters.Add(new SqlParameter(p.ParameterName, p.SqlDbType) { Value = p.Value });

                        using (var reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {

                                // Only the seven selected columns are filled; every other member
                                // of AuditTrailDTO keeps its default value.
                                var auditItem = new AuditTrailDTO
                                {
                                    ID = reader.GetInt32(reader.GetOrdinal("ID")),
                                    AuditDate = reader.GetDateTime(reader.GetOrdinal("AuditDate")),
                                    AuditBy = reader.GetString(reader.GetOrdinal("AuditBy"))?.ToUpper() ?? "NOT FOUND",
                                    AuditChange = reader.GetString(reader.GetOrdinal("AuditChange")),
                                    TableName = reader.GetString(reader.GetOrdinal("TableName")),
                                    RowID = reader.GetString(reader.GetOrdinal("RowID")),
                                    RowDescription = reader.GetString(reader.GetOrdinal("RowDescription"))
                                };
                                result.AuditTrailList.Add(auditItem);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }

            // An empty match returns an empty list with Total 0.
            return result;
        }
    }
}
