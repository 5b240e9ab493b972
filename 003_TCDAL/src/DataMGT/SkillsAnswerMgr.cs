/*
 * Reads, adds, updates and deletes rows of the SkillsAnswer table on SQL Server, using the
 * connection string held by the base manager. Each method opens its own connection and disposes it
 * on return, so calls share nothing but that string. The listing joins each answer to its type and
 * marks it in use when any student or course-student answer refers to it. Adding returns the new
 * identity or -1; update and delete succeed only when exactly one row changed.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Web;
using System.Web.UI.WebControls;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using TC.DALHelpers;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT
{
    public class SkillsAnswerMgr : BaseMGR
    {
        public SkillsAnswerMgr(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // Failing here stops a manager from being built without a connection string, so the
            // methods below never check for one.
            if (string.IsNullOrEmpty(_ConnectionString))
                throw new Exception("Missing Connection String");
        }


        /// <summary>
        /// Success is set once the reader opens, so an empty table still gives Success true with an
        /// empty list; database errors propagate instead of being caught.
        /// </summary>
        public SkillsAnswerMaintListDTO GetAll()
        {
            var result = new SkillsAnswerMaintListDTO();
            var SkillsAnswerList = new List<SkillsAnswerMaintDTO>();

            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                // The DISTINCT subqueries reduce many student rows to one row per answer ID, so
                // the LEFT JOINs never duplicate an answer. For example, answer 7 referenced by
                // three SkillsStudentAnswer rows still comes back once, with InUse 1. The INNER
                // JOIN drops answers whose type row is missing. There is no ORDER BY.
                string sql = @"
                            SELECT sa.[ID] as [SkillsAnswerID]
                              ,[SkillsAnswerTypeID]
	                          ,[sat].[Description] as SkillsAnswerTypeDesc
                              ,[sa].[Description] as SkillsAnswerDesc
                              ,[Value]
                              ,[sa].OrderBy as [SkillsAnswerOrderBy]
                              ,[sa].[IsObsolete] as SkillsAnswerIsObsolete
	                         ,ssa.SkillsAnswerID,
							 scsa.SkillsAnswerID,
							 CASE 
								WHEN ssa.SkillsAnswerID IS NOT NULL THEN CAST(1 AS BIT) 
								ELSE 
									CASE 
                                        WHEN scsa.SkillsAnswerID IS NOT NULL THEN CAST(1 AS BIT) 
									    ELSE
										    CAST(0 AS BIT)
                                        END 
                                END AS [InUse]

							FROM [dbo].[SkillsAnswer] sa

							INNER JOIN [dbo].[SkillsAnswerType] sat ON sat.ID = sa.SkillsAnswerTypeID
							LEFT JOIN (SELECT DISTINCT ssa.SkillsAnswerID
											FROM [dbo].[SkillsStudentAnswer] ssa
										) ssa ON sa.ID = ssa.SkillsAnswerID

							LEFT JOIN (SELECT DISTINCT scsa.SkillsAnswerID
											FROM [dbo].[SkillsCourseStudentAnswer] scsa
										) scsa ON sa.ID = scsa.SkillsAnswerID
";

                using (var cmd = new SqlCommand(sql, conn))
                {
                    using (var dr = cmd.ExecuteReader())
                    {
                        result.Success = true;
                        while (dr.Read())
                        {
                            // The reader returns the first column named SkillsAnswerID, which is
                            // the aliased sa.ID rather than the nullable joined columns. A NULL in
                            // any numeric or bit column makes Convert throw, while NULL
                            // descriptions become empty strings.
                            var SkillsAnswer = new SkillsAnswerMaintDTO
                            {
                                ID = Convert.ToInt32(dr["SkillsAnswerID"]),
                                SkillsAnswerTypeID = Convert.ToInt32(dr["SkillsAnswerTypeID"]),
                                SkillsAnswerDesc = dr["SkillsAnswerDesc"].ToString(),
                                SkillsAnswerTypeDesc = dr["SkillsAnswerTypeDesc"].ToString(),
                                SkillsAnswerIsObsolete = Convert.ToBoolean(dr["SkillsAnswerIsObsolete"]),
                                Value = Convert.ToInt32(dr["Value"]),
                                SkillsAnswerOrderBy = Convert.ToInt32(dr["SkillsAnswerOrderBy"]),
                                InUse = Convert.ToBoolean(dr["InUse"])
                            };

                            SkillsAnswerList.Add(SkillsAnswer);
                        }
                    }

                }
            }

            result.SkillsAnswerList = SkillsAnswerList;
            return result;
        }


        /// <summary>
        /// Returns the new row's ID, or -1 when the DTO already carries a positive ID and so counts
        /// as saved.
        /// </summary>
        public int AddSkillsAnswer(SkillsAnswerMaintDTO skillsAnswer)
        {
            if(skillsAnswer.ID > 0)
            {
                if (Debugger.IsAttached)
                    Debugger.Break();
                return -1;
            }

            using (var conn = new SqlConnection(_ConnectionString))
            {

                // SCOPE_IDENTITY returns a decimal, which is why the scalar goes through
                // Convert.ToInt32 rather than a direct cast.
                using (var cmd = new SqlCommand(@"
            INSERT INTO [dbo].[SkillsAnswer] (
                [SkillsAnswerTypeID],
                [Description],
                [Value],
                [OrderBy],
                [IsObsolete]
            ) VALUES (
                @SkillsAnswerTypeID,
                @Description,
                @Value,
                @OrderBy,
                @IsObsolete
            ); SELECT SCOPE_IDENTITY();", conn))
                {
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", skillsAnswer.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@Description", skillsAnswer.SkillsAnswerDesc);
                    cmd.Parameters.AddWithValue("@Value", skillsAnswer.Value);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsAnswer.SkillsAnswerOrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsAnswer.SkillsAnswerIsObsolete);

                    conn.Open();

                    object result = cmd.ExecuteScalar();
                    // ExecuteScalar gives null only when no result row comes back; in that case
                    // the method falls through to -1.
                    if (result != null)
                        return Convert.ToInt32(result);
                }
            }

            return -1;

        }



        /// <summary>
        /// IDs below 1 return false without touching the database.
        /// </summary>
        public bool UpdateSkillsAnswer(SkillsAnswerMaintDTO skillsAnswer)
        {
            if (skillsAnswer.ID < 1)
                return false;

            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand(@"UPDATE [dbo].[SkillsAnswer]
                        SET 
                            [SkillsAnswerTypeID] = @SkillsAnswerTypeID,
                            [Description] = @Description,
                            [Value] = @Value,
                            [OrderBy] = @OrderBy,
                            [IsObsolete] = @IsObsolete
                        WHERE [ID] = @SkillsAnswerID", conn))
                {
                    cmd.Parameters.AddWithValue("@SkillsAnswerID", skillsAnswer.ID);
                    cmd.Parameters.AddWithValue("@SkillsAnswerTypeID", skillsAnswer.SkillsAnswerTypeID);
                    cmd.Parameters.AddWithValue("@Description", skillsAnswer.SkillsAnswerDesc);
                    cmd.Parameters.AddWithValue("@Value", skillsAnswer.Value);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsAnswer.SkillsAnswerOrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsAnswer.SkillsAnswerIsObsolete);

                    conn.Open();

                    int rowsChanged = cmd.ExecuteNonQuery();
                    // A missing ID changes 0 rows and so returns false.
                    return (rowsChanged == 1);
                }
            }
        }


        /// <summary>
        /// There is no in-use check here; callers can read InUse from GetAll first. The result is
        /// false when no row has that ID.
        /// </summary>
        public bool DeleteSkillsAnswer(int skillsAnswerID)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand("DELETE FROM [dbo].[SkillsAnswer] WHERE [ID] = @SkillsAnswerID", conn))
                {
                    cmd.Parameters.AddWithValue("@SkillsAnswerID", skillsAnswerID);

                    conn.Open();

                    int rowsChanged = cmd.ExecuteNonQuery();
                    return (rowsChanged == 1);
                }
            }
        }
    }
}
