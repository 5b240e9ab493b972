/*
 * Maintains the global SkillsQuestion table, which has no course column. One query lists every
 * question with its answer type description and an InUse flag, and three commands insert, update
 * and hard-delete a single row. Each method opens its own connection from the base class's
 * _ConnectionString and runs one parameterized statement, and no other state is shared.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using TC.DAL.DataMGT.DTO;
namespace TC.DAL.DataMGT
{
    public class SkillsQuestionMaintMgr : BaseMGR
    {
        public SkillsQuestionMaintMgr(DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // A null or empty connection string fails at construction instead of at the first
            // query.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }
        /// <summary>
        /// Returns all questions, obsolete ones included, with no filter and no ORDER BY. Success
        /// is set once the reader opens, so an empty table gives Success true and an empty list.
        /// </summary>
        public SkillsQuestionMaintListDTO GetAll()
        {
            var result = new SkillsQuestionMaintListDTO();
            var newList = new List<SkillsQuestionMaintDTO>();
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                // DISTINCT keeps one row per answered question, so the LEFT JOIN cannot repeat
                // questions. A question answered 12 times still yields one row with InUse 1, and
                // an unanswered one gets NULL and InUse 0. Questions whose answer type is missing
                // are dropped by the INNER JOIN.
                string sql = @"
                          SELECT sq.[ID]
                              ,sq.[SkillsAnswerTypeID]
                              ,sat.[Description] as [SkillsAnswerTypeDesc]
                              ,sq.[Description]
                              ,sq.[OrderBy]
                              ,sq.[IsObsolete] 
							  ,CASE WHEN sa.SkillsQuestionID IS NOT NULL THEN CAST(1 AS BIT) ELSE CAST(0 AS BIT) END AS [InUse]
                          FROM [dbo].[SkillsQuestion] sq
                          INNER JOIN [dbo].[SkillsAnswerType] sat ON sat.ID = sq.SkillsAnswerTypeID
						  LEFT JOIN (SELECT DISTINCT scsa.SkillsQuestionID
										FROM [dbo].SkillsStudentAnswer scsa
									) sa ON sa.SkillsQuestionID = sq.id
                        ";
                using (var cmd = new SqlCommand(sql, conn))
                {
                    using (var dr = cmd.ExecuteReader())
                    {
                        result.Success = true;
                        while (dr.Read())
                        {
                            // The Description and OrderBy columns map to SkillsQuestionDesc and
                            // SkillsQuestionOrderBy, the same DTO members the write methods bind,
                            // so a DTO read here can be passed straight back to them.
                            var item = new SkillsQuestionMaintDTO
                            {
                                ID = Convert.ToInt32(dr["ID"]),
                                SkillsAnswerTypeID = Convert.ToInt32(dr["SkillsAnswerTypeID"]),
                                SkillsAnswerTypeDesc = dr["SkillsAnswerTypeDesc"].ToString(),
                                SkillsQuestionDesc = dr["Description"].ToString(),
                                SkillsQuestionOrderBy = Convert.ToInt32(dr["OrderBy"]),
                                SkillsQuestionIsObsolete = Convert.ToBoolean(dr["IsObsolete"]),
                                InUse = Convert.ToBoolean(dr["InUse"]),
                            };
                            newList.Add(item);
                        }
                    }
                }
            }
            result.SkillsQuestionList = newList;
            return result;
        }

        /// <summary>
        /// Returns the new row's identity from SCOPE_IDENTITY, converted from the decimal SQL
        /// Server returns. skillsQuestion.ID is not read.
        /// </summary>
        public int AddSkillsQuestion(SkillsQuestionMaintDTO skillsQuestion)
        {
            string query = @"
                    INSERT INTO [dbo].[SkillsQuestion] 
                    ([SkillsAnswerTypeID], [Description], [OrderBy], [IsObsolete])
                    VALUES (@SkillsAnswerTypeID, @Description, @OrderBy, @IsObsolete);
                    SELECT SCOPE_IDENTITY();
                ";

            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                using (var cmd = new SqlCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", skillsQuestion.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@Description", skillsQuestion.SkillsQuestionDesc);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsQuestion.SkillsQuestionOrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsQuestion.SkillsQuestionIsObsolete);
                    return Convert.ToInt32(cmd.ExecuteScalar());
                }
            }
        }
        /// <summary>
        /// Overwrites every editable column of the row whose ID matches, and returns false when no
        /// row has that ID.
        /// </summary>
        public bool UpdateSkillsQuestion(SkillsQuestionMaintDTO skillsQuestion)
        {
            string query = @"
                    UPDATE [dbo].[SkillsQuestion]
                    SET [SkillsAnswerTypeID] = @SkillsAnswerTypeID,
                        [Description] = @Description,
                        [OrderBy] = @OrderBy,
                        [IsObsolete] = @IsObsolete
                    WHERE [ID] = @ID
                ";

            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                using (var cmd = new SqlCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@ID", skillsQuestion.ID);
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", skillsQuestion.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@Description", skillsQuestion.SkillsQuestionDesc);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsQuestion.SkillsQuestionOrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsQuestion.SkillsQuestionIsObsolete);
                    return cmd.ExecuteNonQuery() > 0;
                }
            }
        }
        /// <summary>
        /// Hard-deletes by ID with no InUse check of its own, and returns true only if a row was
        /// removed.
        /// </summary>
        public bool DeleteSkillsQuestion(int skillsQuestionID)
        {
            string query = "DELETE FROM [dbo].[SkillsQuestion] WHERE [ID] = @ID";
            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                using (var cmd = new SqlCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@ID", skillsQuestionID);
                    return cmd.ExecuteNonQuery() > 0;
                }
            }
        }
    }
}
