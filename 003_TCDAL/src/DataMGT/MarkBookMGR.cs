/*
 * Reads and writes markbook data in SQL Server through ADO.NET: group element trees, field
 * visibility, course-level dynamic criteria settings, student grades, progress, colours, a paged
 * audit trail and the lock flag on a group. Most reading methods open their own connection, run a
 * stored procedure or a text query, and map each row into one of the nested DTO classes.
 * SaveMarkbookData first reads each item's old value, then opens one transaction in which it calls
 * WriteMarkBookEntry for every item, each write followed by SaveMarkbookAudit, and finally
 * DynamicGradeChangesEval, which asks GetDynamicGradeResultsAsync for parent-level grade and tick
 * changes and writes those as well. A resultDictionary keyed by element, enrolment and field type
 * carries old values and new-row flags from the checking pass to the audit writes. Resubmit and
 * SetIsMarkbookLockedAsync also pair their updates with audit rows inside their own transactions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using TC.DAL.DTO;
using TC.DAL.DTO.Markbook;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Data manager for markbook reads and saves. Every query runs against _ConnectionString, which
    /// this class uses but does not declare. Several helpers take an open connection and
    /// transaction from the caller instead of opening their own, so that their writes commit or
    /// roll back with the caller's work.
    /// </summary>
    public class MarkBookMGR : BaseMGR
    {
        /// <summary>
        /// Hands the session parameters to the base constructor unchanged; this class keeps no
        /// state of its own between calls.
        /// </summary>
        public MarkBookMGR(SessionParams sessionParams) : base(sessionParams) { }

        /// <summary>
        /// Runs the tree procedure for one group and maps every returned row, in the order the
        /// procedure gives them, into a MarkBookTree. getRelatedGroups is passed straight to the
        /// procedure, and each row's IsRelatedGroup flag tells whether that element came from a
        /// related group rather than from groupID itself.
        /// </summary>
        public async Task<List<MarkBookTree>> GetMarkbookTree(int groupID, bool getRelatedGroups)
        {
            var elements = new List<MarkBookTree>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand("sp_WebPlus_MarkBook_GetMarkbookTree", connection))
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    command.Parameters.AddWithValue("@GroupID", groupID);
                    command.Parameters.AddWithValue("@GetRelatedGroups", getRelatedGroups);

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        // Column ordinals are looked up once per reader and then reused for every
                        // row. A required column that the procedure does not return makes the
                        // dictionary indexer throw KeyNotFoundException on the first row.
                        var ordinals = Helpers.OrdinalCache.GetColumnOrdinals(reader);

                        while (await reader.ReadAsync())
                        {
                            // Several properties are read from differently named columns:
                            // OutOfPoints goes to Points, OGP_GroupID to GroupIDFK and
                            // RelatedAcadYr to RelatedGroupAcadYr. GroupCode and GroupTitle are
                            // the only optional columns: the ContainsKey test makes them null when
                            // the result set lacks them. AutoCompleteStatus becomes an empty
                            // string, not null, when the column is NULL.
                            var p = new MarkBookTree
                            {
                                ElementID = reader.GetInt32(ordinals["ElementID"]),
                                ElementCode = reader.IsDBNull(ordinals["ElementCode"]) ? null : reader.GetString(ordinals["ElementCode"]),
                                ElementTypeID = reader.GetInt32(ordinals["ElementTypeID"]),
                                ElementDescription = reader.IsDBNull(ordinals["ElementDescription"]) ? null : reader.GetString(ordinals["ElementDescription"]),
                                ParentElementID = reader.IsDBNull(ordinals["ParentElementID"]) ? (int?)null : reader.GetInt32(ordinals["ParentElementID"]),
                                ChildCriteriaCodes = reader.IsDBNull(ordinals["ChildCriteriaCodes"]) ? null : reader.GetString(ordinals["ChildCriteriaCodes"]),
                                ChildCriteriaIDs = reader.IsDBNull(ordinals["ChildCriteriaIDs"]) ? null : reader.GetString(ordinals["ChildCriteriaIDs"]),
                                ChildCriteriaJSON = reader.IsDBNull(ordinals["ChildCriteriaJSON"]) ? null : reader.GetString(ordinals["ChildCriteriaJSON"]),
                                IsRelatedGroup = reader.GetBoolean(ordinals["IsRelatedGroup"]),
                                OrderBy = reader.GetInt32(ordinals["OrderBy"]),
                                Points = reader.IsDBNull(ordinals["OutOfPoints"]) ? (decimal?)null : reader.GetDecimal(ordinals["OutOfPoints"]),
                                ElementSize = reader.GetDecimal(ordinals["ElementSize"]),
                                GroupIDFK = reader.GetInt32(ordinals["OGP_GroupID"]),
                                GroupCode = ordinals.ContainsKey("GroupCode") && !reader.IsDBNull(ordinals["GroupCode"]) ? reader.GetString(ordinals["GroupCode"]) : null,
                                GroupTitle = ordinals.ContainsKey("GroupTitle") && !reader.IsDBNull(ordinals["GroupTitle"]) ? reader.GetString(ordinals["GroupTitle"]) : null,
                                ElementLevelName = reader.IsDBNull(ordinals["ElementLevelName"]) ? null : reader.GetString(ordinals["ElementLevelName"]),
                                RelatedGroupAcadYr = reader.IsDBNull(ordinals["RelatedAcadYr"]) ? null : reader.GetString(ordinals["RelatedAcadYr"]),
                                AutoCompleteStatus = reader.IsDBNull(ordinals["AutoCompleteStatus"]) ? "" : reader.GetString(ordinals["AutoCompleteStatus"])
                            };

                            // Add the element to the list
                            elements.Add(p);
                        }
                    }
                }
            }

            // With no rows the list comes back empty, never null.
            return elements;
        }

        /// <summary>
        /// Returns the CourseID of one group. The result is null both when no group has that ID and
        /// when the group's CourseID is NULL, so callers cannot tell those two cases apart.
        /// </summary>
        public async Task<int?> GetCourseIdAsync(int groupId)
        {
            using (var connection = new SqlConnection(_ConnectionString))
            using (var command = new SqlCommand(@"SELECT CourseID
                                  FROM OGP_Group
                                 WHERE ID = @GroupID;", connection))
            {
                command.CommandType = System.Data.CommandType.Text;
                command.Parameters.AddWithValue("@GroupID", groupId);

                await connection.OpenAsync();
                // ExecuteScalarAsync yields null when the query returns no row and DBNull.Value
                // when the column holds NULL, which is why the next line tests for both.
                var result = await command.ExecuteScalarAsync();

                // Convert.ToInt32 accepts whatever integer type the column returns; for example a
                // boxed 42 becomes 42.
                return result == null || result is DBNull
                    ? (int?)null
                    : Convert.ToInt32(result);
            }
        }

        /// <summary>
        /// Reads the group's lock flag. Unlike GetCourseIdAsync, a missing group or a NULL flag
        /// throws InvalidOperationException rather than returning a default value.
        /// </summary>
        public async Task<bool> GetIsMarkbookLockedAsync(int groupId)
        {
            using (var connection = new SqlConnection(_ConnectionString))
            using (var command = new SqlCommand(@"SELECT IsMarkbookLocked
                                  FROM OGP_Group
                                 WHERE ID = @GroupID;", connection))
            {
                command.CommandType = System.Data.CommandType.Text;
                command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId;

                await connection.OpenAsync();
                var result = await command.ExecuteScalarAsync();

                // Both outcomes mean the flag could not be read, so both raise the same not-found
                // error that names the group ID.
                if (result == null || result is DBNull)
                    throw new InvalidOperationException($"GroupID ({groupId}) was not found.");

                return Convert.ToBoolean(result);
            }
        }

        /// <summary>
        /// Sets a group's lock flag and writes one structure-audit row, all inside one transaction.
        /// It returns true whether the flag changed or was already at the requested value; every
        /// failure path rolls back and rethrows, so it never returns false.
        /// </summary>
        public async Task<bool> SetIsMarkbookLockedAsync(int groupId, bool isLocked, string userName)
        {
            // The user name is written into the audit row, so a null, empty or whitespace-only
            // name is rejected before any connection is opened.
            if (string.IsNullOrWhiteSpace(userName))
                throw new ArgumentException(nameof(userName));

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                // The read, the update and the audit insert share this transaction, so the flag
                // never changes without its audit row and vice versa.
                using (var transaction = connection.BeginTransaction())
                {
                    try
                    {
                        bool currentLockState;

                        // UPDLOCK with HOLDLOCK keeps an update lock on the group row until the
                        // transaction ends. A second caller changing the same group waits here and
                        // then reads the state left by the first, so two callers cannot both see
                        // the old value and both write an audit row for the same change.
                        using (var command = new SqlCommand(@"SELECT IsMarkbookLocked
                                                      FROM OGP_Group WITH (UPDLOCK, HOLDLOCK)
                                                     WHERE ID = @GroupID;", connection, transaction))
                        {
                            command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId;

                            var currentLockStateObject = await command.ExecuteScalarAsync();

                            if (currentLockStateObject == null || currentLockStateObject is DBNull)
                                throw new InvalidOperationException($"GroupID ({groupId}) was not found.");

                            // The state read under the lock is kept so the audit row can record it
                            // as the old value.
                            currentLockState = Convert.ToBoolean(currentLockStateObject);
                        }

                        // no change required
                        if (currentLockState == isLocked)
                        {
                            // Committing here ends the transaction and frees the row lock; no
                            // update and no audit row are written when the state already matches.
                            transaction.Commit();
                            return true;
                        }

                        using (var command = new SqlCommand(@"UPDATE OGP_Group
                                                     SET IsMarkbookLocked = @IsMarkbookLocked
                                                   WHERE ID = @GroupID;", connection, transaction))
                        {
                            command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId;
                            command.Parameters.Add("@IsMarkbookLocked", System.Data.SqlDbType.Bit).Value = isLocked;

                            // The update filters on the group's ID, so a count other than exactly
                            // one aborts and rolls back the change.
                            var rowsAffected = await command.ExecuteNonQueryAsync();

                            if (rowsAffected != 1)
                                throw new InvalidOperationException("The markbook lock could not be updated.");
                        }

                        // INSERT ... SELECT reads the group code from the group row itself, so the
                        // insert produces one row only while that group exists; the row-count
                        // check below relies on this.
                        using (var command = new SqlCommand(@"
                            INSERT INTO OGP_MarkbookStructureAudit (
                                AuditDate,
                                AuditBy,
                                AuditChange,
                                TableName,
                                RowID,
                                RowDescription,
                                CourseName,
                                ElementName,
                                GroupCode,
                                FieldName,
                                OldValueDescription,
                                NewValueDescription
                            )
                            SELECT
                                GETDATE(),
                                @UserName,
                                'UPDATE',
                                'OGP_Group',
                                CONVERT(VARCHAR(100), g.ID),
                                'Updated markbook lock for GroupID=' + CONVERT(VARCHAR(20), g.ID),
                                NULL,
                                NULL,
                                g.OGP_GroupCode,
                                'IsMarkbookLocked',
                                @OldValue,
                                @NewValue
                            FROM OGP_Group g
                            WHERE g.ID = @GroupID;", connection, transaction))
                        {
                            command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId;
                            // The user name is stored in lower case, so for example an input of
                            // "JSmith" is recorded as "jsmith".
                            command.Parameters.Add("@UserName", System.Data.SqlDbType.VarChar, 50).Value = userName.ToLowerInvariant();
                            // The audit stores words, not bits: changing from locked to unlocked
                            // records "Locked" as the old value and "Unlocked" as the new one.
                            command.Parameters.Add("@OldValue", System.Data.SqlDbType.VarChar, 5000).Value = currentLockState ? "Locked" : "Unlocked";
                            command.Parameters.Add("@NewValue", System.Data.SqlDbType.VarChar, 5000).Value = isLocked ? "Locked" : "Unlocked";

                            var rowsAffected = await command.ExecuteNonQueryAsync();

                            if (rowsAffected != 1)
                                throw new InvalidOperationException("The markbook lock audit could not be written.");
                        }

                        transaction.Commit();
                        return true;
                    }
                    catch
                    {
                        // Every failure inside the try, including the not-found and row-count
                        // errors thrown above, is rolled back here, and the bare throw passes the
                        // original exception to the caller unchanged.
                        transaction.Rollback();
                        throw;
                    }
                }
            }
        }
        /// <summary>
        /// Reads a whole binary column in two passes: first asks for its length, then copies that
        /// many bytes into a buffer of exactly that size. It returns null for a NULL value.
        /// </summary>
        private byte[] GetElementImage(SqlDataReader reader, string columnName)
        {
            var ordinal = reader.GetOrdinal(columnName);

            if (reader.IsDBNull(ordinal))
                return null;

            // Get length first
            var length = reader.GetBytes(ordinal, 0, null, 0, 0);

            var buffer = new byte[length];
            // The second call copies the whole value from offset 0, and the cast to int limits the
            // read to values that fit in an int-sized array.
            reader.GetBytes(ordinal, 0, buffer, 0, (int)length);

            return buffer;
        }

        /// <summary>
        /// Returns one entry per pair of markbook field and element type whose link row has IsUsed
        /// set. Each entry carries the system and override names and abbreviations, the field's
        /// category and whether that field is visible by default for that element type.
        /// </summary>
        public async Task<List<MarkbookVisibleFields1>> GetMarkbookVisible1()
        {
            var elements = new List<MarkbookVisibleFields1>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand(@"
                                     SELECT 
                                         mf.ID AS MarkbookFieldID,
                                         mf.SystemName,
                                         mf.OverrideName,
                                         mf.SystemAbbvn,
                                         mf.OverrideAbbvn,
                                         mf.OrderBy,
					                     mf.OGP_MarkbookField_CategoryID as CategoryID,
					                     mfc.Category,
                                         etmf.ID AS ElementType_MarkbookField_ID,
                                         etmf.OGP_MarkbookFieldID,
                                         etmf.OGP_ElementTypeID,
                                         etmf.IsUsed,
                                         etmf.IsVisibleByDefault
                                     FROM [OGP_MarkbookField] mf
                                     INNER JOIN [OGP_ElementType_MarkbookField] etmf ON mf.ID = etmf.OGP_MarkbookFieldID 
				                     LEFT JOIN OGP_MarkbookField_Category mfc ON mfc.ID = mf.OGP_MarkbookField_CategoryID
                                     WHERE IsUsed = 1
                                    ", connection))
                {
                    // Ordinals are looked up by name for every column on every row; this method
                    // does not use the ordinal cache that the tree and grade readers use.
                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // The category comes through a LEFT JOIN, so a field without a
                            // category still appears, with Category null and CategoryID 0.
                            var p = new MarkbookVisibleFields1
                            {
                                ID = reader.GetInt32(reader.GetOrdinal("MarkbookFieldID")),
                                ElementTypeId = reader.GetInt32(reader.GetOrdinal("OGP_ElementTypeID")),
                                FieldName = reader.GetString(reader.GetOrdinal("SystemName")),
                                OverrideName = reader.IsDBNull(reader.GetOrdinal("OverrideName")) ? null : reader.GetString(reader.GetOrdinal("OverrideName")),
                                SystemAbbreviation = reader.IsDBNull(reader.GetOrdinal("SystemAbbvn")) ? null : reader.GetString(reader.GetOrdinal("SystemAbbvn")),
                                OverrideAbbreviation = reader.IsDBNull(reader.GetOrdinal("OverrideAbbvn")) ? null : reader.GetString(reader.GetOrdinal("OverrideAbbvn")),
                                Orderby = reader.GetInt32(reader.GetOrdinal("OrderBy")),
                                Visible = reader.GetBoolean(reader.GetOrdinal("IsVisibleByDefault")),
                                Category = reader.IsDBNull(reader.GetOrdinal("Category")) ? null : reader.GetString(reader.GetOrdinal("Category")),
                                CategoryID = reader.IsDBNull(reader.GetOrdinal("CategoryID")) ? 0 : reader.GetInt32(reader.GetOrdinal("CategoryID"))
                            };

                            // Add the element to the list
                            elements.Add(p);
                        }
                    }
                }
            }
            // With no rows in use the list comes back empty.
            return elements;
        }

        /// <summary>
        /// Builds a course's dynamic criteria from its course option rows: option 0 picks the
        /// auto-complete grade scale, and options 1 to 6 switch grade or checkbox validation on for
        /// units, assessments or both. It ends with a few rules that depend only on how many rows
        /// were read.
        /// </summary>
        public async Task<DynamicCriteria> GetDynamicCriteriaSettings(int courseID)
        {
            var rowCount = 0;
            // The starting state has every validation off and no auto-complete; each row can only
            // turn settings on or replace the auto-complete choice.
            var dc = new DynamicCriteria()
            {
                CourseID = courseID,
                Assessment = new DynamicValidationGroup(),
                Unit = new DynamicValidationGroup(),
                AutoCompleteType = DynamicCriteria.AutoCompleteTypes.None,
                AutoCompleteCriteria = ""
            };

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand(@"
                                    SELECT  OGP_MarkbookCourseOption.MarkbookOptionID,       
                                            OGP_MarkbookCourseOption.MarkbookOptionDetailID, 
                                            OGP_MarkbookOptionDetail.Description
                                    FROM 
                                            OGP_MarkbookCourseOption 
                                    INNER JOIN
                                            OGP_MarkbookOptionDetail ON OGP_MarkbookCourseOption.MarkbookOptionDetailID = OGP_MarkbookOptionDetail.ID
                                    WHERE 
                                            OGP_MarkbookCourseOption.CourseID = @CourseID
                                    ORDER BY 
                                            MarkbookOptionID ", connection))
                {
                    // Add parameter to avoid SQL injection
                    command.Parameters.AddWithValue("@CourseID", courseID);

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // The count includes the option-0 row, and the checks after the loop
                            // rely on that.
                            rowCount += 1;
                            var markbookOptionID = reader.GetInt32(reader.GetOrdinal("MarkbookOptionID"));
                            var markbookOptionDetailID = reader.GetInt32(reader.GetOrdinal("MarkbookOptionDetailID"));
                            var markbookOptionDescription = reader.GetString(reader.GetOrdinal("Description"));


                            // Option 0 holds the auto-complete scale. Its description is matched
                            // case-insensitively by substring, not by ID.
                            if (markbookOptionID == 0)
                            {
                                // this one is the auto complete setting using different logic
                                var isPMD = markbookOptionDescription.ToUpper().Contains("PMD");
                                // The tests run in order: PMD first, then A*, then PASS. For
                                // example a description "PMD or Pass" selects PMD, and a
                                // description containing none of the three sets None with an empty
                                // criteria string.
                                var isAtoD = markbookOptionDescription.ToUpper().Contains("A*");
                                var isPASS = markbookOptionDescription.ToUpper().Contains("PASS");

                                if (isPMD)
                                {
                                    dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.PMD;
                                    // The criteria string lists the allowed grades, comma
                                    // separated, in the order P, M, D.
                                    dc.AutoCompleteCriteria = "P,M,D";
                                }
                                else if (isAtoD)
                                {
                                    dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.AtoD;
                                    // The A*-to-D scale lists five grades, with A* first.
                                    dc.AutoCompleteCriteria = "A*,A,B,C,D";
                                }
                                else if (isPASS)
                                {
                                    dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.PassOnly;
                                    // The pass-only scale uses a single "*" as its criteria
                                    // string.
                                    dc.AutoCompleteCriteria = "*";
                                }
                                else
                                {
                                    dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.None;
                                    dc.AutoCompleteCriteria = "";
                                }
                            }
                            else
                            {
                                // The description decides which levels an option applies to: 1
                                // means unit, 2 means assessment, 3 means both, and 0 means
                                // neither word was found.
                                var shared = 0; // not shared - i.e. belongs to just a unit OR just an assessment
                                var isUnit = markbookOptionDescription.ToUpper().Contains("UNIT");
                                var isAssessment = markbookOptionDescription.ToUpper().Contains("ASSESSMENT");
                                // For example, "Validate unit and assessment grades" contains both
                                // words and gives 3; "Assessment grade" gives 2.
                                if (isUnit && isAssessment)
                                {
                                    shared = 3; // both mean unit AND assessment
                                }
                                else if (isUnit)
                                {
                                    shared = 1; // just unit
                                }
                                else if (isAssessment)
                                {
                                    shared = 2; // just assessment
                                }

                                // Option IDs 1, 3 and 5 are grade options and 2, 4 and 6 are
                                // checkbox options. Any other nonzero ID throws, which aborts the
                                // whole read.
                                switch (markbookOptionID)
                                {
                                    // grade options
                                    case 1:
                                    case 3:
                                    case 5:
                                        // The break statements sit inside each branch, so every
                                        // path either breaks or throws and control never falls
                                        // through to the next case.
                                        if (shared == 3)
                                        {
                                            dc.Assessment.ValidateGrades = true;
                                            dc.Unit.ValidateGrades = true;
                                            break;
                                        }
                                        else if (shared == 2)
                                        {
                                            dc.Assessment.ValidateGrades = true;
                                            break;
                                        }
                                        else if (shared == 1)
                                        {
                                            dc.Unit.ValidateGrades = true;
                                            break;
                                        }
                                        else
                                        {
                                            // A grade option whose description names neither unit
                                            // nor assessment cannot be placed on a level, so the
                                            // read fails.
                                            throw new Exception("Unknown MarkbookOptionDetailID for Grade");
                                        }
                                    // checkbox options
                                    case 2:
                                    case 4:
                                    case 6:
                                        if (shared == 3)
                                        {
                                            dc.Assessment.ValidateCheckbox = true;
                                            dc.Unit.ValidateCheckbox = true;
                                            break;
                                        }
                                        else if (shared == 2)
                                        {
                                            dc.Assessment.ValidateCheckbox = true;
                                            break;
                                        }
                                        else if (shared == 1)
                                        {
                                            dc.Unit.ValidateCheckbox = true;
                                            break;
                                        }
                                        else
                                        {
                                            // The checkbox options fail the same way when the
                                            // description names neither level.
                                            throw new Exception("Unknown MarkbookOptionDetailID for Checkbox");
                                        }
                                    default:
                                        // Any unexpected option ID also ends the read.
                                        throw new Exception("Unknown MarkbookOptionID");
                                }

                            }
                        }
                        // This check runs after the loop, so a row with an unknown option ID
                        // throws before the count is tested. Four or more rows always fail here.
                        if (rowCount > 3)
                        {
                            throw new Exception("Too many rows returned for CourseID: " + courseID.ToString());
                        }

                        // For example, rows for options 1 and 2 with no option-0 row leave
                        // AutoCompleteType at None, and this step then changes it to PMD with
                        // "P,M,D". A third row for option 0 that names PASS gives a count of 3, so
                        // the PassOnly choice is kept.
                        if (rowCount == 2) // only default to PMD when nothing has been set - i.e. 2 rows with NULLs - but allow values!
                        {
                            if (dc.AutoCompleteType == DynamicCriteria.AutoCompleteTypes.None)
                            {
                                dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.PMD;
                                dc.AutoCompleteCriteria = "P,M,D";
                            }
                        }
                        // A course with no option rows ends with no auto-complete, the same as the
                        // starting values.
                        if (rowCount == 0)
                        {
                            dc.AutoCompleteType = DynamicCriteria.AutoCompleteTypes.None;
                            dc.AutoCompleteCriteria = "";
                        }
                    }
                }
            }

            // Validation flags that no row switched on stay false.
            return dc;
        }

        /// <summary>
        /// Reads every enrolment-element row, including resubmissions, for one element and one
        /// enrolment. Each row is mapped to a MarkbookMain wrapped in a single-item Tuple. The
        /// student's personal details are taken once from the same rows.
        /// </summary>
        public async Task<(List<Tuple<MarkbookMain>>, PersonalDetails)> GetMarkbookResub(int elementid, int enrolmentid)
        {
            var elements = new List<Tuple<MarkbookMain>>();
            PersonalDetails personalDetails = null;

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand("sp_WebPlus_Markbook_EnrolmentElementAndResubmissionGet", connection))
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    // Add parameter to avoid SQL injection
                    command.Parameters.AddWithValue("@OGP_ElementID", elementid);
                    command.Parameters.AddWithValue("@OGP_EnrolmentID", enrolmentid);

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // Comment and both long user-defined strings are HTML-encoded when
                            // read; the short strings and the grade are returned as stored.
                            // Complete and the check flags become false when NULL.
                            var m = new MarkbookMain()
                            {
                                EnrolmentElementID = reader.GetInt32(reader.GetOrdinal("EnrolmentElementID")),
                                DateUpdated = reader.IsDBNull(reader.GetOrdinal("UpdatedWhen")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("UpdatedWhen")),
                                MarkedByStaffUser = reader.IsDBNull(reader.GetOrdinal("UpdatedBy")) ? null : reader.GetString(reader.GetOrdinal("UpdatedBy")),
                                MarkedByUserID = reader.IsDBNull(reader.GetOrdinal("UpdatedByUserID"))
                                    ? (int?)null                                                         
                                    : reader.GetInt32(reader.GetOrdinal("UpdatedByUserID")),     
                                ElementID = reader.GetInt32(reader.GetOrdinal("OGP_ElementID")),
                                Complete = !reader.IsDBNull(reader.GetOrdinal("Complete")) && reader.GetBoolean(reader.GetOrdinal("Complete")),
                                Grade = reader.IsDBNull(reader.GetOrdinal("Grade")) ? null : reader.GetString(reader.GetOrdinal("Grade")),
                                Points = reader.IsDBNull(reader.GetOrdinal("Points")) ? (decimal?)null : reader.GetDecimal(reader.GetOrdinal("Points")),
                                DateSet = reader.IsDBNull(reader.GetOrdinal("DateSet")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("DateSet")),
                                DateExpected = reader.IsDBNull(reader.GetOrdinal("DateExpected")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("DateExpected")),
                                DateMarked = reader.IsDBNull(reader.GetOrdinal("DateMarked")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("DateMarked")),
                                Comment = reader.IsDBNull(reader.GetOrdinal("Comment")) ? null : HttpUtility.HtmlEncode(reader.GetString(reader.GetOrdinal("Comment"))),
                                DateSubmitted = reader.IsDBNull(reader.GetOrdinal("DateSubmitted")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("DateSubmitted")),
                                UserDefinedDate1 = reader.IsDBNull(reader.GetOrdinal("UserDefinedDate1")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("UserDefinedDate1")),
                                UserDefinedDate2 = reader.IsDBNull(reader.GetOrdinal("UserDefinedDate2")) ? (DateTime?)null : reader.GetDateTime(reader.GetOrdinal("UserDefinedDate2")),
                                UserDefinedStringShort1 = reader.IsDBNull(reader.GetOrdinal("UserDefinedStringShort1")) ? null : reader.GetString(reader.GetOrdinal("UserDefinedStringShort1")),
                                UserDefinedStringShort2 = reader.IsDBNull(reader.GetOrdinal("UserDefinedStringShort2")) ? null : reader.GetString(reader.GetOrdinal("UserDefinedStringShort2")),
                                UserDefinedStringLong1 = reader.IsDBNull(reader.GetOrdinal("UserDefinedStringLong1")) ? null : HttpUtility.HtmlEncode(reader.GetString(reader.GetOrdinal("UserDefinedStringLong1"))),
                                UserDefinedStringLong2 = reader.IsDBNull(reader.GetOrdinal("UserDefinedStringLong2")) ? null : HttpUtility.HtmlEncode(reader.GetString(reader.GetOrdinal("UserDefinedStringLong2"))),
                                UserDefinedCheck1 = !reader.IsDBNull(reader.GetOrdinal("UserDefinedCheck1")) && reader.GetBoolean(reader.GetOrdinal("UserDefinedCheck1")),
                                UserDefinedCheck2 = !reader.IsDBNull(reader.GetOrdinal("UserDefinedCheck2")) && reader.GetBoolean(reader.GetOrdinal("UserDefinedCheck2")),
                                UserDefinedNumeric1 = reader.IsDBNull(reader.GetOrdinal("UserDefinedNumeric1")) ? (decimal?)null : reader.GetDecimal(reader.GetOrdinal("UserDefinedNumeric1")),
                                UserDefinedNumeric2 = reader.IsDBNull(reader.GetOrdinal("UserDefinedNumeric2")) ? (decimal?)null : reader.GetDecimal(reader.GetOrdinal("UserDefinedNumeric2"))
                            };


                            // Add the element to the list
                            elements.Add(new Tuple<MarkbookMain>(m));

                            // Get details if not set already
                            if (personalDetails == null)
                            {
                                // Personal details come from the first row only; later rows repeat
                                // the same student, so their values are not read again.
                                var surname = reader.IsDBNull(reader.GetOrdinal("Surname")) ? null : reader.GetString(reader.GetOrdinal("Surname"));
                                var forenames = reader.IsDBNull(reader.GetOrdinal("Forenames")) ? null : reader.GetString(reader.GetOrdinal("Forenames"));
                                var studentRef = reader.IsDBNull(reader.GetOrdinal("StudentRef")) ? null : reader.GetString(reader.GetOrdinal("StudentRef"));

                                personalDetails = new PersonalDetails()
                                {
                                    StudentRef = studentRef,
                                    Surname = surname,
                                    Forenames = forenames
                                };
                            }
                        }
                    }
                }
            }
            // With no rows the list is empty and the personal details are null.
            return (elements, personalDetails);
        }

        /// <summary>
        /// Names and reference of one student, filled from the first resubmission row.
        /// </summary>
        public class PersonalDetails
        {
            public string StudentRef { get; set; }
            public string Surname { get; set; }
            public string Forenames { get; set; }
        }
        /// <summary>
        /// Runs the progress procedure for a group and returns one progress row per element.
        /// isWithdrawnFiltered is passed through to the procedure unchanged.
        /// </summary>
        public async Task<List<ElementProgressDto>> GetMarkbookProgressOnGroup(int groupID, bool isWithdrawnFiltered)
        {
            var elements = new List<ElementProgressDto>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand("sp_WebPlus_Markbook_GroupElementProgressGet", connection))
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    command.Parameters.AddWithValue("@groupID", groupID);
                    command.Parameters.AddWithValue("@isWithdrawnFiltered", isWithdrawnFiltered);

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // All four columns are read without NULL checks, so the procedure must
                            // return values for each. Progress arrives as text, not as a number.
                            var p = new ElementProgressDto()
                            {
                                ElementID = reader.GetInt32(reader.GetOrdinal("OGP_ElementID")),
                                SumComplete = reader.GetInt32(reader.GetOrdinal("SumComplete")),
                                CountOfAvailable = reader.GetInt32(reader.GetOrdinal("CountOfAvailable")),
                                Progress = reader.GetString(reader.GetOrdinal("Progress"))
                            };

                            // Add the element to the list
                            elements.Add(p);
                        }
                    }
                }
            }

            return elements;
        }

        /// <summary>
        /// Completion counts for one element: how many entries are complete, how many are
        /// available, and the progress text for display.
        /// </summary>
        public class ElementProgressDto
        {
            public int ElementID { get; set; }
            public int SumComplete { get; set; }
            public int CountOfAvailable { get; set; }
            public string Progress { get; set; }
        }

        /// <summary>
        /// Values of one student's entry for one element: completion, grade, points, dates,
        /// comments, the last updater and user-defined fields.
        /// </summary>
        public class EnrolmentElementDto
        {
            public int EnrolmentElementID { get; set; }
            public int EnrolmentID { get; set; }
            public int ElementID { get; set; }
            public bool Complete { get; set; }
            public string Grade { get; set; }
            public decimal? Points { get; set; }
            public DateTime? DateSet { get; set; }
            public DateTime? DateExpected { get; set; }
            public DateTime? DateMarked { get; set; }
            public string Comment { get; set; }
            public bool DoesNotDoElement { get; set; }
            public string UpdatedBy { get; set; }
            public int? UpdatedByUserID { get; set; }
            public DateTime? UpdatedWhen { get; set; }
            public DateTime? DateSubmitted { get; set; }
            public DateTime? UserDefinedDate1 { get; set; }
            public DateTime? UserDefinedDate2 { get; set; }
            public string UserDefinedStringShort1 { get; set; }
            public string UserDefinedStringShort2 { get; set; }
            public string UserDefinedStringLong1 { get; set; }
            public string UserDefinedStringLong2 { get; set; }
            public bool UserDefinedCheck1 { get; set; }
            public bool UserDefinedCheck2 { get; set; }
        }

        /// <summary>
        /// One markbook field as configured for one element type, with its override name and
        /// abbreviation and its default visibility, as filled by GetMarkbookVisible1.
        /// </summary>
        public class MarkbookVisibleFields1
        {
            public int ID { get; set; }
            public int ElementTypeId { get; set; }
            public string FieldName { get; set; } // This is the SystemName i.e. DateSubmitted
            public string OverrideName { get; set; }
            public string SystemAbbreviation { get; set; }
            public string OverrideAbbreviation { get; set; }
            /// <summary>
            /// Holds 0 when the field has no category.
            /// </summary>
            public int CategoryID { get; set; }
            public string Category { get; set; } 
            public bool Visible { get; set; }
            public int Orderby { get; set; }
        }

        /// <summary>
        /// Element type row with its display name, optional image bytes and background colour, as
        /// filled by GetElementTypes.
        /// </summary>
        public class ElementType
        {
            public int ID { get; set; }
            public string Description { get; set; }
            public string ElementAlternativeName { get; set; }
            public byte[] ElementImage { get; set; }
            public string ElementBackgroundColour { get; set; }

            public string ElementImageBase64 { get; set; }
        }



        /// <summary>
        /// Reads every element type, with its image if it has one.
        /// </summary>
        public async Task<List<ElementType>> GetElementTypes()
        {
            var elements = new List<ElementType>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                var sql = @"SELECT [ID]
                          ,[Description]
                          ,[ElementAlternativeName]
                          ,[ElementImage]
                          ,[ElementBackgroundColour]
                          FROM [OGP_ElementType]";

                using (var command = new SqlCommand(sql, connection))
                {
                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // The NULL test here avoids calling the helper for rows without an
                            // image; the helper would also return null for them.
                            var imageBytes = reader.IsDBNull(reader.GetOrdinal("ElementImage"))
                            ? null
                            : GetElementImage(reader, "ElementImage");
                            var elementType = new ElementType
                            {
                                ID = reader.GetInt32(reader.GetOrdinal("ID")),
                                Description = reader.IsDBNull(reader.GetOrdinal("Description"))
                                ? null
                                : reader.GetString(reader.GetOrdinal("Description")),

                                ElementAlternativeName = reader.IsDBNull(reader.GetOrdinal("ElementAlternativeName"))
                                ? null
                                : reader.GetString(reader.GetOrdinal("ElementAlternativeName")),

                                ElementImage = imageBytes,

                                ElementBackgroundColour = reader.IsDBNull(reader.GetOrdinal("ElementBackgroundColour"))
                                ? null
                                : reader.GetString(reader.GetOrdinal("ElementBackgroundColour"))
                            };

                            // Types come back in the order the query returns them.
                            elements.Add(elementType);
                        }
                    }
                }
            }

            return elements;
        }

        /// <summary>
        /// Reads the two colour settings used when marking entries complete, taking each setting's
        /// stored value or, when that is NULL, its default.
        /// </summary>
        public async Task<Dictionary<string, string>> GetMarkbookCompleteCheckColoursAsync()
        {
            // Keys are compared without regard to case, so a caller may look up a setting name in
            // any casing.
            var colours = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                // ISNULL returns the default only when no value is stored; when both are NULL the
                // result is still NULL.
                var sql = @"
            SELECT SystemSettingName, ISNULL(SystemSettingValue, [DefaultValue]) as [Value]
            FROM [dbo].[SystemSettingValue]
            WHERE SystemSettingName IN ('WebPlusMarkbookCompleteTickColour', 'WebPlusMarkbookCompleteBgdColour')";

                using (var command = new SqlCommand(sql, connection))
                using (var reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        var systemSettingName = reader.GetString(reader.GetOrdinal("SystemSettingName"));
                        // The NULL case here is the one where both the stored value and the
                        // default are NULL.
                        var value = reader.IsDBNull(reader.GetOrdinal("Value"))
                            ? null
                            : reader.GetString(reader.GetOrdinal("Value"));

                        // the raw setting name is used as the key
                        colours[systemSettingName] = value;
                    }
                }
            }

            // A setting that has no row is simply missing from the dictionary, so callers should
            // use TryGetValue rather than the indexer.
            return colours;
        }

        /// <summary>
        /// Saves a batch of markbook cells. A first pass checks ownership and records each cell's
        /// old value; a second pass writes every cell and its audit row inside one transaction,
        /// then evaluates dynamic grades. It returns a Result rather than throwing for ownership,
        /// user-ID and write failures.
        /// </summary>
        public async Task<Result> SaveMarkbookData(List<MarkbookItem> markbookItems, string updatedBy, int updatedByUserID, bool isAdmin, string academicYear, bool autoSave, DynamicCriteria dynamicCriteriaSettings)
        {
            // A missing name throws, whereas a bad user ID further down returns a failure Result.
            if (string.IsNullOrEmpty(updatedBy))
            {
                throw new ArgumentException("updatedBy");
            }

            // For example, a 60-character name keeps its first 50 characters, matching the
            // database column width.
            if (updatedBy.Length > 50) //varchar 50 //database
            {
                updatedBy = updatedBy.Substring(0, 50);
            }

            // A user ID of 0 or less returns a failure before any database work is done.
            if (updatedByUserID < 1)
            {
                return new Result { Success = false, Error = "Staff ID cannot be less than zero" };
            }

            // This stays null when dynamic criteria are disabled, and that null is returned to the
            // caller in the Result.
            List<MarkbookDynamicGradeItem> dynamicGradeResults = null;

            // database connection
            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                // data that needs checking before the big save
                var resultDictionary = new Dictionary<(int elementId, int enrolmentId, string type), ResultDetail>();
                // The checking pass fills both collections: resultDictionary holds the old value
                // and new-row flag per (element, enrolment, type) for the audit writes, and
                // newSystemGenerated holds datemarked items to add when a cell needs a marking
                // date and none exists. A later item with the same key replaces the earlier entry.
                var newSystemGenerated = new List<MarkbookItem>(); // if we need to automatically give a marking date when the user has selected a completed check and left the date empty

                // check all the markbook data
                foreach (var markbookEntryItem in markbookItems)
                {
                    // the type is used as a column name, so only known markbook fields are allowed
                    if (!Enum.GetNames(typeof(MarkbookType)).Any(n => string.Equals(n, markbookEntryItem.Type, StringComparison.OrdinalIgnoreCase)))
                    {
                        return new Result { Success = false, Error = "Unknown markbook field: " + markbookEntryItem.Type };
                    }

                    // The field type is placed into the SQL as a column name. The check above lets
                    // only strings that match a MarkbookType name, ignoring case, reach this
                    // point. TOP 1 limits the read to one row per element and enrolment.
                    var sql = @"SELECT top 1 
                                        ee.UpdatedByUserID,
                                        " + markbookEntryItem.Type + @" as oldValue,
                                        ee.datemarked
                                    FROM        
                                        [OGP_EnrolmentElement] ee
                                    WHERE 
                                        OGP_ElementID = @elementID AND 
                                        OGP_EnrolmentID = @enrolmentID";

                    // These checking reads run on the connection before any transaction is opened,
                    // so they see only committed data.
                    using (var command = new SqlCommand(sql, connection))
                    {
                        command.Parameters.Add("@elementID", System.Data.SqlDbType.Int).Value = markbookEntryItem.ElementID;
                        command.Parameters.Add("@enrolmentID", System.Data.SqlDbType.Int).Value = markbookEntryItem.EnrolmentID;

                        using (SqlDataReader reader = await command.ExecuteReaderAsync())
                        {
                            // A row means the cell already exists and is an update; no row means
                            // the save will create it.
                            if (reader.HasRows)
                            {
                                while (await reader.ReadAsync()) // there had better only be one row in this because it uses top 1 //cached DB values
                                {
                                    // A non-admin may only change a row whose UpdatedByUserID
                                    // equals their own ID; a NULL owner blocks them too. Returning
                                    // here stops the whole batch, and nothing has been written yet
                                    // because all writes happen later.
                                    if (!(isAdmin) && (reader.IsDBNull(reader.GetOrdinal("UpdatedByUserID")) || reader.GetInt32(reader.GetOrdinal("UpdatedByUserID")) != updatedByUserID))
                                    {
                                        return new Result { Success = false, Error = "You cannot change this record as the student was not initially marked by you" };
                                    }
                                    // The old value is turned into text for the audit. A bool
                                    // becomes "True" or "False", a date such as 5 March 2024
                                    // becomes "05/03/24", and a NULL column, returned as DBNull,
                                    // gives an empty string through ToString.
                                    var value = reader.GetValue(reader.GetOrdinal("oldValue"));

                                    string oldValueToString;

                                    if (value is bool b)
                                    {
                                        oldValueToString = b.ToString();
                                    }
                                    else if (value is DateTime dt)
                                    {
                                        oldValueToString = dt.ToString("dd/MM/yy");
                                    }
                                    else
                                    {
                                        oldValueToString = value?.ToString() ?? string.Empty;
                                    }

                                    // The generated marking date is only needed when the stored
                                    // row has no marking date yet.
                                    var datemarkedisnull = reader.IsDBNull(reader.GetOrdinal("datemarked"));
                                    // does the incoming markbook item require a datemarked entry and NO exists in the database AND incoming datemarked is empty
                                    if (markbookEntryItem.Type != "datemarked" && markbookEntryItem.DateMarkedServerActionRequired && datemarkedisnull)
                                    {
                                        // in this case we don't need to know the old date marked value - there is none
                                        newSystemGenerated.Add(new MarkbookItem() { ElementID = markbookEntryItem.ElementID, EnrolmentID = markbookEntryItem.EnrolmentID, GroupID = markbookEntryItem.GroupID, IsSystemGenerated = true, Type = "datemarked", Value = DateTime.Now.ToString("dd/MM/yy") });
                                        // The matching dictionary entry lets WriteMarkBookEntry
                                        // find audit data for the generated datemarked item. Its
                                        // GroupId stays 0, which CheckForDynamicGrade never sees
                                        // because it only reads complete entries.
                                        resultDictionary[(markbookEntryItem.ElementID, markbookEntryItem.EnrolmentID, "datemarked")] = new ResultDetail() { OldValue = null, IsNew = false };
                                    }

                                    // id's required for saving 
                                    resultDictionary[(markbookEntryItem.ElementID, markbookEntryItem.EnrolmentID, markbookEntryItem.Type)] = new ResultDetail() { OldValue = oldValueToString, IsNew = false, GroupId = markbookEntryItem.GroupID };
                                }
                            }
                            else
                            {
                                // A new cell has no old value, and IsNew marks the audit row as a
                                // creation.
                                resultDictionary[(markbookEntryItem.ElementID, markbookEntryItem.EnrolmentID, markbookEntryItem.Type)] = new ResultDetail() { OldValue = null, IsNew = true, GroupId = markbookEntryItem.GroupID };
                                // do this here because it otherwise might not get added

                                if (markbookEntryItem.Type != "datemarked" && markbookEntryItem.DateMarkedServerActionRequired)
                                {
                                    // in this case we don't need to know the old date marked value - there is none
                                    newSystemGenerated.Add(new MarkbookItem() { ElementID = markbookEntryItem.ElementID, EnrolmentID = markbookEntryItem.EnrolmentID, GroupID = markbookEntryItem.GroupID, IsSystemGenerated = true, Type = "datemarked", Value = DateTime.Now.ToString("dd/MM/yy") });
                                    // With no stored row there is no marking date either, so a
                                    // generated date is added whenever the item asks for one.
                                    resultDictionary[(markbookEntryItem.ElementID, markbookEntryItem.EnrolmentID, "datemarked")] = new ResultDetail() { OldValue = null, IsNew = false };
                                }
                            }

                            // just a prevention;
                            if (markbookEntryItem.GroupID == 0)
                            {
                                // The debugger break happens only when a debugger is attached. The
                                // exception that follows is outside any try block, so it escapes
                                // SaveMarkbookData instead of becoming a failure Result.
                                if (System.Diagnostics.Debugger.IsAttached)
                                    System.Diagnostics.Debugger.Break();
                                throw new Exception("MarkbookItem.GroupID cannot be zero 1");
                            }
                        }
                    }
                }

                // add new system generated markbook entries
                markbookItems.AddRange(newSystemGenerated);


                // save the markbook entries
                using (var transaction = connection.BeginTransaction())
                {
                    // By this point the generated datemarked items have been appended to the
                    // caller's own list, so they are written after the submitted cells in the same
                    // loop and the caller sees the longer list afterwards.
                    try
                    {
                        // Each write calls the save procedure and then its audit insert; an
                        // exception from either skips to the rollback below.
                        foreach (var markbookEntryItem in markbookItems)
                        {
                            // populate a new row or update an existing row
                            await WriteMarkBookEntry(updatedBy, updatedByUserID, academicYear, connection, resultDictionary, transaction, markbookEntryItem);
                        }

                        // process dynamic results using the same transaction and resultDictionary
                        dynamicGradeResults = await DynamicGradeChangesEval(updatedBy, updatedByUserID, academicYear, dynamicCriteriaSettings, dynamicGradeResults, connection, resultDictionary, transaction);

                        // The commit comes only after the dynamic grade writes, so submitted
                        // cells, generated dates, dynamic results and all their audit rows are
                        // saved together or not at all.
                        transaction.Commit();
                        return new Result { Success = true, MarkbookDynamicGradeItems = dynamicGradeResults };
                    }
                    catch (Exception e)
                    {
                        // Every exception inside the try becomes a failure Result that carries the
                        // exception message, with all writes of the batch rolled back.
                        transaction.Rollback();

                        return new Result { Success = false, Error = "No data has been updated, there has been an error: " + e.Message };
                    }
                }
            }
        }

        // Processes dynamic grade calculations and updates when required.

        private async Task<List<MarkbookDynamicGradeItem>> DynamicGradeChangesEval(string updatedBy, int updatedByUserID, string academicYear, DynamicCriteria dynamicCriteriaSettings, List<MarkbookDynamicGradeItem> dynamicGradeResults, SqlConnection connection, Dictionary<(int elementId, int enrolmentId, string type), ResultDetail> resultDictionary, SqlTransaction transaction)
        {
            // only do this if the feature is switched on
            if (dynamicCriteriaSettings.IsEnabled)
            {
                // When the feature is off, the method returns the list it was given unchanged,
                // which is null when called from SaveMarkbookData. When on, it gets parent-level
                // changes from the complete entries in resultDictionary and writes each change
                // plus one marking date per parent cell.
                dynamicGradeResults = await CheckForDynamicGrade(connection, transaction, resultDictionary, dynamicCriteriaSettings);

                // This dictionary exists only for this call and remembers which parent cells have
                // already had a marking date written.
                var dateMarkDictionary = new Dictionary<(int, int, string), MarkbookItem>();
                foreach (var dynamicGrade in dynamicGradeResults)
                {
                    // Each dynamic result is written through the same path as a user edit, flagged
                    // as system generated so its audit row is marked that way.
                    var mbi = new MarkbookItem()
                    {
                        ElementID = dynamicGrade.ElementID,
                        EnrolmentID = dynamicGrade.EnrolmentID,
                        GroupID = dynamicGrade.GroupID,
                        Type = dynamicGrade.Type,
                        IsSystemGenerated = true,
                        Value = dynamicGrade.Value?.ToString() ?? string.Empty,
                        DateMarkedServerActionRequired = false // this is redundant as this item will never be one of those
                    };
                    // This replaces any existing entry for the key, so the audit row for a dynamic
                    // change records a null old value and is flagged as a creation.
                    var resultDetail = new ResultDetail() { OldValue = null, IsNew = true, GroupId = mbi.GroupID };
                    resultDictionary[(mbi.ElementID, mbi.EnrolmentID, mbi.Type)] = resultDetail;
                    // The dictionary entry must be stored before this call, because
                    // WriteMarkBookEntry looks it up by the same key.
                    await WriteMarkBookEntry(updatedBy, updatedByUserID, academicYear, connection, resultDictionary, transaction, mbi);

                    // Each dynamic change also stamps the parent cell's marking date, at most once
                    // per parent cell.
                    await DateMarkedEntryWrite(updatedBy, updatedByUserID, academicYear, connection, resultDictionary, transaction, dateMarkDictionary, dynamicGrade, mbi);
                }
            }

            // Returns the dynamic results so the caller can report them.
            return dynamicGradeResults;
        }

        /// <summary>
        /// Writes today's date as the marking date for the parent cell of a dynamic result,
        /// skipping cells already handled in the same evaluation.
        /// </summary>
        private async Task DateMarkedEntryWrite(string updatedBy, int updatedByUserID, string academicYear, SqlConnection connection, Dictionary<(int elementId, int enrolmentId, string type), ResultDetail> resultDictionary, SqlTransaction transaction, Dictionary<(int, int, string), MarkbookItem> dateMarkDictionary, MarkbookDynamicGradeItem dynamicGrade, MarkbookItem mbi)
        {
            // WRITE THE REQUIRED DATEMARKED ENTRY
            var resultDetailDateMarked = new ResultDetail() { OldValue = null, IsNew = true, GroupId = mbi.GroupID };
            // The audit entry is reset even when the write is skipped below; the skipped case
            // writes nothing, so the reset has no effect on the audit.
            resultDictionary[(mbi.ElementID, mbi.EnrolmentID, "datemarked")] = resultDetailDateMarked;

            // The date is sent as "dd/MM/yy" text, the same format used for generated dates in the
            // checking pass.
            var dynamicDateMarkedItem = new MarkbookItem()
            {
                ElementID = dynamicGrade.ElementID,
                EnrolmentID = dynamicGrade.EnrolmentID,
                GroupID = dynamicGrade.GroupID,
                Type = "datemarked",
                IsSystemGenerated = true,
                Value = DateTime.Now.ToString("dd/MM/yy")
            };

            // only write a datemarked entry for this if we haven't already done so
            var dateMarkedObject = (dynamicDateMarkedItem.ElementID, dynamicDateMarkedItem.EnrolmentID, dynamicDateMarkedItem.Type); // need in tuple format
            // For example, a grade change and a tick change on the same parent cell both reach
            // here, but only the first writes a marking date.
            if (!dateMarkDictionary.ContainsKey(dateMarkedObject))
            {
                dateMarkDictionary[dateMarkedObject] = dynamicDateMarkedItem; // record that we've written it

                await WriteMarkBookEntry(updatedBy, updatedByUserID, academicYear, connection, resultDictionary, transaction, dynamicDateMarkedItem);
            }
        }


        // This method inserts or updates markbook entries for Types (complete, grade, points, comment, datemarked, datesubmit)
        private async Task WriteMarkBookEntry(string updatedBy, int updatedByUserID, string academicYear, SqlConnection connection, Dictionary<(int elementId, int enrolmentId, string type), ResultDetail> resultDictionary, SqlTransaction transaction, MarkbookItem markbookItem)
        {
            // Saves one cell through the save procedure, then writes its audit row using the
            // enrolment-element ID the procedure returns. Any failure throws, so the caller's
            // transaction can roll everything back.
            using (var command = new SqlCommand("sp_WebPlus_MarkBook_SaveMarkbookGrade", connection, transaction))
            {
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.Add("@ElementID", System.Data.SqlDbType.Int).Value = markbookItem.ElementID;
                command.Parameters.Add("@EnrolmentID", System.Data.SqlDbType.Int).Value = markbookItem.EnrolmentID;
                // The type is sent in lower case, so "Points" and "points" reach the procedure the
                // same way.
                command.Parameters.Add("@Type", System.Data.SqlDbType.VarChar, 50).Value = markbookItem.Type.ToString().ToLower(); // complete, grade, points, comment, datemarked, datesubmitted
                // A null value is sent as an empty string, so the parameter always has a value.
                command.Parameters.Add("@Value", System.Data.SqlDbType.VarChar, 512).Value = markbookItem.Value ?? ""; // necessary to always populate
                command.Parameters.Add("@UpdatedBy", System.Data.SqlDbType.VarChar, 50).Value = updatedBy;
                command.Parameters.Add("@UpdatedByUserID", System.Data.SqlDbType.Int).Value = updatedByUserID;
                command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = markbookItem.GroupID;

                // Add the output parameter
                var outputParam = new SqlParameter("@OGP_EnrolmentElementID_Output", System.Data.SqlDbType.Int)
                {
                    Direction = System.Data.ParameterDirection.Output
                };

                // The output parameter brings back the ID of the row that was inserted or updated;
                // the audit row refers to it.
                command.Parameters.Add(outputParam);
                // this data from the stored procedure works out what rows have been updated and will be returned below. This is used for the audit entry!
                var rowsAffected = await command.ExecuteNonQueryAsync();
                // Zero affected rows means the cell was not saved, which aborts the batch.
                if (rowsAffected < 1)
                {
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break(); //as we are to add/update the SR/main tick this should be at least 1! Break
                    throw new Exception("Error no EnrolmentElement rows updated");
                }


                // The cast needs the procedure to set the output; a NULL output would make the
                // cast throw.
                var outputEnrolmentElementID = (int)outputParam.Value;

                // WRITE THE AUDIT ENTRY
                var resultData = resultDictionary[(markbookItem.ElementID, markbookItem.EnrolmentID, markbookItem.Type)];
                // The indexer above already throws KeyNotFoundException when no entry exists for
                // this cell, so this check only catches an entry whose value was stored as null.
                if (resultData == null)
                {
                    throw new Exception("Error with audit resultDictionary");
                }

                // Old value and new-row flag come from the checking pass, the new value is the
                // saved text, and the resubmission flag is always false for these writes.
                var auditResult = await SaveMarkbookAudit(updatedByUserID, academicYear, markbookItem.Type, resultData.OldValue, markbookItem.Value, outputEnrolmentElementID, markbookItem.GroupID, resultData.IsNew, markbookItem.IsSystemGenerated, false, connection, transaction);
                // A failed audit Result is turned into an exception so that the caller's catch
                // block rolls back the cell write as well.
                if (auditResult == null || auditResult.Success == false)
                {
                    throw new Exception("Marbook audit fail");
                }
            }
        }

        /// <summary>
        /// Outcome of a save: Success with any dynamic grade items, or Success false with an Error
        /// message.
        /// </summary>
        public class Result
        {
            public bool Success { get; set; }
            public List<MarkbookDynamicGradeItem> MarkbookDynamicGradeItems { get; set; }

            public string Error { get; set; }
        }

        // Internal result detail container
        public class ResultDetail
        {
            /// <summary>
            /// True when the cell had no stored row, so its audit row records a creation.
            /// </summary>
            public bool IsNew { get; set; }
            /// <summary>
            /// Text of the value before the save; null when there was none.
            /// </summary>
            public string OldValue { get; set; }

            /// <summary>
            /// The group of the cell; CheckForDynamicGrade needs it to be 1 or more.
            /// </summary>
            public int GroupId { get; set; }
        }

        // Enum defining markbook data types
        public enum MarkbookType
        {
            /// <summary>
            /// The lowercase names double as column names in the old-value query of
            /// SaveMarkbookData, so a new member must match a real column of the enrolment-element
            /// table.
            /// </summary>
            complete, grade, points, comment, datesubmitted, dateexpected, datemarked, dateresub, dateresubmarked, dateset, userdefineddate1, userdefineddate2,
            userdefinedstringshort1, userdefinedstringshort2, userdefinedstringlong1, userdefinedstringlong2, userdefinedcheck1, userdefinedcheck2,
            userdefinednumeric1, userdefinednumeric2,
            feedbackstudentdateupdated, feedbackstudent,
            // Names the web app's save check uses: kinds no grid column sends, then aliases.
            Status, Feedback, Number, PointsNotRequired, Points = points, FeedbackStudent = feedbackstudent
        }

        // Evaluates dynamic criteria and applies unit/assessment-level grade and completion logic.
        public async Task<List<MarkbookDynamicGradeItem>> CheckForDynamicGrade(SqlConnection connection, SqlTransaction transaction, Dictionary<(int elementId, int enrolmentId, string type), ResultDetail> data, DynamicCriteria dynamicCriteriaSettings)
        {
            // Runs the dynamic-grade procedure once for each ticked cell in the batch and merges
            // the results, dropping exact duplicates, because several child cells can yield the
            // same parent change.
            var results = new List<MarkbookDynamicGradeItem>();

            // filter the data passed in, we only want these records that relate to the ticks (complete) (no need for the extra comment/date records)
            var allEnrolmentElements = data.Where(d => string.Equals(d.Key.type, "complete", StringComparison.OrdinalIgnoreCase)).ToDictionary(d => (d.Key.elementId, d.Key.enrolmentId), d => d.Value);

            // Only complete entries are kept in the filtered dictionary, so the generated
            // datemarked entries, which have GroupId 0, never reach the group check below.
            var seen = new HashSet<string>(); // Keep track of processed results
            foreach (var d in allEnrolmentElements)
            {
                var elementId = d.Key.elementId;
                var enrolmentId = d.Key.enrolmentId;
                var groupId = d.Value.GroupId;

                // A group ID below 1 stops the evaluation; the exception rolls back the whole
                // save.
                if (groupId < 1)
                {
                    throw new Exception("groupId cant be nothing");
                }

                var dynamicGradeDataRequest = new DynamicGradeDataRequest()
                {
                    EnrolmentID = enrolmentId,
                    ElementID = elementId,
                    CalcAssessment = dynamicCriteriaSettings.IsAssessmentEnabled,
                    CalcUnit = dynamicCriteriaSettings.IsUnitEnabled,
                    GroupId = groupId
                };

                // The same connection and transaction are passed through, so the procedure sees
                // the cells already written in this save.
                var rawResults = await GetDynamicGradeResultsAsync(connection, transaction, dynamicGradeDataRequest, dynamicCriteriaSettings, groupId);

                foreach (var result in rawResults)
                {
                    // The key joins every field of the result, for example "12|345|M|grade|7|P",
                    // so only results that match in all six parts count as duplicates.
                    var key = $"{result.ElementID}|{result.EnrolmentID}|{result.Value}|{result.Type}|{result.GroupID}|{result.OldValue}";
                    if (seen.Add(key))
                    {
                        results.Add(result);
                    }
                }
            }

            return results;
        }

        // Retrieves dynamic grade results from the database based on criteria and parameters.
        public async Task<List<MarkbookDynamicGradeItem>> GetDynamicGradeResultsAsync(SqlConnection connection, SqlTransaction transaction, DynamicGradeDataRequest request, DynamicCriteria dynamicCriteria, int groupId)
        {
            // Runs the procedure for one ticked cell and turns each returned parent row into zero,
            // one or two changes: a tick change and a grade change. Level 2 rows follow the
            // assessment settings and level 1 rows follow the unit settings.
            var results = new List<MarkbookDynamicGradeItem>();

            using (SqlCommand command = new SqlCommand("sp_WebPlus_MarkBook_DynamicGradeData", connection, transaction))
            {
                command.CommandType = System.Data.CommandType.StoredProcedure;

                // Add parameters
                command.Parameters.Add("@EnrolmentID", System.Data.SqlDbType.Int).Value = request.EnrolmentID;
                command.Parameters.Add("@ElementID", System.Data.SqlDbType.Int).Value = request.ElementID;
                command.Parameters.Add("@CalcAssessment", System.Data.SqlDbType.Bit).Value = request.CalcAssessment;
                command.Parameters.Add("@CalcUnit", System.Data.SqlDbType.Bit).Value = request.CalcUnit;
                command.Parameters.Add("@GroupId", System.Data.SqlDbType.Int).Value = groupId;
                // The auto-complete type is sent as its integer enum value.
                command.Parameters.Add("@AutoCompleteType", System.Data.SqlDbType.Int).Value = Convert.ToInt32(dynamicCriteria.AutoCompleteType);

                using (SqlDataReader reader = await command.ExecuteReaderAsync())
                {
                    // Returning early also avoids the ordinal lookups, which an empty result needs
                    // to skip.
                    if (!reader.HasRows) // does the SP return any rows?
                    {
                        return new List<MarkbookDynamicGradeItem>(); // no results, return nothing.
                    }

                    // Ordinals are read once and reused for every row.
                    int ordParentElementID = reader.GetOrdinal("ParentElementID");
                    int ordGradeOld = reader.GetOrdinal("GradeOld");
                    int ordGradeNew = reader.GetOrdinal("GradeNew");
                    int ordCompleteOld = reader.GetOrdinal("CompleteOld");
                    int ordLevel = reader.GetOrdinal("Level");

                    while (await reader.ReadAsync())
                    {
                        // GradeOld, GradeNew, ParentElementID, CompleteOld and Level are read
                        // without NULL checks, so the procedure must return values for all of
                        // them.
                        var gradeOld = reader.GetString(ordGradeOld);
                        var parentElementId = reader.GetInt32(ordParentElementID);
                        // The local function captures the current row's parent ID, so each change
                        // is stored against the parent element, not the ticked child.
                        void AddDynamicResult(string type, string value, string oldValue)
                        {
                            results.Add(new MarkbookDynamicGradeItem
                            {
                                ElementID = parentElementId,
                                EnrolmentID = request.EnrolmentID,
                                Type = type,
                                Value = value,
                                GroupID = request.GroupId,
                                OldValue = oldValue
                            });
                        }

                        // update grade
                        var gradeNew = reader.GetString(ordGradeNew);

                        // check ticks
                        var completeOld = reader.GetBoolean(ordCompleteOld);
                        // Level decides which settings apply: 2 uses the assessment settings and 1
                        // uses the unit settings.
                        var level = reader.GetInt32(ordLevel);

                        // update checkbox/complete
                        if ((dynamicCriteria.Assessment.ValidateCheckbox && level == 2) || (dynamicCriteria.Unit.ValidateCheckbox && level == 1))
                        {
                            // The tick follows the grade: an unticked parent with a new grade
                            // becomes ticked, and a ticked parent whose new grade is empty becomes
                            // unticked. For example CompleteOld false with GradeNew "M" adds
                            // complete "true" with old value "false".
                            if (!completeOld && !string.IsNullOrEmpty(gradeNew))
                            {
                                AddDynamicResult("complete", "true", "false");
                            }
                            else if (completeOld && string.IsNullOrEmpty(gradeNew))
                            {
                                AddDynamicResult("complete", "false", "true"); // used to be true, now set to false
                            }  
                            
                        }

                        // update grades
                        if ((dynamicCriteria.Assessment.ValidateGrades && level == 2) || (dynamicCriteria.Unit.ValidateGrades && level == 1))
                        {
                            // only update the grade when it has changed
                            if (!string.Equals(gradeOld, gradeNew, StringComparison.Ordinal))
                            {
                                // The grade comparison is ordinal and case-sensitive, so "m" to
                                // "M" counts as a change; for example GradeOld "P" and GradeNew
                                // "M" adds a grade change to "M".
                                AddDynamicResult("grade", gradeNew, gradeOld);
                            }
                        }
                    }
                }
            }
            return results;
        }

        // Gets the grade colour mappings for each element type

        public async Task<List<object>> GetElementGradeColours()
        {
            // Reads every grade colour mapping and returns each as an anonymous object, so callers
            // get the shape only through serialisation or reflection.
            var list = new List<object>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                var sql = @"SELECT
                              [OGP_ElementTypeID] as ElementTypeID
                              ,[Grade]
                              ,[Description]
                              ,[BackgroundColour]
                              ,[FontColour]
                          FROM [dbo].[OGP_ElementType_Grade_Colour]";

                using (var command = new SqlCommand(sql, connection))
                {
                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            // All five columns are read without NULL checks, so every mapping row
                            // must have a value in each.
                            var criteria = new
                            {
                                ElementTypeId = reader.GetInt32(reader.GetOrdinal("ElementTypeID")),
                                Grade = reader.GetString(reader.GetOrdinal("Grade")),
                                Description = reader.GetString(reader.GetOrdinal("Description")),
                                BackgroundColour = reader.GetString(reader.GetOrdinal("BackgroundColour")),
                                FontColour = reader.GetString(reader.GetOrdinal("FontColour"))
                            };

                            list.Add(criteria);
                        }
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Maps a CLR value to a SqlDbType for a parameter; null and any type not listed fall back
        /// to NVarChar.
        /// </summary>
        private SqlDbType GetSqlDbType(object value)
        {
            if (value == null) return SqlDbType.NVarChar; // Safe fallback

            if (value is int) return SqlDbType.Int;
            if (value is long) return SqlDbType.BigInt;
            if (value is short) return SqlDbType.SmallInt;
            if (value is byte) return SqlDbType.TinyInt;
            if (value is decimal) return SqlDbType.Decimal;
            if (value is double) return SqlDbType.Float;
            if (value is float) return SqlDbType.Real;
            if (value is bool) return SqlDbType.Bit;
            if (value is DateTime) return SqlDbType.DateTime;
            if (value is string) return SqlDbType.NVarChar;
            if (value is Guid) return SqlDbType.UniqueIdentifier;
            if (value is byte[]) return SqlDbType.VarBinary;

            return SqlDbType.NVarChar; // fallback for unknown types
        }

        // Quotes a column name so it cannot break out of its brackets
        private static string QuoteColumn(string name)
        {
            // Closing brackets are doubled so the name stays one identifier: "a]b" becomes
            // "[a]]b]", and null becomes "[]".
            return "[" + (name ?? "").Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Builds a filtered, sorted query on the audit table and returns one page of rows plus the
        /// total number of matching rows. Column names from filters and the sort field are
        /// bracket-quoted, while filter values go in as parameters.
        /// </summary>
        public async Task<(List<MarkbookAuditDto>, int)> GetPaginatedMarkbookAuditEntries(int page, int take, string orderByField, bool isAscending, List<Filter> filters, DateTime dateFrom, DateTime dateTo)
        {
            var auditEntries = new List<MarkbookAuditDto>();
            var totalCount = -1; // all can't be -1 i.e. counting from zero so use distinct default value

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                // Build WHERE clause and parameters
                var whereClauses = new List<string>();
                var parameters = new List<SqlParameter>();

                var whereClause = "";

                // A null or empty filter list leaves only the date condition.
                if (filters?.Count > 0)
                {
                    foreach (var filter in filters)
                    {
                        // Filter.Field is used as a column name, quoted by QuoteColumn.
                        var fieldName = filter.Field;
                        var columnName = QuoteColumn(fieldName);
                        var op = filter.Operator;
                        var value = filter.Value;

                        // Handle NULL value filter
                        if (string.IsNullOrEmpty(op) || value == null)
                        {
                            // We'll generate "field IS NULL" dynamically
                            parameters.Add(new SqlParameter($"@p{parameters.Count}", System.Data.SqlDbType.NVarChar) { Value = DBNull.Value });
                            // A parameter is still added, though the SQL does not use it, so the
                            // numbering moves on; for example a NULL filter followed by a contains
                            // filter uses @p0 and then @p1.
                            whereClauses.Add($"{columnName} IS NULL");
                            continue;
                        }

                        // Name the parameter
                        var paramName = $"@p{parameters.Count}";

                        // Operator names are matched without regard to case, so "Contains" and
                        // "contains" behave the same.
                        switch (op.ToLowerInvariant())
                        {
                            case "contains":
                                whereClauses.Add($"{columnName} LIKE {paramName}");
                                // For example "Smith" becomes "%Smith%", matching the text
                                // anywhere in the column.
                                parameters.Add(new SqlParameter(paramName, System.Data.SqlDbType.NVarChar) { Value = $"%{value}%" });
                                break;

                            case "eq":
                                whereClauses.Add($"{columnName} = {paramName}");
                                // Filter.Value is a string, so GetSqlDbType gives NVarChar here.
                                parameters.Add(new SqlParameter(paramName, GetSqlDbType(value)) { Value = value });
                                break;

                            case "startswith":
                                whereClauses.Add($"{columnName} LIKE {paramName}");
                                // For example "Sm" becomes "Sm%", matching values that begin with
                                // it.
                                parameters.Add(new SqlParameter(paramName, System.Data.SqlDbType.NVarChar) { Value = $"{value}%" });
                                break;

                            case "endswith":
                                whereClauses.Add($"{columnName} LIKE {paramName}");
                                // For example "th" becomes "%th", matching values that end with
                                // it.
                                parameters.Add(new SqlParameter(paramName, System.Data.SqlDbType.NVarChar) { Value = $"%{value}" });
                                break;

                            default:
                                // An unknown operator throws before the query runs.
                                throw new NotSupportedException($"Unsupported operator: {op}");
                        }
                    }
                }

                // Add hardcoded condition for DateChanged
                whereClauses.Add("[DateChanged] BETWEEN @DateFrom AND @DateTo");
                // BETWEEN includes both ends. Because this condition is always added, the WHERE
                // clause is never empty.
                parameters.Add(new SqlParameter("@DateFrom", System.Data.SqlDbType.DateTime) { Value = dateFrom });
                parameters.Add(new SqlParameter("@DateTo", System.Data.SqlDbType.DateTime) { Value = dateTo });

                // All conditions are joined with AND, so a row must pass every filter.
                whereClause = whereClauses.Any() ? "WHERE " + string.Join(" AND ", whereClauses) : string.Empty;

                // ROW_NUMBER orders by the quoted sort column, and COUNT(*) OVER() counts all
                // filtered rows before the page is cut out, so TotalCount is the full match count,
                // not the page size.
                var sql = $@"
                                ;WITH PaginatedResults AS 
                                (
                                    SELECT 
                                        [UserForename],
                                        [UserSurname],
                                        [DateChanged],
                                        [AcademicYear],
                                        [FieldChanged],
                                        [OldValue],
                                        [NewValue],
                                        [ElementDesc],
                                        [StudentForename],
                                        [StudentSurname],
                                        [StudentRef],
                                        [CourseCode],
                                        [GroupIDFK],
                                        [Created],
                                        [FieldChangedAlias],
                                        [FieldChangedAbbr],
                                        [ElementTypeDescAlias],
                                        [SystemGenerated],
                                        [Resubmission],
                                        [GroupCode],
                                        [GroupTitle],
                                        ISNULL([TopLevelElementCode],[ElementCode]) as [TopLevelElementCode],
                                        [ElementCode],
                                        ROW_NUMBER() OVER (ORDER BY {QuoteColumn(orderByField)} {(isAscending ? "ASC" : "DESC")}) AS RowNum,
                                        COUNT(*) OVER() AS TotalCount

                                    FROM [dbo].[OGP_MarkbookAudit]
                                    {whereClause}
                                )
                                SELECT *
                                FROM PaginatedResults
                                WHERE RowNum BETWEEN @StartRow AND @EndRow";

                using (var command = new SqlCommand(sql, connection))
                {

                    // Add paging parameters
                    command.Parameters.Add(new SqlParameter("@StartRow", ((page - 1) * take) + 1));
                    // For example page 3 with take 25 gives rows 51 to 75 inclusive.
                    command.Parameters.Add(new SqlParameter("@EndRow", page * take));

                    // Add dynamic filter parameters
                    foreach (var param in parameters)
                    {
                        // The filter and date parameters are added after the paging parameters;
                        // their names never clash because filter names use the @p prefix.
                        command.Parameters.Add(param);
                    }

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        // grab ordinals once
                        Dictionary<string, int> ordinals = null;

                        while (await reader.ReadAsync())
                        {
                            // Ordinals are fetched on the first row and reused for the rest.
                            if (ordinals == null)
                            {
                                ordinals = Helpers.OrdinalCache.GetColumnOrdinals(reader);
                            }
                            // Every row carries the same total, so only the first row's value is
                            // read.
                            if (totalCount == -1)
                            {
                                totalCount = reader.GetInt32(ordinals["TotalCount"]);
                            }

                            // Only OldValue, NewValue, ElementCode, TopLevelElementCode, GroupCode
                            // and GroupTitle allow NULL and become empty strings; every other
                            // column must be non-NULL.
                            var p = new MarkbookAuditDto()
                            {
                                UserForename = reader.GetString(ordinals["UserForename"]),
                                UserSurname = reader.GetString(ordinals["UserSurname"]),
                                DateChanged = reader.GetDateTime(ordinals["DateChanged"]),
                                AcademicYear = reader.GetString(ordinals["AcademicYear"]),
                                FieldChanged = reader.GetString(ordinals["FieldChanged"]),
                                // ▼ These are nullable
                                OldValue = reader.IsDBNull(ordinals["OldValue"]) ? "" : reader.GetString(ordinals["OldValue"]),
                                NewValue = reader.IsDBNull(ordinals["NewValue"]) ? "" : reader.GetString(ordinals["NewValue"]),
                                ElementDesc = reader.GetString(ordinals["ElementDesc"]),
                                ElementTypeDescAlias = reader.GetString(ordinals["ElementTypeDescAlias"]),
                                StudentForename = reader.GetString(ordinals["StudentForename"]),
                                StudentSurname = reader.GetString(ordinals["StudentSurname"]),
                                StudentRef = reader.GetString(ordinals["StudentRef"]),
                                CourseCode = reader.GetString(ordinals["CourseCode"]),
                                GroupIDFK = reader.GetInt32(ordinals["GroupIDFK"]),
                                Created = reader.GetBoolean(ordinals["Created"]),
                                FieldChangedAlias = reader.GetString(ordinals["FieldChangedAlias"]),
                                FieldChangedAbbr = reader.GetString(ordinals["FieldChangedAbbr"]),
                                ElementCode = reader.IsDBNull(ordinals["ElementCode"]) ? "" : reader.GetString(ordinals["ElementCode"]),
                                TopLevelElementCode = reader.IsDBNull(ordinals["TopLevelElementCode"]) ? "" : reader.GetString(ordinals["TopLevelElementCode"]),
                                GroupCode = reader.IsDBNull(ordinals["GroupCode"]) ? "" : reader.GetString(ordinals["GroupCode"]),
                                GroupTitle = reader.IsDBNull(ordinals["GroupTitle"]) ? "" : reader.GetString(ordinals["GroupTitle"]),
                                // Non-nullable bits
                                SystemGenerated = reader.GetBoolean(ordinals["SystemGenerated"]),
                                Resubmission = reader.GetBoolean(ordinals["Resubmission"])
                            };

                            auditEntries.Add(p);
                        }
                    }
                }
            }

            // No row was read, so the page is empty and the count is reported as 0.
            if (totalCount == -1)
            {
                totalCount = 0; // no records -1 equals NONE
            }

            return (auditEntries, totalCount);
        }

        /// <summary>
        /// One condition on an audit column: the column name, an operator (contains, eq, startswith
        /// or endswith) and the value; a null value or empty operator means IS NULL.
        /// </summary>
        public class Filter
        {
            public string Field { get; set; }
            public string Operator { get; set; }
            public string Value { get; set; }
        }
        /// <summary>
        /// Inserts one audit row inside the caller's transaction. Missing connection, transaction,
        /// academic year or field name throw; database errors and zero inserted rows come back as a
        /// failure Result, and callers turn that into a rollback.
        /// </summary>
        public async Task<Result> SaveMarkbookAudit(int userIdFk, string academicYear, string fieldChanged, string oldValue, string newValue, int enrolmentElementIdFk, int groupId, bool created, bool systemGenerated, bool isResubmission, SqlConnection connection, SqlTransaction transaction)
        {
            // These checks throw before the try block, so they are not turned into a Result.
            if (connection == null)
            {
                throw new ArgumentNullException(nameof(connection));
            }

            if (transaction == null)
            {
                throw new ArgumentNullException(nameof(transaction));
            }

            if (string.IsNullOrEmpty(academicYear))
            {
                throw new ArgumentException("academicYear");
            }
            if (string.IsNullOrEmpty(fieldChanged))
            {
                throw new ArgumentException("fieldChanged");
            }

            // From here on, any exception becomes a failure Result carrying the message; the
            // caller's transaction stays open for the caller to roll back.
            try
            {
                using (var command = new SqlCommand("sp_WebPlus_Markbook_InsertMarkbookAudit", connection, transaction))
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.Parameters.Add("@UserIDFK", System.Data.SqlDbType.Int).Value = userIdFk;
                    command.Parameters.Add("@AcademicYear", System.Data.SqlDbType.NVarChar, 50).Value = academicYear;
                    command.Parameters.Add("@FieldChanged", System.Data.SqlDbType.NVarChar, 50).Value = fieldChanged;
                    // Null old or new values are stored as database NULL.
                    command.Parameters.Add("@OldValue", System.Data.SqlDbType.NVarChar, 255).Value = (object)oldValue ?? DBNull.Value;
                    command.Parameters.Add("@NewValue", System.Data.SqlDbType.NVarChar, 255).Value = (object)newValue ?? DBNull.Value;
                    command.Parameters.Add("@EnrolmentElementIDFK", System.Data.SqlDbType.Int).Value = enrolmentElementIdFk;
                    command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId;
                    command.Parameters.Add("@Created", System.Data.SqlDbType.Bit).Value = created;
                    command.Parameters.Add("@SystemGenerated", System.Data.SqlDbType.Bit).Value = systemGenerated;
                    command.Parameters.Add("@resubmission", System.Data.SqlDbType.Bit).Value = isResubmission;

                    int rowsAffected = await command.ExecuteNonQueryAsync();

                    // No inserted row counts as a failure, just like an exception.
                    if (rowsAffected <= 0)
                    {
                        return new Result { Success = false, Error = "No data has been inserted into the audit log." };
                    }
                }

            }
            catch (Exception ex)
            {
                return new Result { Success = false, Error = "An error occurred while saving the audit log: " + ex.Message };
            }
            // Success is returned only when the insert reported at least one row.
            return new Result { Success = true };
        }

        // Retrieves and maps markbook grade data for selected elements and students.
        public async Task<List<StudentMarkBook>> GetMarkbookgradesAsync(List<int> selectedElementIds, int groupID, bool getRelatedGroups)
        {
            // markbook entries are only returned for the selected elements; with no selection, only the student details are returned
            bool noSelectedElementIds = (selectedElementIds == null || !selectedElementIds.Any());

            // Groups the procedure's rows by student reference. A student appears once with their
            // details, and a markbook entry is added for each row whose element is in the selected
            // list; with no selection every student gets an empty entry list.
            var studentMarkBooks = new Dictionary<string, StudentMarkBook>(); // <StudentRef,StudentMarkBook>

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();
                using (var command = new SqlCommand("sp_WebPlus_MarkBook_GetMarkbookData", connection))
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    command.Parameters.AddWithValue("@GroupID", groupID);
                    command.Parameters.AddWithValue("@GetRelatedGroups", getRelatedGroups);

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        // Ordinals are looked up once for the reader and reused for every row.
                        var ordinals = Helpers.OrdinalCache.GetColumnOrdinals(reader);

                        while (await reader.ReadAsync())
                        {
                            // first do personal details, i.e. student details
                            var StudentRef = reader.GetString(ordinals["StudentRef"]);
                            StudentMarkBook studentMarkBook;
                            
                            // The first row for a student supplies the details; later rows only
                            // add entries.
                            if (!studentMarkBooks.TryGetValue(StudentRef, out studentMarkBook) )
                            {
                                var studentDetails = new StudentDetails()
                                {
                                    StudentRef = StudentRef,
                                    Surname = reader.IsDBNull(ordinals["Surname"]) ? null : reader.GetString(ordinals["Surname"]),
                                    Forenames = reader.IsDBNull(ordinals["Forenames"]) ? null : reader.GetString(ordinals["Forenames"]),
                                    EnrolmentID = reader.IsDBNull(ordinals["EnrolmentID"]) ? (int?)null : reader.GetInt32(ordinals["EnrolmentID"]),
                                    CompletionDescription = reader.IsDBNull(ordinals["CompletionDescription"]) ? "" : reader.GetString(ordinals["CompletionDescription"])
                                };
                                
                                studentMarkBook = new StudentMarkBook()
                                {
                                    StudentDetails = studentDetails,
                                    MarkBookEntries = new List<MarkbookMain>()
                                };
                                
                                studentMarkBooks.Add(StudentRef, studentMarkBook);
                            }

                            // now do the custom fields,
                            var ElementID = reader.GetInt32(ordinals["ElementID"]);
                            // Contains scans the list for each row, so the cost grows with the
                            // number of selected elements times the number of rows.
                            if (!noSelectedElementIds && selectedElementIds.Contains(ElementID))
                            {
                                // Grade, comment and the four user-defined strings are
                                // HTML-encoded when read; a NULL column stays null after encoding.
                                // Complete, DoesNotDoElement and IsRelatedGroup become false when
                                // NULL.
                                var markbookMain = new MarkbookMain()
                                {
                                    ElementCode = reader.IsDBNull(ordinals["ElementCode"]) ? null : reader.GetString(ordinals["ElementCode"]),
                                    ElementID = ElementID,
                                    Grade = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["Grade"]) ? null : reader.GetString(ordinals["Grade"])),
                                    Comment = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["Comment"]) ? null : reader.GetString(ordinals["Comment"])),
                                    TopLevelElementCode = reader.IsDBNull(ordinals["TopLevelElementCode"]) ? null : reader.GetString(ordinals["TopLevelElementCode"]),
                                    DateExpected = reader.IsDBNull(ordinals["DateExpected"]) ? (DateTime?)null : reader.GetDateTime(ordinals["DateExpected"]),
                                    DateSet = reader.IsDBNull(ordinals["DateSet"]) ? (DateTime?)null : reader.GetDateTime(ordinals["DateSet"]),
                                    DateMarked = reader.IsDBNull(ordinals["DateMarked"]) ? (DateTime?)null : reader.GetDateTime(ordinals["DateMarked"]),
                                    DateSubmitted = reader.IsDBNull(ordinals["DateSubmitted"]) ? (DateTime?)null : reader.GetDateTime(ordinals["DateSubmitted"]),
                                    ResubCount = reader.IsDBNull(ordinals["ResubmissionCount"]) ? 0 : reader.GetInt32(ordinals["ResubmissionCount"]),
                                    Points = reader.IsDBNull(ordinals["Points"]) ? (decimal?)null : reader.GetDecimal(ordinals["Points"]),
                                    ElementType = reader.IsDBNull(ordinals["ElementType"]) ? 0 : reader.GetInt32(ordinals["ElementType"]),
                                    Complete = !reader.IsDBNull(ordinals["Complete"]) && reader.GetBoolean(ordinals["Complete"]),
                                    DoesNotDoElement = !reader.IsDBNull(ordinals["DoesNotDoElement"]) && reader.GetBoolean(ordinals["DoesNotDoElement"]),
                                    UserDefinedDate1 = reader.IsDBNull(ordinals["UserDefinedDate1"]) ? (DateTime?)null : reader.GetDateTime(ordinals["UserDefinedDate1"]),
                                    UserDefinedDate2 = reader.IsDBNull(ordinals["UserDefinedDate2"]) ? (DateTime?)null : reader.GetDateTime(ordinals["UserDefinedDate2"]),
                                    UserDefinedStringShort1 = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["UserDefinedStringShort1"]) ? null : reader.GetString(ordinals["UserDefinedStringShort1"])),
                                    UserDefinedStringShort2 = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["UserDefinedStringShort2"]) ? null : reader.GetString(ordinals["UserDefinedStringShort2"])),
                                    UserDefinedStringLong1 = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["UserDefinedStringLong1"]) ? null : reader.GetString(ordinals["UserDefinedStringLong1"])),
                                    UserDefinedStringLong2 = HttpUtility.HtmlEncode(reader.IsDBNull(ordinals["UserDefinedStringLong2"]) ? null : reader.GetString(ordinals["UserDefinedStringLong2"])),
                                    UserDefinedCheck1 = reader.IsDBNull(ordinals["UserDefinedCheck1"]) ? (bool?)null : reader.GetBoolean(ordinals["UserDefinedCheck1"]),
                                    UserDefinedCheck2 = reader.IsDBNull(ordinals["UserDefinedCheck2"]) ? (bool?)null : reader.GetBoolean(ordinals["UserDefinedCheck2"]),
                                    MarkedByUserID = reader.IsDBNull(ordinals["UpdatedByUserID"]) ? (int?)null : reader.GetInt32(ordinals["UpdatedByUserID"]),
                                    MarkedByStaffUser = reader.IsDBNull(ordinals["UpdatedBy"]) ? null : reader.GetString(ordinals["UpdatedBy"]),
                                    UserDefinedNumeric1 = reader.IsDBNull(ordinals["UserDefinedNumeric1"]) ? (decimal?)null : reader.GetDecimal(ordinals["UserDefinedNumeric1"]),
                                    UserDefinedNumeric2 = reader.IsDBNull(ordinals["UserDefinedNumeric2"]) ? (decimal?)null : reader.GetDecimal(ordinals["UserDefinedNumeric2"]),
                                    EnrolmentElementID = reader.IsDBNull(ordinals["EnrolmentElementID"]) ? (int?)null : reader.GetInt32(ordinals["EnrolmentElementID"]),
                                    IsRelatedGroup = !reader.IsDBNull(ordinals["IsRelatedGroup"]) && reader.GetBoolean(ordinals["IsRelatedGroup"]),
                                    GroupId = reader.GetInt32(ordinals["GroupId"]),
                                    FeedbackStudent = reader.IsDBNull(ordinals["FeedbackStudent"]) ? null : reader.GetString(ordinals["FeedbackStudent"]),
                                    FeedbackStudentDateUpdated = reader.IsDBNull(ordinals["FeedbackStudentDateUpdated"]) ? (DateTime?)null : reader.GetDateTime(ordinals["FeedbackStudentDateUpdated"])
                                };
                                
                                // The entry goes into the list of the student whose reference this
                                // row carries.
                                studentMarkBook.MarkBookEntries.Add(markbookMain);
                            }
                        }
                    }
                }
            }
            // One StudentMarkBook per distinct student reference.
            return studentMarkBooks.Values.ToList();
        }

        /// <summary>
        /// Copies an enrolment element into a resubmission through the resubmit procedure with all
        /// twenty field values, then writes one audit row per field, inside one transaction. It
        /// returns a Result; only a blank updatedBy throws.
        /// </summary>
        public async Task<Result> Resubmit(int enrolmentElementId, bool complete, string grade, decimal? points, DateTime? dateMarked, string comment,
                    string updatedBy, int updatedByUserId, DateTime? userDefinedDate1, DateTime? userDefinedDate2, string userDefinedStringShort1,
                    string userDefinedStringShort2, string userDefinedStringLong1, string userDefinedStringLong2, string feedbackStudent,
                    bool? userDefinedCheck1, bool? userDefinedCheck2, decimal? userDefinedNumeric1, decimal? userDefinedNumeric2,
                    DateTime? dateExpected, DateTime? dateSubmitted, DateTime? dateSet, DateTime? feedbackStudentDateUpdated, string selectedYear,
                    int groupId, List<SystemGen> systemGenList)
        {
            if (string.IsNullOrWhiteSpace(updatedBy))
                throw new ArgumentException("UpdatedBy cannot be null or empty", nameof(updatedBy));

            // Fetch old values
            var oldValues = await GetEnrolmentElementById(enrolmentElementId);

            // The old values come from GetEnrolmentElementById, which reads on its own connection
            // before the transaction opens.
            bool isNew = false;
            // An unknown ID gives an empty dictionary, so every old value is set to null and the
            // audit rows are flagged as creations.
            if (oldValues == null || oldValues.Count == 0)
            {
                oldValues = new Dictionary<string, object>
                {
                    { "Complete", null },
                    { "Grade", null },
                    { "Points", null },
                    { "Comment", null },
                    { "UserDefinedStringShort1", null },
                    { "UserDefinedStringShort2", null },
                    { "UserDefinedStringLong1", null },
                    { "UserDefinedStringLong2", null },
                    { "UserDefinedCheck1", null },
                    { "UserDefinedCheck2", null },
                    { "UserDefinedNumeric1", null },
                    { "UserDefinedNumeric2", null },
                    { "DateMarked", null },
                    { "DateExpected", null },
                    { "DateSubmitted", null },
                    { "DateSet", null },
                    { "UserDefinedDate1", null },
                    { "UserDefinedDate2", null },
                    { "FeedbackStudent", null },
                    { "FeedbackStudentDateUpdated", null }
                };
                isNew = true;
            }

            // The keys must match the column names returned by GetEnrolmentElementById, because
            // the comparison below looks them up exactly, case included.
            var allNewValues = new Dictionary<string, object>
            {
                { "Complete", complete },
                { "Grade", grade },
                { "Points", points },
                { "Comment", comment },
                { "UserDefinedStringShort1", userDefinedStringShort1 },
                { "UserDefinedStringShort2", userDefinedStringShort2 },
                { "UserDefinedStringLong1", userDefinedStringLong1 },
                { "UserDefinedStringLong2", userDefinedStringLong2 },
                { "UserDefinedCheck1", userDefinedCheck1 },
                { "UserDefinedCheck2", userDefinedCheck2 },
                { "UserDefinedNumeric1", userDefinedNumeric1 },
                { "UserDefinedNumeric2", userDefinedNumeric2 },
                { "DateMarked", dateMarked },
                { "DateExpected", dateExpected },
                { "DateSubmitted", dateSubmitted },
                { "DateSet", dateSet },
                { "UserDefinedDate1", userDefinedDate1 },
                { "UserDefinedDate2", userDefinedDate2 }, 
                { "FeedbackStudent", feedbackStudent },
                { "FeedbackStudentDateUpdated", feedbackStudentDateUpdated }
            };

            // Which fields really changed?
            var changedFields = new List<(
                string FieldName,
                object OldValue,
                object NewValue,
                bool IsSystemGenerated,
                bool IsChanged
            )>();
            // Builds one audit candidate per new value, pairing it with its old value and with
            // whether the caller marked that field as system generated.
            foreach (var kvp in allNewValues)
            {
                // A key missing from the old values only breaks into an attached debugger; that
                // field then gets no audit row.
                if (!oldValues.ContainsKey(kvp.Key))
                {
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break();
                }
                else
                {

                    var oldVal = oldValues[kvp.Key];
                    var newVal = kvp.Value;

                    // Old values read from the database are DBNull.Value for NULL columns, not
                    // null, so a NULL column with a null new value counts as changed; a decimal 5
                    // against a decimal? 5 does not.
                    bool isChanged =
                        (oldVal == null && newVal != null) ||
                        (oldVal != null && !oldVal.Equals(newVal));

                    // A field name already in the list throws, which the outer flow does not
                    // catch, so the method fails before any database work.
                    if (changedFields.Where(
                        x => x.FieldName == kvp.Key).Any())
                    {
                        throw new Exception("Field exists");
                    }

                    // SingleOrDefault throws when two entries with IsSystemGenerated true name the
                    // same field, ignoring case.
                    var markbookItemToCheck = systemGenList?.SingleOrDefault(x => String.Equals(x.Field, kvp.Key, StringComparison.OrdinalIgnoreCase) && x.IsSystemGenerated == true);
                    // A field the caller did not list counts as user entered.
                    bool isSystemGenerated = markbookItemToCheck?.IsSystemGenerated == true ? true : false;

                    changedFields.Add((kvp.Key, oldVal, newVal, isSystemGenerated, isChanged));
                }
            }

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();
                using (var transaction = connection.BeginTransaction())
                {
                    try
                    {
                        // The procedure receives the element ID, the updater and every field as a
                        // parameter named after its key.
                        using (var command = new SqlCommand("sp_WebPlus_Markbook_EnrolmentElementResubUpdateCopy", connection, transaction))
                        {
                            command.CommandType = System.Data.CommandType.StoredProcedure;

                            command.Parameters.AddWithValue("@EnrolmentElementId", enrolmentElementId);
                            command.Parameters.AddWithValue("@UpdatedBy", updatedBy);
                            command.Parameters.AddWithValue("@UpdatedByUserID", updatedByUserId);

                            // Parameter names come from the dictionary keys, for example "@Grade";
                            // null values are sent as DBNull.
                            foreach (var kvp in allNewValues)
                            {
                                command.Parameters.AddWithValue("@" + kvp.Key, kvp.Value ?? DBNull.Value);
                            }

                            // Zero rows means nothing was copied, so the transaction is rolled
                            // back and no audit rows are written.
                            var rowsAffected = await command.ExecuteNonQueryAsync();
                            if (rowsAffected == 0)
                            {
                                transaction.Rollback();
                                return new Result { Success = false, Error = "No rows were updated." };
                            }
                        }

                        // One audit row is written for each entry in changedFields.
                        foreach (var field in changedFields)
                        {
                            // A DBNull old value gives an empty string through ToString, so a NULL
                            // column is audited as "".
                            var oldValueToString = field.OldValue?.ToString() ?? "";
                            var newValueToString = field.NewValue?.ToString() ?? ""; ;
                            // Every field shares the same new-row flag, and the resubmission flag
                            // is true for all of them.
                            var auditResult = await SaveMarkbookAudit(updatedByUserId, selectedYear, field.FieldName, oldValueToString, newValueToString, enrolmentElementId, groupId, isNew, field.IsSystemGenerated, true, connection, transaction);
                            // A failed audit rolls back the copy as well and returns the audit's
                            // own failure Result.
                            if (!auditResult.Success)
                            {
                                transaction.Rollback();
                                return auditResult;
                            }
                        }

                        transaction.Commit();
                        return new Result { Success = true };
                    }
                    catch (Exception ex)
                    {
                        // Any exception rolls back and is reported through the Result instead of
                        // being rethrown.
                        transaction.Rollback();
                        return new Result { Success = false, Error = "An error occurred: " + ex.Message };
                    }
                }
            }
        }

        // Retrieves a single EnrolmentElement row by its primary key ID.
        // Returns an empty dictionary if not found.
        public async Task<Dictionary<string, object>> GetEnrolmentElementById(int enrolmentElementId)
        {
            // Returns the row as a dictionary from column name to value, with NULL columns stored
            // as DBNull.Value.
            var result = new Dictionary<string, object>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();
                using (var command = new SqlCommand(
                    @"SELECT [ID]
                                      ,[OGP_EnrolmentID]
                                      ,[OGP_ElementID]
                                      ,[Complete]
                                      ,[Grade]
                                      ,[Points]
                                      ,[DateSet]
                                      ,[DateExpected]
                                      ,[DateMarked]
                                      ,[Comment]
                                      ,[DoesNotDoElement]
                                      ,[UpdatedBy]
                                      ,[UpdatedWhen]
                                      ,[DateSubmitted]
                                      ,[UserDefinedDate1]
                                      ,[UserDefinedDate2]
                                      ,[UserDefinedStringShort1]
                                      ,[UserDefinedStringShort2]
                                      ,[UserDefinedStringLong1]
                                      ,[UserDefinedStringLong2]
                                      ,[UserDefinedCheck1]
                                      ,[UserDefinedCheck2]
                                      ,[UserDefinedNumeric1]
                                      ,[UserDefinedNumeric2]
                                      ,[UpdatedByUserID]
                                      ,[FeedbackStudent]
                                      ,[FeedbackStudentDateUpdated]
                                FROM [OGP_EnrolmentElement] WHERE [ID] = @enrolmentElementId",
                    connection))
                {
                    command.Parameters.Add("@enrolmentElementId", System.Data.SqlDbType.Int).Value = enrolmentElementId;

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        if (await reader.ReadAsync())
                        {
                            // Column names become the keys exactly as the query returns them, for
                            // example "DateMarked".
                            for (int i = 0; i < reader.FieldCount; i++)
                            {
                                result[reader.GetName(i)] = reader.GetValue(i);
                            }
                        }
                    }
                }
            }

            return result;
        }

        // Retrieves the non-obsolete groups for a given academic year, optionally limited to one group.
        public async Task<List<GroupDto>> GetGroupsByAcademicYear(string academicYearId, int? groupId)
        {
            // Returns the groups of one academic year whose RecordStatus is not 'obsolete'. When
            // groupId is given, at most that one group is returned.
            var groups = new List<GroupDto>();

            using (var connection = new SqlConnection(_ConnectionString))
            {
                await connection.OpenAsync();

                using (var command = new SqlCommand(@"
                    SELECT [ID],
                        [OGP_GroupCode],
                        [OGP_GroupTitle]
                    FROM [dbo].[OGP_Group]
                    WHERE [AcademicYearID] = @AcademicYearID
                    AND (@GroupID IS NULL OR [ID] = @GroupID) 
                    and RecordStatus <> 'obsolete'
                ", connection))
                {
                    command.Parameters.Add("@AcademicYearID", System.Data.SqlDbType.VarChar, 50).Value = academicYearId;
                    // A null groupId is sent as NULL, which makes the "@GroupID IS NULL" test true
                    // and keeps every group of the year.
                    command.Parameters.Add("@GroupID", System.Data.SqlDbType.Int).Value = groupId ?? (object)DBNull.Value;

                    using (SqlDataReader reader = await command.ExecuteReaderAsync())
                    {
                        var ordinals = Helpers.OrdinalCache.GetColumnOrdinals(reader);
                        while (await reader.ReadAsync())
                        {
                            var p = new GroupDto()
                            {
                                ID = reader.GetInt32(ordinals["ID"]),
                                OGP_GroupCode = reader.IsDBNull(ordinals["OGP_GroupCode"]) ? null : reader.GetString(ordinals["OGP_GroupCode"]),
                                OGP_GroupTitle = reader.IsDBNull(ordinals["OGP_GroupTitle"]) ? null : reader.GetString(ordinals["OGP_GroupTitle"])
                            };

                            // Add the element to the list
                            groups.Add(p);
                        }
                    }
                }
            }
            return groups;
        }

        /// <summary>
        /// Minimal group row: ID, code and title.
        /// </summary>
        public class GroupDto
        {
            public int ID { get; set; }
            public string OGP_GroupCode { get; set; }
            public string OGP_GroupTitle { get; set; }
        }

        /// <summary>
        /// Student details for a markbook row, including the completion description and the
        /// enrolment ID when there is one.
        /// </summary>
        public class StudentDetails
        {
            public string StudentRef { get; set; }
            public string Surname { get; set; }
            public string Forenames { get; set; }
            public string CompletionDescription { get; set; }
            public int? EnrolmentID { get; set; }
            
        }

        /// <summary>
        /// Caller's mark that a named field was filled by the system rather than typed; Resubmit
        /// matches Field to its field names ignoring case.
        /// </summary>
        public class SystemGen
        {
            public string Field { get; set; }
            public bool IsSystemGenerated { get; set; }
        }

        /// <summary>
        /// One student's values for one element, used both by the grade grid and by resubmission
        /// reads.
        /// </summary>
        public class MarkbookMain
        {
            public int? EnrolmentElementID { get; set; }
            public string ElementCode { get; set; }
            public int ElementID { get; set; }
            public string Grade { get; set; }
            public string Comment { get; set; }
            public int? ElementType { get; set; }
            public bool Complete { get; set; }
            public string TopLevelElementCode { get; set; }
            public bool DoesNotDoElement { get; set; }
            public decimal? Points { get; set; }
            public DateTime? DateExpected { get; set; }
            public DateTime? DateSet { get; set; }
            public DateTime? DateSubmitted { get; set; }
            public DateTime? DateMarked { get; set; }
            public int ResubCount { get; set; }
            public DateTime? UserDefinedDate1 { get; set; }
            public DateTime? UserDefinedDate2 { get; set; }
            public string UserDefinedStringShort1 { get; set; }
            public string UserDefinedStringShort2 { get; set; }
            public string UserDefinedStringLong1 { get; set; }
            public string UserDefinedStringLong2 { get; set; }
            public bool? UserDefinedCheck1 { get; set; }
            public bool? UserDefinedCheck2 { get; set; }
            public decimal? UserDefinedNumeric1 { get; set; }
            public decimal? UserDefinedNumeric2 { get; set; }
            public int? MarkedByUserID { get; set; }
            public int GroupId { get; set; }
            public string MarkedByStaffUser { get; set; }
            public DateTime? DateUpdated { get; set; }
            public bool IsRelatedGroup { get; set; }
            public string FeedbackStudent { get; set; }
            public DateTime? FeedbackStudentDateUpdated { get; set; }
        }


        /// <summary>
        /// Display settings for one markbook field: display name, abbreviation, category, order and
        /// its visibility per element type.
        /// </summary>
        public class EnrolmentElementFieldDisplay
        {
            public string FieldName { get; set; }
            public string FieldDisplayName { get; set; }
            public string Abbr { get; set; }
            public int CategoryID { get; set; }
            public string Category { get; set; }
            public int OrderBy { get; set; }
            public List<ElementTypeFieldDisplay> ElementTypeFieldDisplay { get; set; }
        }

        /// <summary>
        /// Whether a field is visible for one element type.
        /// </summary>
        public class ElementTypeFieldDisplay
        {
            public string FieldName { get; set; }
            public int ElementTypeID { get; set; }
            public bool Visible { get; set; }
        }

        /// <summary>
        /// A cell's computed completion and grade together with the system marking date.
        /// </summary>
        public class DynamicCriteriaResult
        {
            public int EnrolmentId { get; set; }
            public int ElementId { get; set; }
            public bool Complete { get; set; }
            public string Grade { get; set; }
            public DateTime DateMarkedSystem { get; set; }
        }

        /// <summary>
        /// Inputs for the dynamic-grade procedure: which cell was ticked, which levels to calculate
        /// and the group it belongs to.
        /// </summary>
        public class DynamicGradeDataRequest
        {
            public int EnrolmentID { get; set; }
            public int ElementID { get; set; }
            public bool CalcAssessment { get; set; }
            public bool CalcUnit { get; set; }
            public int GroupId { get; set; } // groupId
        }

        /// <summary>
        /// Holds the same columns that GetDynamicGradeResultsAsync reads from the procedure's rows:
        /// parent element, old tick, old grade and new grade.
        /// </summary>
        public class DynamicGradeResult
        {
            public int ParentElementID { get; set; }
            public bool CompleteOld { get; set; }
            public string GradeOld { get; set; }
            public string GradeNew { get; set; }
        }
    }
}
