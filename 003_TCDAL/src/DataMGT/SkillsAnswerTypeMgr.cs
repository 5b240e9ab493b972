/*
 * Manages the SkillsAnswerType lookup table on SQL Server. It offers a full listing with an in-use
 * flag, a trimmed ID-and-description listing sorted for dropdowns, and insert, update and delete.
 * Each call opens and disposes its own connection from the base manager's connection string. A
 * type counts as in use when any SkillsAnswer row points at it. Update and delete return raw
 * affected-row counts rather than booleans.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using System.Data.SqlClient;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public class SkillsAnswerTypeMgr : BaseMGR
    {
        public SkillsAnswerTypeMgr(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // Refuses to build without a connection string, so later calls need not check.
            if (string.IsNullOrEmpty(_ConnectionString))
                throw new Exception("Missing Connection String");
        }


        /// <summary>
        /// Rows come back in server order because there is no ORDER BY; obsolete types are
        /// included.
        /// </summary>
        public SkillsAnswerTypeMaintListDTO GetSkillsAnswerTypes()
        {
            var result = new SkillsAnswerTypeMaintListDTO();
            var skillsAnswerTypes = new List<SkillsAnswerTypeMaintDTO>();

            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                // The DISTINCT subquery yields at most one row per referenced type ID, so each
                // type appears once; CAST to BIT is what lets GetBoolean read IsInUse.
                string sql = @"SELECT 
                            sat.[ID],
                            sat.[Description],
                            sat.[OrderBy],
                            sat.[IsObsolete],
                            CASE WHEN sa.SkillsAnswerTypeID IS NOT NULL THEN CAST(1 AS BIT) ELSE CAST(0 AS BIT) END AS [IsInUse]
                        FROM [dbo].[SkillsAnswerType] sat
                        LEFT JOIN (
                            SELECT DISTINCT [SkillsAnswerTypeID]
                            FROM [dbo].[SkillsAnswer]
                        ) sa ON sat.[ID] = sa.[SkillsAnswerTypeID]";

                using (var cmd = new SqlCommand(sql, conn))
                {
                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // The typed getters throw on NULL columns or on a column type other
                            // than int, string or bit, so this mapping relies on those column
                            // types.
                            var skillsAnswerType = new SkillsAnswerTypeMaintDTO
                            {
                                ID = dr.GetInt32(dr.GetOrdinal("ID")),
                                Description = dr.GetString(dr.GetOrdinal("Description")),
                                OrderBy = dr.GetInt32(dr.GetOrdinal("OrderBy")),
                                IsObsolete = dr.GetBoolean(dr.GetOrdinal("IsObsolete")),
                                InUse = dr.GetBoolean(dr.GetOrdinal("IsInUse"))
                            };

                            skillsAnswerTypes.Add(skillsAnswerType);
                        }
                    }
                }
            }

            // Success is only reached after every row is read; any exception propagates instead of
            // being recorded here.
            result.Success = true;
            result.SkillsAnswerTypeList = skillsAnswerTypes;
            return result;
        }


        /// <summary>
        /// Only ID and Description are filled, so OrderBy, IsObsolete and InUse stay at their
        /// defaults of 0 and false. The rows are sorted by OrderBy, and obsolete types are not
        /// filtered out.
        /// </summary>
        public SkillsAnswerTypeMaintListDTO GetSkillsAnswerTypesForDropdown()
        {
            var result = new SkillsAnswerTypeMaintListDTO();
            var skillsAnswerTypes = new List<SkillsAnswerTypeMaintDTO>();

            using (var conn = new SqlConnection(_ConnectionString))
            {
                conn.Open();
                string sql = @"
                            SELECT 
                            sat.[ID],
                            sat.[Description]
                            FROM [dbo].[SkillsAnswerType] sat
                            order by [OrderBy]
                        ";

                using (var cmd = new SqlCommand(sql, conn))
                {
                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var skillsAnswerType = new SkillsAnswerTypeMaintDTO
                            {
                                ID = dr.GetInt32(dr.GetOrdinal("ID")),
                                Description = dr.GetString(dr.GetOrdinal("Description"))
                            };

                            skillsAnswerTypes.Add(skillsAnswerType);
                        }
                    }
                }
            }

            result.Success = true;
            result.SkillsAnswerTypeList = skillsAnswerTypes;
            return result;
        }

        /// <summary>
        /// The in-SQL CAST to int is what makes the direct (int) unboxing valid, because
        /// SCOPE_IDENTITY alone returns a decimal.
        /// </summary>
        public int AddSkillsAnswerType(SkillsAnswerTypeMaintDTO skillsAnswerType)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand(@"INSERT INTO [dbo].[SkillsAnswerType] ([Description], [OrderBy], [IsObsolete])
                          VALUES (@Description, @OrderBy, @IsObsolete);
                          SELECT CAST(SCOPE_IDENTITY() as int);", conn))
                {
                    cmd.Parameters.AddWithValue("@Description", skillsAnswerType.Description);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsAnswerType.OrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsAnswerType.IsObsolete);

                    conn.Open();
                    return (int)cmd.ExecuteScalar();
                }
            }
        }

        /// <summary>
        /// Returns the affected-row count, 0 when no type has that ID. The ID is not range-checked
        /// first.
        /// </summary>
        public int UpdateSkillsAnswerType(SkillsAnswerTypeMaintDTO skillsAnswerType)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand(@"UPDATE [dbo].[SkillsAnswerType]
                          SET [Description] = @Description, 
                              [OrderBy] = @OrderBy, 
                              [IsObsolete] = @IsObsolete
                          WHERE [ID] = @ID", conn))
                {
                    cmd.Parameters.AddWithValue("@ID", skillsAnswerType.ID);
                    cmd.Parameters.AddWithValue("@Description", skillsAnswerType.Description);
                    cmd.Parameters.AddWithValue("@OrderBy", skillsAnswerType.OrderBy);
                    cmd.Parameters.AddWithValue("@IsObsolete", skillsAnswerType.IsObsolete);

                    conn.Open();
                    return cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Returns 0 when the ID is not found; nothing here checks InUse before deleting.
        /// </summary>
        public int DeleteSkillsAnswerType(int id)
        {
            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand("DELETE FROM [dbo].[SkillsAnswerType] WHERE [ID] = @ID", conn))
                {
                    cmd.Parameters.AddWithValue("@ID", id);

                    conn.Open();
                    return cmd.ExecuteNonQuery();
                }
            }
        }

    }
}
