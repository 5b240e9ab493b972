/*
 * Lists the skills periods of one academic year and saves edits to a single period on SQL Server.
 * The listing catches every exception and reports it through the result's Success and ErrMsg. The
 * update throws on a bad ID and lets database errors propagate. Each call opens and disposes its
 * own connection.
 */
using System;
using System.Web.UI.WebControls;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using System.Data.SqlClient;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public class SkillsPeriodMgr : BaseMGR
    {
        public SkillsPeriodMgr(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            if (string.IsNullOrEmpty(_ConnectionString))
                throw new Exception("Missing Connection String");
        }



        /// <summary>
        /// Rows are added straight to result.SkillsPeriodList, so that list must already exist on a
        /// new DTO; otherwise the NullReferenceException is caught and reported as a failure.
        /// </summary>
        public SkillsPeriodMaintListDTO GetSkillsPeriods(string academicYear)
        {
            var result = new SkillsPeriodMaintListDTO();

            try
            {

                using (var conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    using (SqlCommand cmd = new SqlCommand(@"SELECT [ID],
                        [DefaultDescription],
                        [SkillsPeriodDescription],
                        [ShowByDefaultOpenDate],
                        [ShowByDefaultCloseDate],
                        [IsEditable] 
                       FROM SkillsPeriod where AcademicYearID = @academicYear", conn))
                    {
                        cmd.Parameters.AddWithValue("@academicYear", academicYear);

                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // A NULL open or close date makes Convert.ToDateTime throw, which
                                // sends the whole call to the catch block.
                                var skillsPeriod = new SkillsPeriodMaintDTO
                                {
                                    ID = Convert.ToInt32(dr["ID"]),
                                    DefaultDescription = dr["DefaultDescription"].ToString(),
                                    SkillsPeriodDescription = dr["SkillsPeriodDescription"].ToString(),
                                    ShowByDefaultOpenDate = Convert.ToDateTime(dr["ShowByDefaultOpenDate"]),
                                    ShowByDefaultCloseDate = Convert.ToDateTime(dr["ShowByDefaultCloseDate"]),
                                    IsEditable = Convert.ToBoolean(dr["IsEditable"])
                                };

                                result.SkillsPeriodList.Add(skillsPeriod);
                            }
                        }
                    }
                }

                result.Success = true;
            }
            catch (Exception ex)
            {
                result.Success = false;
                result.ErrMsg = ex.Message;
            }

            return result;
        }


        /// <summary>
        /// DefaultDescription is never written, so it cannot be changed through this method.
        /// </summary>
        public bool UpdateSkillsPeriod(SkillsPeriodMaintDTO skillsPeriod)
        {
            if (skillsPeriod.ID < 1)
                throw new Exception("id cannot be less than 1");


            using (var conn = new SqlConnection(_ConnectionString))
            {
                using (var cmd = new SqlCommand(@"UPDATE SkillsPeriod SET 
                SkillsPeriodDescription = @SkillsPeriodDescription, 
                ShowByDefaultOpenDate = @ShowByDefaultOpenDate, 
                ShowByDefaultCloseDate = @ShowByDefaultCloseDate, 
                IsEditable = @IsEditable 
                WHERE ID = @ID
                ", conn))
                {
                    cmd.Parameters.AddWithValue("@ID", skillsPeriod.ID);
                    // A null description is stored as SQL NULL.
                    cmd.Parameters.AddWithValue("@SkillsPeriodDescription", skillsPeriod.SkillsPeriodDescription ?? (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@ShowByDefaultOpenDate", skillsPeriod.ShowByDefaultOpenDate);
                    cmd.Parameters.AddWithValue("@ShowByDefaultCloseDate", skillsPeriod.ShowByDefaultCloseDate);
                    cmd.Parameters.AddWithValue("@IsEditable", skillsPeriod.IsEditable);

                    conn.Open();

                    // True when at least one row changed; false when no period has that ID.
                    return cmd.ExecuteNonQuery() > 0;                   
                }
            }
        }
    }
}
