/*
 * Reads and writes rows of OGP_MarkbookVisibleFieldOption through ADO.NET, opening a new
 * connection for each call with the inherited connection string and timeout. The list query maps
 * every row to a DTO in ID order. Create, update and delete all go through ExecuteAsync, which
 * binds @ID, @Value and @UserID every time. Create returns the new identity, while update and
 * delete report whether any row was affected.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Threading.Tasks;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Saved markbook field views: each row holds a user's choice of visible fields as JSON text in
    /// Value (table OGP_MarkbookVisibleFieldOption). Errors are thrown, as in MarkBookMGR.
    /// </summary>
    public class MarkbookVisibleFieldsMGR : BaseMGR
    {
        public MarkbookVisibleFieldsMGR(SessionParams sessionParams) : base(sessionParams) { }

        public class MarkbookVisibleFieldOptionDto
        {
            public int ID { get; set; }
            public string Value { get; set; }
            public int CreatedByUserID { get; set; }
        }

        public async Task<List<MarkbookVisibleFieldOptionDto>> GetAllVisibleFieldOptions()
        {
            var options = new List<MarkbookVisibleFieldOptionDto>();
            using (var connection = new SqlConnection(_ConnectionString))
            using (var command = new SqlCommand("SELECT ID, Value, CreatedByUserID FROM OGP_MarkbookVisibleFieldOption ORDER BY ID", connection))
            {
                command.CommandTimeout = _TimeoutSeconds;
                await connection.OpenAsync();
                using (SqlDataReader reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        // A NULL Value becomes an empty string through DBNull.ToString, but a NULL
                        // in either integer column makes Convert.ToInt32 throw.
                        options.Add(new MarkbookVisibleFieldOptionDto { ID = Convert.ToInt32(reader["ID"]), Value = reader["Value"].ToString(), CreatedByUserID = Convert.ToInt32(reader["CreatedByUserID"]) });
                    }
                }
            }
            return options;
        }

        /// <summary>Returns the new row's ID.</summary>
        public async Task<int> CreateVisibleFieldOption(MarkbookVisibleFieldOptionDto option)
        {
            // Scalar mode returns the result of the trailing SELECT, so the caller gets the
            // identity cast to int. The INSERT reads only @Value and @UserID.
            return Convert.ToInt32(await ExecuteAsync("INSERT INTO OGP_MarkbookVisibleFieldOption (Value, CreatedByUserID) VALUES (@Value, @UserID); SELECT CAST(SCOPE_IDENTITY() AS int);", option.ID, option.Value, option.CreatedByUserID, true));
        }

        public async Task<bool> UpdateVisibleFieldOption(MarkbookVisibleFieldOptionDto option)
        {
            // ExecuteNonQuery gives the affected row count. For example, an ID with no matching
            // row affects 0 rows, so the method returns false.
            return Convert.ToInt32(await ExecuteAsync("UPDATE OGP_MarkbookVisibleFieldOption SET Value = @Value, CreatedByUserID = @UserID WHERE ID = @ID", option.ID, option.Value, option.CreatedByUserID, false)) > 0;
        }

        public async Task<bool> DeleteVisibleFieldOption(int id)
        {
            // Only @ID is read by this statement, so the value and user arguments have no effect.
            return Convert.ToInt32(await ExecuteAsync("DELETE FROM OGP_MarkbookVisibleFieldOption WHERE ID = @ID", id, "", 0, false)) > 0;
        }

        private async Task<object> ExecuteAsync(string sql, int id, string value, int userId, bool scalar)
        {
            using (var connection = new SqlConnection(_ConnectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                command.CommandTimeout = _TimeoutSeconds;
                command.Parameters.AddWithValue("@ID", id);
                // A null Value is stored as an empty string, so this path never writes NULL to the
                // column.
                command.Parameters.AddWithValue("@Value", value ?? "");
                command.Parameters.AddWithValue("@UserID", userId);
                await connection.OpenAsync();
                // The result is boxed in either mode, and each caller turns it into an int with
                // Convert.ToInt32.
                return scalar ? await command.ExecuteScalarAsync() : await command.ExecuteNonQueryAsync();
            }
        }
    }
}
