/*
 * Reads every row of SystemLicenceKey into the list of a LicenceKeyListDTO, copying each column as
 * text. Each call opens and disposes its own connection. If the read fails partway, the list keeps
 * any rows added before the error.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Reads the licence keys (one row per product) from SystemLicenceKey for LicenceHelper.
    /// A failure is returned as Success false with ErrMsg and FriendlyMsg filled, never thrown.
    /// </summary>
    public class LicenceMGR : BaseMGR
    {
        private static string _ClassName = "LicenceMGR";

        public LicenceMGR(string connectionString) : base(connectionString, "", 30) { }

        public LicenceKeyListDTO LoadLicenceKeys()
        {
            string methodName = _ClassName + ".LoadLicenceKeys";
            var retData = new LicenceKeyListDTO();
            try
            {
                using (var conn = new SqlConnection(_ConnectionString))
                using (var cmd = new SqlCommand("SELECT ProductCode, OrganisationCode, LicenceKey FROM SystemLicenceKey", conn))
                {
                    cmd.CommandTimeout = _TimeoutSeconds;
                    conn.Open();
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // A NULL column comes back as DBNull, whose ToString gives an empty
                            // string, so a missing value becomes "" rather than null.
                            retData.licenceKeysList.Add(new LicenceKeyDTO { ProductCode = dr["ProductCode"].ToString(), OrgCode = dr["OrganisationCode"].ToString(), LicenceKey = dr["LicenceKey"].ToString() });
                        }
                    }
                }
                // ResultCount is set only after the reader finishes, so on failure it keeps its
                // starting value.
                retData.ResultCount = retData.licenceKeysList.Count;
                retData.Success = true;
            }
            catch (Exception ex)
            {
                retData.Success = false;
                retData.ErrMsg = methodName + ": " + ex.Message;
                retData.FriendlyMsg = methodName + ": the licence keys could not be read";
                // ErrMsg is filled before tracing, so the log carries the same text the caller
                // sees.
                Trace.TraceErrorDAL(_SessionId, methodName, retData.ErrMsg, _ConnectionString, ex);
            }
            return retData;
        }
    }

    public class LicenceKeyDTO
    {
        public string ProductCode { get; set; }
        public string OrgCode { get; set; }
        public string LicenceKey { get; set; }
    }

    public class LicenceKeyListDTO : BaseDTO
    {
        /// <summary>
        /// Initialised here, so the list is never null on a new instance, even when nothing was
        /// read.
        /// </summary>
        public List<LicenceKeyDTO> licenceKeysList = new List<LicenceKeyDTO>();
    }
}
