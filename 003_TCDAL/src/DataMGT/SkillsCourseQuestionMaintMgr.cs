/*
 * Reads, writes and copies course-specific skills questions in SQL Server, and loads two
 * per-course question reports. Each method opens its own SqlConnection from the base class's
 * _ConnectionString, runs one parameterized statement or stored procedure, and maps the rows into
 * DTOs. The only state the methods share is that connection string and, for one report, the
 * inherited _TimeoutSeconds. The list methods throw on bad input, and the copy method catches its
 * errors and reports them through AjaxResult. Copying runs a single T-SQL batch that duplicates
 * questions under another course and writes one audit row per copy inside its own transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DTO;


namespace TC.DAL.DataMGT
{
    /// <summary>
    /// The base class builds _ConnectionString from the session parameters, and every method here
    /// depends on it.
    /// </summary>
    public class SkillsCourseQuestionMaintMgr : BaseMGR
    {
        public SkillsCourseQuestionMaintMgr(DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // A null or empty connection string fails at construction, so no method can later
            // reach SqlConnection without one.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// Returns only the non-obsolete questions of one course, in the reduced row shape used
        /// when choosing questions to copy. A course with no questions yields Success true and an
        /// empty list, and database errors propagate to the caller.
        /// </summary>
        public SkillsCourseQuestionCopyMaintListDTO GetAllCopyGrid(int courseID)
        {
            var result = new SkillsCourseQuestionCopyMaintListDTO();
            // The guard runs before any connection is opened, so a course ID of 0 or a negative ID
            // throws without touching the database.
            if (courseID < 1)
            {
                throw new Exception("courseID cannot be less than 1");
            }
            var newList = new List<SkillsCourseQuestionCopyMaintDTO>();
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                // The INNER JOIN drops any question whose SkillsAnswerTypeID has no
                // SkillsAnswerType row. With no ORDER BY, row order is not guaranteed, and OrderBy
                // is returned so the caller can sort.
                string sql = @"
                          SELECT [SCQ].[ID],
                               [SCQ].[Description],
                               [SCQ].[OrderBy],
                               [SAT].[Description] AS [SkillsAnswerTypeDesc]
                          FROM [SkillsCourseQuestion] [SCQ]
                          INNER JOIN [SkillsAnswerType] [SAT] ON [SCQ].[SkillsAnswerTypeID] = [SAT].[ID]
                          WHERE SCQ.courseID = @courseID and SCQ.IsObsolete = 0
                        ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.Parameters.AddWithValue("@courseID", courseID);
                    using (var dr = cmd.ExecuteReader())
                    {
                        // Success is set as soon as the reader opens, so an empty result still
                        // counts as success.
                        result.Success = true;
                        while (dr.Read())
                        {
                            // Convert.ToInt32 throws if ID or OrderBy is NULL, while a NULL
                            // description becomes an empty string through DBNull's ToString.
                            var item = new SkillsCourseQuestionCopyMaintDTO
                            {
                                ID = Convert.ToInt32(dr["ID"]),
                                Description = dr["Description"].ToString(),
                                OrderBy = Convert.ToInt32(dr["OrderBy"]),
                                SkillsAnswerTypeDesc = dr["SkillsAnswerTypeDesc"].ToString(),
                            };
                            newList.Add(item);
                        }
                    }
                }
            }
            result.SkillsCourseQuestionList = newList;
            return result;
        }

        /// <summary>
        /// Returns every question of the course, obsolete ones included, with an InUse flag that is
        /// true when any student answer references the question.
        /// </summary>
        public SkillsCourseQuestionMaintListDTO GetAll(int courseID)
        {
            var result = new SkillsCourseQuestionMaintListDTO();
            if (courseID < 1)
            {
                throw new Exception("courseID cannot be less than 1");
            }
            var newList = new List<SkillsCourseQuestionMaintDTO>();
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                // The DISTINCT subquery reduces many answers to one row per question, so the LEFT
                // JOIN cannot repeat question rows. For example, a question with 30 answers
                // appears once with InUse 1, and one with no answers gets NULL from the join and
                // InUse 0. The join to Course also drops questions whose CourseID has no Course
                // row.
                string sql = @"
                          SELECT [SCQ].[ID],
                                 [SCQ].[SkillsAnswerTypeID],
                                 [SCQ].[CourseID],
                                 [SCQ].[Description],
                                 [SCQ].[OrderBy],
                                 [SCQ].[IsObsolete],
                                 [SAT].[Description] AS [SkillsAnswerTypeDesc],
                                 CASE WHEN [SCSA].[SkillsCourseQuestionID] IS NOT NULL THEN CAST(1 AS BIT) ELSE CAST(0 AS BIT) END AS [InUse]
                            FROM [SkillsCourseQuestion] [SCQ]
                            INNER JOIN [SkillsAnswerType] [SAT] ON [SCQ].[SkillsAnswerTypeID] = [SAT].[ID]
                            INNER JOIN [Course] [C] ON [SCQ].[CourseID] = [C].[ID]
                            LEFT JOIN (
                                    SELECT DISTINCT [SkillsCourseQuestionID]
                                    FROM [SkillsCourseStudentAnswer]
                                ) AS [SCSA] ON [SCQ].[ID] = [SCSA].[SkillsCourseQuestionID]
                            where SCQ.courseID = @courseID 
                        ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.Parameters.AddWithValue("@courseID", courseID);
                    using (var dr = cmd.ExecuteReader())
                    {
                        result.Success = true;
                        while (dr.Read())
                        {
                            var item = new SkillsCourseQuestionMaintDTO
                            {
                                ID = Convert.ToInt32(dr["ID"]),
                                SkillsAnswerTypeID = Convert.ToInt32(dr["SkillsAnswerTypeID"]),
                                Description = dr["Description"].ToString(),
                                OrderBy = Convert.ToInt32(dr["OrderBy"]),
                                IsObsolete = Convert.ToBoolean(dr["IsObsolete"]),
                                InUse = Convert.ToBoolean(dr["InUse"]),
                                SkillsAnswerTypeDesc = dr["SkillsAnswerTypeDesc"].ToString(),
                                CourseID = Convert.ToInt32(dr["CourseID"])
                            };
                            newList.Add(item);
                        }
                    }
                }
            }
            result.SkillsCourseQuestionList = newList;
            return result;
        }

        /// <summary>
        /// Inserts one question and returns its new identity from SCOPE_IDENTITY, which SQL Server
        /// returns as a decimal, hence the conversion to int. dto.ID is not read, and no course or
        /// range checks run here.
        /// </summary>
        public int CreateSkillsCourseQuestion(SkillsCourseQuestionMaintDTO dto)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                string sql = @"
                            INSERT INTO [dbo].[SkillsCourseQuestion] (
                                [SkillsAnswerTypeID],
                                [CourseID],
                                [Description],
                                [OrderBy],
                                [IsObsolete]
                            ) VALUES (
                                @SkillsAnswerTypeID,
                                @CourseID,
                                @Description,
                                @OrderBy,
                                @IsObsolete
                            );
                            SELECT SCOPE_IDENTITY();
                        ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", dto.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@CourseID", dto.CourseID);
                    cmd.Parameters.AddWithValue("@Description", dto.Description);
                    cmd.Parameters.AddWithValue("@OrderBy", dto.OrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", dto.IsObsolete);

                    return Convert.ToInt32(cmd.ExecuteScalar());
                }
            }
        }

        /// <summary>
        /// Overwrites every editable column, CourseID included, of the row whose ID is dto.ID. It
        /// returns false when no row has that ID.
        /// </summary>
        public bool UpdateSkillsCourseQuestion(SkillsCourseQuestionMaintDTO dto)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                string sql = @"
                            UPDATE [dbo].[SkillsCourseQuestion]
                            SET [SkillsAnswerTypeID] = @SkillsAnswerTypeID,
                                [CourseID] = @CourseID,
                                [Description] = @Description,
                                [OrderBy] = @OrderBy,
                                [IsObsolete] = @IsObsolete
                            WHERE [ID] = @ID
                        ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.Parameters.AddWithValue("@ID", dto.ID);
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", dto.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@CourseID", dto.CourseID);
                    cmd.Parameters.AddWithValue("@Description", dto.Description);
                    cmd.Parameters.AddWithValue("@OrderBy", dto.OrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", dto.IsObsolete);

                    return cmd.ExecuteNonQuery() > 0;
                }
            }
        }

        /// <summary>
        /// Hard-deletes by ID and returns true only if a row was removed. It makes no InUse check
        /// of its own, so whether a referenced question can be deleted is left to the database.
        /// </summary>
        public bool DeleteSkillsCourseQuestion(int id)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                string sql = @"
                DELETE FROM [dbo].[SkillsCourseQuestion] WHERE [ID] = @ID
            ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.Parameters.AddWithValue("@ID", id);
                    return cmd.ExecuteNonQuery() > 0;
                }
            }
        }


        /// <summary>
        /// Copies the given questions into newCourseId and reports the outcome as an AjaxResult
        /// instead of throwing. An empty ID array returns at once, before any connection is opened.
        /// </summary>
        public AjaxResult CopySkillsCourseQuestionsByIds(int[] skillsCourseQuestionsIDs, int newCourseId, string auditBy)
        {

            if (skillsCourseQuestionsIDs.Length == 0)
                return new AjaxResult(false, "No ID's to copy");

            try
            {
                using (var sqlConn = new SqlConnection(_ConnectionString))
                {

                    sqlConn.Open();

                    try
                    {
                        // The IDs travel as one comma-separated string that STRING_SPLIT unpacks
                        // on the server; {4, 9, 12} becomes "4,9,12". IDs that match no question
                        // are skipped by the IN filter.
                        string idList = string.Join(",", skillsCourseQuestionsIDs);

                        // MERGE with ON 1 = 0 never matches, so every source row is inserted.
                        // Unlike INSERT…SELECT, MERGE's OUTPUT can return src.ID next to
                        // INSERTED.ID, which pairs each copy with its original. Source rows are
                        // not filtered on IsObsolete. Every copy gets the same OrderBy, one above
                        // the target course's current maximum (1 for an empty course), and
                        // IsObsolete 0. The cursor then writes one AuditTrail row per pair, and
                        // any error rolls back the whole batch and rethrows to the client.
                        var sql = @"
                            BEGIN TRANSACTION;

                                    BEGIN TRY
                                        DECLARE @InsertedRows TABLE (NewID int, OriginalID int);
                                        DECLARE @MaxOrderBy INT;
                                        DECLARE @CurrentNewID int, @CurrentOriginalID int, @AuditDescription NVARCHAR(500);
                                        SELECT @MaxOrderBy = COALESCE(MAX(OrderBy), 0) FROM dbo.SkillsCourseQuestion WHERE CourseID = @NewCourseID;

                                        MERGE INTO dbo.SkillsCourseQuestion AS tgt
                                        USING (SELECT ID, SkillsAnswerTypeID, Description FROM dbo.SkillsCourseQuestion
                                               WHERE ID IN (SELECT value FROM STRING_SPLIT(@IDListCsv, ','))) AS src
                                        ON 1 = 0
                                        WHEN NOT MATCHED THEN
                                            INSERT (SkillsAnswerTypeID, CourseID, Description, OrderBy, IsObsolete)
                                            VALUES (src.SkillsAnswerTypeID, @NewCourseID, src.Description, @MaxOrderBy+1, 0)
                                        OUTPUT INSERTED.ID, src.ID INTO @InsertedRows(NewID, OriginalID);

                                        

                                        DECLARE ID_Cursor CURSOR FOR
                                        SELECT NewID, OriginalID FROM @InsertedRows;

                                        OPEN ID_Cursor;

                                        FETCH NEXT FROM ID_Cursor INTO @CurrentNewID, @CurrentOriginalID;

                                        WHILE @@FETCH_STATUS = 0
                                        BEGIN
                                            SET @AuditDescription = 'Row copied with New ID: ' + CAST(@CurrentNewID AS NVARCHAR(50)) + '; Copied from Original ID: ' + CAST(@CurrentOriginalID AS NVARCHAR(50));
        
                                            INSERT INTO dbo.AuditTrail (AuditDate, AuditBy, AuditChange, TableName, RowID, RowDescription, FieldName, OldValue, NewValue, OldValueDescription, NewValueDescription)
                                            VALUES (GETDATE(), @AuditBy, 'INSERT', 'SkillsCourseQuestion', CAST(@CurrentNewID AS VARCHAR(100)), @AuditDescription, '', CAST(@CurrentOriginalID AS VARCHAR(100)), CAST(@CurrentOriginalID AS VARCHAR(100)),'Old ID: '+ CAST(@CurrentOriginalID AS VARCHAR(100)), 'New ID: '+CAST(@CurrentNewID AS NVARCHAR(50)));

                                            FETCH NEXT FROM ID_Cursor INTO @CurrentNewID, @CurrentOriginalID;
                                        END;

                                        CLOSE ID_Cursor;
                                        DEALLOCATE ID_Cursor;

                                        COMMIT TRANSACTION;
                                    END TRY
                                    BEGIN CATCH
                                        ROLLBACK TRANSACTION;
                                        THROW
                                    END CATCH;

                                    ";

                        using (var cmd = new SqlCommand(sql, sqlConn))
                        {
                            cmd.Parameters.AddWithValue("@IDListCsv", idList);
                            cmd.Parameters.AddWithValue("@NewCourseID", newCourseId);
                            // The auditor name is stored upper-cased. A null auditBy throws here,
                            // outside the SqlException handler, and ends up as the generic
                            // unknown-error result.
                            cmd.Parameters.AddWithValue("@AuditBy", auditBy.ToUpper());

                            // ExecuteNonQuery adds up the rows of both inserts. Each copied
                            // question contributes one SkillsCourseQuestion row and one AuditTrail
                            // row, so copying 3 IDs normally reports 6.
                            int numRowsAffected = cmd.ExecuteNonQuery();
                            // Zero means no ID matched a question, so nothing was inserted or
                            // audited.
                            if (numRowsAffected == 0)
                                return (new AjaxResult(false, "No rows have been updated"));

                            // Halving the count assumes one question row and one audit row per
                            // copy. If 3 IDs are passed and one does not exist, 4 rows are
                            // affected and 4 / 2 = 2, not 3, so this reports a partial copy even
                            // though the two found questions were already committed.
                            if (numRowsAffected / 2 != skillsCourseQuestionsIDs.Length)
                            {
                                return new AjaxResult(false, "Not all IDs copied");
                            }

                            return (new AjaxResult(true, "Copied Successfully"));
                        }
                    }
                    catch (SqlException ex)
                    {
                        // After ROLLBACK, THROW re-raises the original error, so a message naming
                        // UQ_SkillsCourseQuestion reaches this handler and becomes the duplicate
                        // message. Nothing from the batch remains.
                        if (ex.Message.Contains("UQ_SkillsCourseQuestion"))
                            return (new AjaxResult(false, "Course question(s) already exists!"));
                        else
                            return (new AjaxResult(false, "SQL Exception"));
                    }
                }
            }
            catch (SqlException)
            {
                // SqlExceptions that reach this outer handler come from opening the connection,
                // because those raised while executing are caught by the inner handler.
                return (new AjaxResult(false, "Connection issues"));
            }
            catch (Exception)
            {
                return (new AjaxResult(false, "Unknown error copying question"));
            }
        }

        /// <summary>
        /// Runs the cross-college report procedure and maps Question plus ten nullable Period
        /// columns. The direct (decimal?) cast unboxes, so a Period column returned as any SQL type
        /// other than decimal or numeric throws InvalidCastException. It uses the default command
        /// timeout and lets exceptions propagate.
        /// </summary>
        public List<SkillsCourseQueReportingDTO> GetReportingByCourse(int courseId)
        {
            var items = new List<SkillsCourseQueReportingDTO>();
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                using (var cmd = new SqlCommand("sp_WebPlus_Skills_Reporting_ByCourse_CrossCollegeQu", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@CourseID", courseId);
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            var item = new SkillsCourseQueReportingDTO
                            {
                                Question = reader["Question"].ToString(),
                                Period01 = reader["Period01"] != DBNull.Value ? (decimal?)reader["Period01"] : null,
                                Period02 = reader["Period02"] != DBNull.Value ? (decimal?)reader["Period02"] : null,
                                Period03 = reader["Period03"] != DBNull.Value ? (decimal?)reader["Period03"] : null,
                                Period04 = reader["Period04"] != DBNull.Value ? (decimal?)reader["Period04"] : null,
                                Period05 = reader["Period05"] != DBNull.Value ? (decimal?)reader["Period05"] : null,
                                Period06 = reader["Period06"] != DBNull.Value ? (decimal?)reader["Period06"] : null,
                                Period07 = reader["Period07"] != DBNull.Value ? (decimal?)reader["Period07"] : null,
                                Period08 = reader["Period08"] != DBNull.Value ? (decimal?)reader["Period08"] : null,
                                Period09 = reader["Period09"] != DBNull.Value ? (decimal?)reader["Period09"] : null,
                                Period10 = reader["Period10"] != DBNull.Value ? (decimal?)reader["Period10"] : null,
                            };
                            items.Add(item);
                        }
                    }
                }
            }
            return items;
        }

        /// <summary>
        /// Gives the same row shape from the course-only report procedure. It applies the inherited
        /// _TimeoutSeconds, and Convert.ToDecimal accepts any numeric column type.
        /// </summary>
        public List<SkillsCourseQueReportingDTO> LoadSkillsCourseQuestionReport(int courseId)
        {
            var questionsList = new List<SkillsCourseQueReportingDTO>();
            try
            {
                using (var conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand query = new SqlCommand("sp_WebPlus_Skills_Reporting_ByCourse_CourseQu", conn))
                    {
                        query.CommandTimeout = _TimeoutSeconds;
                        query.CommandType = CommandType.StoredProcedure;
                        query.Parameters.Add(new SqlParameter("@CourseID", courseId));

                        conn.Open();
                        using (SqlDataReader dr = query.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                var item = new SkillsCourseQueReportingDTO()
                                {
                                    Question = dr["Question"].ToString(),
                                    Period01 = dr.IsDBNull(dr.GetOrdinal("Period01")) ? (decimal?)null : Convert.ToDecimal(dr["Period01"]),
                                    Period02 = dr.IsDBNull(dr.GetOrdinal("Period02")) ? (decimal?)null : Convert.ToDecimal(dr["Period02"]),
                                    Period03 = dr.IsDBNull(dr.GetOrdinal("Period03")) ? (decimal?)null : Convert.ToDecimal(dr["Period03"]),
                                    Period04 = dr.IsDBNull(dr.GetOrdinal("Period04")) ? (decimal?)null : Convert.ToDecimal(dr["Period04"]),
                                    Period05 = dr.IsDBNull(dr.GetOrdinal("Period05")) ? (decimal?)null : Convert.ToDecimal(dr["Period05"]),
                                    Period06 = dr.IsDBNull(dr.GetOrdinal("Period06")) ? (decimal?)null : Convert.ToDecimal(dr["Period06"]),
                                    Period07 = dr.IsDBNull(dr.GetOrdinal("Period07")) ? (decimal?)null : Convert.ToDecimal(dr["Period07"]),
                                    Period08 = dr.IsDBNull(dr.GetOrdinal("Period08")) ? (decimal?)null : Convert.ToDecimal(dr["Period08"]),
                                    Period09 = dr.IsDBNull(dr.GetOrdinal("Period09")) ? (decimal?)null : Convert.ToDecimal(dr["Period09"]),
                                    Period10 = dr.IsDBNull(dr.GetOrdinal("Period10")) ? (decimal?)null : Convert.ToDecimal(dr["Period10"]),
                                };
                                questionsList.Add(item);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a missing column or a conversion error, is rethrown with
                // a message prefix, and the original exception is kept as InnerException.
                throw new Exception("Error loading course question report: " + ex.Message, ex);
            }
            return questionsList;
        }
    }
}
