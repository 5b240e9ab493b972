/*
 * Reads ILP maintenance lookup lists (note types, meeting types, comment reasons and control
 * types) through one shared select procedure, choosing the list with the @DataType value, and
 * deletes or saves comment types and comment reasons through update procedures driven by @OpType.
 * Every method builds a "Class.Method" label for its messages and opens its own connection. It
 * maps rows or a scalar status code into a DTO, and on any exception fills ErrMsg and FriendlyMsg
 * and calls Trace.TraceErrorDAL. Calls share only the instance fields for connection string,
 * timeout, procedure names, session and user, so they can run in any order.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public partial class ILPMaintMGR : BaseMGR
    {
        /// <summary>
        /// Returns every note-type row as an ILPMaintCommentTypeDTO. Success is true only when the
        /// query and every row mapping complete, and ResultCount then equals the number of rows
        /// returned.
        /// </summary>
        public ILPMaintCommentTypeListDTO LoadCommentTypeData()
        {
            //*****************************************************************
            // DAL CALL
            //   Load ILP Maint
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            // This label, built from _ClassName and the shortened method name, prefixes every
            // message and trace entry the method produces.
            string method = _ClassName + "." + shortname;

            ILPMaintCommentTypeListDTO dtolist = new ILPMaintCommentTypeListDTO();
            // An empty or null connection string returns at once with Success false and an empty
            // list, before the try block and without any tracing.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtolist.FriendlyMsg = method + ": ConnectionString is Missing";
                dtolist.ErrMsg = method + ": ConnectionString is Missing";
                dtolist.Success = false;
                return dtolist;
            }

            // sql holds the procedure name so the catch block can quote it in errMsg.
            string sql = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // "ILP_NOTETYPES" selects which lookup set the shared procedure returns. The
                    // other Load methods pass different values to the same procedure.
                    SqlParameter dataTypeParam = new SqlParameter("@DataType", "ILP_NOTETYPES");

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(dataTypeParam);

                        // Fill opens the closed connection and closes it again itself, so no
                        // conn.Open call is needed here. The Delete and Save methods use
                        // ExecuteScalar and must open the connection first.
                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // Only the first result table is read. If the procedure returns no result
                        // set, Tables[0] throws and the catch path reports failure.
                        dtolist.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ILPMaintCommentTypeDTO dto = new ILPMaintCommentTypeDTO();
                            // ID has no DBNull guard. A null ID, or any column named below that is
                            // missing from the result, throws and fails the whole call. Rows
                            // mapped before that point stay in DTOlist, while ResultCount is reset
                            // to 0.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);

                            // -1 stands for "no staff". The name below is built only for ids above
                            // zero, so 0 and negative ids both leave NotifyStaffName empty.
                            dto.NotifyStaffID = -1;
                            if (!Convert.IsDBNull(row["NotifyStaffID"])) dto.NotifyStaffID = Convert.ToInt32(row["NotifyStaffID"]);
                            dto.NotifyStaffName = "";
                            if (dto.NotifyStaffID > 0)
                            {
                                string sName = "";
                                if (!Convert.IsDBNull(row["StaffForenames"])) sName = Convert.ToString(row["StaffForenames"]);
                                // The surname is appended after a space even when forenames are
                                // null, so a null forename with surname S gives " S". Forenames
                                // alone give no trailing space.
                                if (!Convert.IsDBNull(row["StaffSurname"])) sName += " " + Convert.ToString(row["StaffSurname"]);
                                dto.NotifyStaffName = sName;
                            }

                            dto.NotifyEmails = "";
                            if (!Convert.IsDBNull(row["NotifyEmails"])) dto.NotifyEmails = Convert.ToString(row["NotifyEmails"]);
                            dto.RequireNotification = false;
                            if (!Convert.IsDBNull(row["RequireNotification"])) dto.RequireNotification = Convert.ToBoolean(row["RequireNotification"]);

                            dto.DefaultVisibleToAllUsers = false;
                            if (!Convert.IsDBNull(row["DefaultVisibleToAllUsers"])) dto.DefaultVisibleToAllUsers = Convert.ToBoolean(row["DefaultVisibleToAllUsers"]);
                            // DBNull leaves DeltaDefaultExpiryDays null, keeping "no value"
                            // distinct from zero. DeltaDefaultValue below falls back to 0 instead.
                            dto.DeltaDefaultExpiryDays = null;
                            if (!Convert.IsDBNull(row["DeltaDefaultExpiryDays"])) dto.DeltaDefaultExpiryDays = Convert.ToInt32(row["DeltaDefaultExpiryDays"]);
                            dto.DeltaDefaultValue = 0;
                            if (!Convert.IsDBNull(row["DeltaDefaultValue"])) dto.DeltaDefaultValue = Convert.ToInt32(row["DeltaDefaultValue"]);
                            dto.DeltaDefaultIncludeInDelta = false;
                            if (!Convert.IsDBNull(row["DeltaDefaultIncludeInDelta"])) dto.DeltaDefaultIncludeInDelta = Convert.ToBoolean(row["DeltaDefaultIncludeInDelta"]);

                            dto.UDFCheckbox1 = false;
                            if (!Convert.IsDBNull(row["UDFCheckbox1"])) dto.UDFCheckbox1 = Convert.ToBoolean(row["UDFCheckbox1"]);

                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"])) dto.OrderBy = Convert.ToInt32(row["OrderBy"]);

                            // IsActive defaults to true, not false, so a null column treats the
                            // type as active.
                            dto.IsActive = true;
                            if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);

                            dtolist.DTOlist.Add(dto);
                        }

                        // Success is set only after every row has been mapped without an
                        // exception.
                        dtolist.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // errMsg combines the method label, procedure name and exception text, and goes to
                // ErrMsg and the trace. FriendlyMsg gets only a short text.
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                // Upper-casing makes any casing of "timeout" in the message, such as "Timeout
                // expired", pick the timeout text over the generic one.
                if (errMsg.ToUpper().Contains("TIMEOUT")) dtolist.FriendlyMsg = "The SQL Operation Timed out";
                else dtolist.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                dtolist.ErrMsg = errMsg;
                // ResultCount is reset because it may already hold the table's row count from
                // before a row failed to map.
                dtolist.ResultCount = 0;
                dtolist.Success = false;
            }

            // Runs after both success and SQL failure, and receives the DTO so the outcome is
            // logged with the elapsed time.
            Trace.TraceTimeDifference(_SessionId, method, dtolist, start, System.DateTime.Now.Ticks);

            return dtolist;
        }

        /// <summary>
        /// Follows the same flow as LoadCommentTypeData but requests "ILP_MEETINGTYPES". It fills
        /// only ID, Description, the two meeting flags, OrderBy and IsActive on the shared DTO
        /// type, leaving the comment-type fields unset.
        /// </summary>
        public ILPMaintCommentTypeListDTO LoadMeetingTypeData()
        {
            //*****************************************************************
            // DAL CALL
            //   Load ILP Maint
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;

            ILPMaintCommentTypeListDTO dtolist = new ILPMaintCommentTypeListDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtolist.FriendlyMsg = method + ": ConnectionString is Missing";
                dtolist.ErrMsg = method + ": ConnectionString is Missing";
                dtolist.Success = false;
                return dtolist;
            }

            string sql = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // This value makes the shared select procedure return meeting types. Every
                    // column read below must be present in that result set, or the call fails
                    // through the catch block.
                    SqlParameter dataTypeParam = new SqlParameter("@DataType", "ILP_MEETINGTYPES");

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(dataTypeParam);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        dtolist.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ILPMaintCommentTypeDTO dto = new ILPMaintCommentTypeDTO();
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);

                            // Both meeting flags fall back to false when their column is DBNull.
                            dto.CanBulkCreateInWeb = false;
                            if (!Convert.IsDBNull(row["CanBulkCreateInWeb"])) dto.CanBulkCreateInWeb = Convert.ToBoolean(row["CanBulkCreateInWeb"]);
                            dto.OneMeetingTypePerStudent = false;
                            if (!Convert.IsDBNull(row["OneMeetingTypePerStudent"])) dto.OneMeetingTypePerStudent = Convert.ToBoolean(row["OneMeetingTypePerStudent"]);

                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"])) dto.OrderBy = Convert.ToInt32(row["OrderBy"]);

                            // As with comment types, a null IsActive counts as active.
                            dto.IsActive = true;
                            if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);

                            dtolist.DTOlist.Add(dto);
                        }

                        dtolist.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) dtolist.FriendlyMsg = "The SQL Operation Timed out";
                else dtolist.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                dtolist.ErrMsg = errMsg;
                dtolist.ResultCount = 0;
                dtolist.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, method, dtolist, start, System.DateTime.Now.Ticks);

            return dtolist;
        }

        /// <summary>
        /// Loads comment reasons ("ILP_COMMENTREASONS") into the same DTO type, mapping only ID,
        /// Description, Colour, OrderBy and IsActive.
        /// </summary>
        public ILPMaintCommentTypeListDTO LoadCommentReasonData()
        {
            //*****************************************************************
            // DAL CALL
            //   Load ILP Maint
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;

            ILPMaintCommentTypeListDTO dtolist = new ILPMaintCommentTypeListDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtolist.FriendlyMsg = method + ": ConnectionString is Missing";
                dtolist.ErrMsg = method + ": ConnectionString is Missing";
                dtolist.Success = false;
                return dtolist;
            }

            string sql = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter dataTypeParam = new SqlParameter("@DataType", "ILP_COMMENTREASONS");

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(dataTypeParam);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        dtolist.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ILPMaintCommentTypeDTO dto = new ILPMaintCommentTypeDTO();
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);

                            // Colour is copied as the stored string with no parsing, and a null
                            // column gives an empty string.
                            dto.Colour = "";
                            if (!Convert.IsDBNull(row["Colour"])) dto.Colour = Convert.ToString(row["Colour"]);

                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"])) dto.OrderBy = Convert.ToInt32(row["OrderBy"]);

                            dto.IsActive = true;
                            if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);

                            dtolist.DTOlist.Add(dto);
                        }

                        dtolist.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) dtolist.FriendlyMsg = "The SQL Operation Timed out";
                else dtolist.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                dtolist.ErrMsg = errMsg;
                dtolist.ResultCount = 0;
                dtolist.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, method, dtolist, start, System.DateTime.Now.Ticks);

            return dtolist;
        }
        /// <summary>
        /// Returns control types as generic ListItemDTOs, optionally preceded by a placeholder
        /// entry built from pleaseSelectText.
        /// </summary>
        public ListItemListDTO LoadControlTypeData(bool addPleaseSelect, string pleaseSelectText = "")
        {
            //*****************************************************************
            // DAL CALL
            //   Load ILP Maint
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;

            ListItemListDTO dtolist = new ListItemListDTO();

            // The placeholder is added before the query, so it comes first in DTOlist, stays there
            // even if the query fails, and is not counted in ResultCount. For example,
            // addPleaseSelect true and 3 rows give 4 items in DTOlist with ResultCount 3.
            if (addPleaseSelect)
            {
                ListItemDTO pleaseSelectItem = new ListItemDTO();
                // IdValue -1 marks the placeholder. Its text and display values are both
                // pleaseSelectText, which defaults to an empty string.
                pleaseSelectItem.IdValue = -1;
                pleaseSelectItem.TextValue = pleaseSelectText;
                pleaseSelectItem.DisplayValue = pleaseSelectText;
                dtolist.DTOlist.Add(pleaseSelectItem);
            }

            string sql = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter dataTypeParam = new SqlParameter("@DataType", "ILP_CONTROLTYPES");

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(dataTypeParam);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        dtolist.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ListItemDTO dto = new ListItemDTO();
                            // Name maps to TextValue and Description to DisplayValue, and either
                            // becomes an empty string when null. A null ID throws and fails the
                            // call.
                            dto.IdValue = Convert.ToInt32(row["ID"]);
                            dto.TextValue = "";
                            if (!Convert.IsDBNull(row["Name"])) dto.TextValue = Convert.ToString(row["Name"]);
                            dto.DisplayValue = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.DisplayValue = Convert.ToString(row["Description"]);

                            dtolist.DTOlist.Add(dto);
                        }

                        dtolist.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) dtolist.FriendlyMsg = "The SQL Operation Timed out";
                else dtolist.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                dtolist.ErrMsg = errMsg;
                dtolist.ResultCount = 0;
                dtolist.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, method, dtolist, start, System.DateTime.Now.Ticks);

            return dtolist;
        }

        public BaseDTO DeleteCommentTypeItem(int userId, int id)
        {
            //*****************************************************************
            // DAL CALL
            //   Delete a single ILP Comment Type record
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;
            BaseDTO saveStatus = new BaseDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                saveStatus.FriendlyMsg = method + ": ConnectionString is Missing";
                saveStatus.ErrMsg = method + ": ConnectionString is Missing";
                saveStatus.Success = false;
                return saveStatus;
            }

            string sql = _UpdateCommentTypeSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The connection is opened explicitly because ExecuteScalar, unlike
                    // DataAdapter.Fill, does not open it.
                    conn.Open();

                    SqlParameter opTypeParam = new SqlParameter("@OpType", "DELETE");
                    SqlParameter userIdParam = new SqlParameter("@UserId", userId);
                    SqlParameter idParam = new SqlParameter("@CommentTypeId", id);
                    // The update procedure takes the same parameter list for every operation, so
                    // delete supplies filler values: an empty description, staff id -1 and empty
                    // emails.
                    SqlParameter descriptionParam = new SqlParameter("@Description", "");
                    SqlParameter defaultStaffIdParam = new SqlParameter("@DefaultStaffId", -1);
                    SqlParameter notificationEmails = new SqlParameter("@NotificationEmails", "");

                    // These three parameters are given only a BigInt type and no Value.
                    SqlParameter isFAOParam = new SqlParameter("@IsFAORequired", System.Data.SqlDbType.BigInt);
                    SqlParameter isActiveParam = new SqlParameter("@IsActive", System.Data.SqlDbType.BigInt);
                    SqlParameter orderByParam = new SqlParameter("@OrderBy", System.Data.SqlDbType.BigInt);
                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(opTypeParam);
                        comm.Parameters.Add(userIdParam);
                        comm.Parameters.Add(idParam);
                        comm.Parameters.Add(descriptionParam);
                        comm.Parameters.Add(defaultStaffIdParam);
                        comm.Parameters.Add(notificationEmails);
                        comm.Parameters.Add(isFAOParam);
                        comm.Parameters.Add(isActiveParam);
                        comm.Parameters.Add(orderByParam);

                        // ExecuteScalar returns the first column of the first row, or null when no
                        // row comes back.
                        object result = comm.ExecuteScalar();

                        // With a null result no branch runs. The returned DTO keeps Success as a
                        // new BaseDTO holds it, with no message set.
                        if (result != null)
                        {
                            // Convert.ToInt32 accepts any numeric scalar type, so a decimal 5
                            // becomes 5.
                            int newId = Convert.ToInt32(result);
                            // Status codes map as follows: 0 is id not found, any positive value
                            // is success, and -1 is user not found. Every other negative gives the
                            // generic message, so -7 yields "ILP Comment Type could Not be
                            // Deleted".
                            if (newId == 0)
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = "ID not found";
                            }
                            else if (newId > 0)
                            {
                                saveStatus.Success = true;
                            }
                            else if (newId == -1)
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = string.Format("User ID ({0}) not found", userId);
                            }
                            else
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = "ILP Comment Type could Not be Deleted";
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) saveStatus.FriendlyMsg = "The SQL Operation Timed out";
                else saveStatus.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                saveStatus.ErrMsg = errMsg;
                saveStatus.ResultCount = 0;
                saveStatus.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, method, saveStatus, start, System.DateTime.Now.Ticks);

            return saveStatus;
        }

        /// <summary>
        /// Adds or updates a comment type. opType is passed through without checks, the procedure's
        /// return code decides the outcome, and ResultID carries the saved id on success.
        /// </summary>
        public BaseDTO SaveCommentTypeItem(string opType, int userId, int id, 
            string description, bool isFAO, string emailNotifications, int? defaultStaffId, bool isActive, int orderBy)
        {
            //*****************************************************************
            // DAL CALL
            //   Save(Add/Update)  a single ILP Comment Type record
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;
            // Starting from failure means any path that sets nothing else returns "could Not be
            // Updated" with Success false. This covers a null scalar and any unlisted negative
            // code.
            BaseDTO saveStatus = new BaseDTO { ErrMsg = method + " could Not be Updated", FriendlyMsg = method + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                saveStatus.FriendlyMsg = method + ": ConnectionString is Missing";
                saveStatus.ErrMsg = method + ": ConnectionString is Missing";
                saveStatus.Success = false;
                return saveStatus;
            }

            string sql = _UpdateCommentTypeSP;
            
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();
                    // A negative staff id becomes null before the parameter is built, so -1
                    // becomes null while 5 stays 5. A null argument stays null because null < 0 is
                    // false.
                    if (defaultStaffId < 0) defaultStaffId = null;
                    SqlParameter opTypeParam = new SqlParameter("@OpType", opType);
                    SqlParameter userIdParam = new SqlParameter("@UserId", userId);
                    SqlParameter idParam = new SqlParameter("@CommentTypeId", id);
                    SqlParameter descriptionParam = new SqlParameter("@Description", description);
                    SqlParameter defaultStaffIdParam = new SqlParameter("@DefaultStaffId", defaultStaffId);
                    SqlParameter notificationEmails = new SqlParameter("@NotificationEmails", emailNotifications);

                    // Here the flags go as bool and OrderBy as int. The delete call sends
                    // parameters with the same names typed BigInt and with no value.
                    SqlParameter isFAOParam= new SqlParameter("@IsFAORequired", isFAO);
                    SqlParameter isActiveParam = new SqlParameter("@IsActive", isActive);
                    SqlParameter orderByParam = new SqlParameter("@OrderBy", orderBy);

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(opTypeParam);
                        comm.Parameters.Add(userIdParam);
                        comm.Parameters.Add(idParam);
                        comm.Parameters.Add(descriptionParam);
                        comm.Parameters.Add(defaultStaffIdParam);
                        comm.Parameters.Add(notificationEmails);
                        comm.Parameters.Add(isFAOParam);
                        comm.Parameters.Add(isActiveParam);
                        comm.Parameters.Add(orderByParam);

                        object result = comm.ExecuteScalar();

                        if (result != null)
                        {
                            // The (int) unboxing only works when the procedure returns an SQL int.
                            // Any other scalar type throws InvalidCastException, which the catch
                            // block turns into a failure.
                            int newId = (int)result;
                            // 0 counts as success with "No changes to Save" and ResultID 0. A
                            // positive value is the saved record's id and becomes ResultID.
                            if (newId == 0)
                            {
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = "No changes to Save";
                                saveStatus.Success = true;
                                saveStatus.ResultID = 0;
                            }
                            else if (newId > 0)
                            {
                                saveStatus.Success = true;
                                saveStatus.ResultID = newId;
                            }
                            else
                            {
                                // Codes -1 to -4 each set a specific message, and any other
                                // negative keeps the initial "could Not be Updated" text. Every
                                // negative ends with Success false.
                                if (newId == -1)
                                {
                                    saveStatus.ErrMsg = saveStatus.FriendlyMsg = string.Format("User ID ({0}) not found", userId);
                                }
                                else if (newId == -2)
                                {
                                    saveStatus.ErrMsg = saveStatus.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                }
                                else if (newId == -3)
                                {
                                    saveStatus.ErrMsg = saveStatus.FriendlyMsg = "Comment Type Description already exists (" + description + ")";
                                }
                                else if (newId == -4)
                                {
                                    saveStatus.ErrMsg = saveStatus.FriendlyMsg = string.Format("Id not found ({0})", id);
                                }

                                saveStatus.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) saveStatus.FriendlyMsg = "The SQL Operation Timed out";
                else saveStatus.FriendlyMsg = "An error occured saving ILP Comment Type data";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                saveStatus.ErrMsg = errMsg;
                saveStatus.ResultCount = 0;
                saveStatus.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, method, saveStatus, start, System.DateTime.Now.Ticks);

            return saveStatus;
        }

        /// <summary>
        /// Follows the same flow as DeleteCommentTypeItem against the comment reason procedure,
        /// with a shorter parameter list that has no staff, email or FAO entries.
        /// </summary>
        public BaseDTO DeleteCommentReasonItem(int userId, int id)
        {
            //*****************************************************************
            // DAL CALL
            //   Delete a single ILP Comment Reason record
            //
            //*****************************************************************
            long start = System.DateTime.Now.Ticks;
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            string shortname = Utils.StringUtils.ShortenFullNamespace(methodName);
            string method = _ClassName + "." + shortname;
            BaseDTO saveStatus = new BaseDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                saveStatus.FriendlyMsg = method + ": ConnectionString is Missing";
                saveStatus.ErrMsg = method + ": ConnectionString is Missing";
                saveStatus.Success = false;
                return saveStatus;
            }

            string sql = _UpdateCommentReasonSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    SqlParameter opTypeParam = new SqlParameter("@OpType", "DELETE");
                    SqlParameter userIdParam = new SqlParameter("@UserId", userId);
                    // The id is sent as @CommentReasonId. Description, IsActive and OrderBy are
                    // fillers, as in the comment type delete.
                    SqlParameter idParam = new SqlParameter("@CommentReasonId", id);
                    SqlParameter descriptionParam = new SqlParameter("@Description", "");
                    SqlParameter isActiveParam = new SqlParameter("@IsActive", System.Data.SqlDbType.BigInt);
                    SqlParameter orderByParam = new SqlParameter("@OrderBy", System.Data.SqlDbType.BigInt);
                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(opTypeParam);
                        comm.Parameters.Add(userIdParam);
                        comm.Parameters.Add(idParam);
                        comm.Parameters.Add(descriptionParam);
                        comm.Parameters.Add(isActiveParam);
                        comm.Parameters.Add(orderByParam);

                        object result = comm.ExecuteScalar();

                        if (result != null)
                        {
                            int newId = Convert.ToInt32(result);
                            // Uses the same code mapping as the comment type delete. -1 reports
                            // the userId in "User ID (n) not found", and -2 or lower gives "ILP
                            // Comment Reason could Not be Deleted".
                            if (newId == 0)
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = "ID not found";
                            }
                            else if (newId > 0)
                            {
                                saveStatus.Success = true;
                            }
                            else if (newId == -1)
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = string.Format("User ID ({0}) not found", userId);
                            }
                            else
                            {
                                saveStatus.Success = false;
                                saveStatus.ErrMsg = saveStatus.FriendlyMsg = "ILP Comment Reason could Not be Deleted";
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + method + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) saveStatus.FriendlyMsg = "The SQL Operation Timed out";
                else saveStatus.FriendlyMsg = "A SQL error has occured (" + method + ")";
                Trace.TraceErrorDAL(_SessionId, method, errMsg, _ConnectionString, ex, _UserName);
                saveStatus.ErrMsg = errMsg;
                saveStatus.ResultCount = 0;
                saveStatus.Success = false;
            }

            // Timing also runs after a null scalar or a caught exception, so every path except the
            // missing connection string is traced.
            Trace.TraceTimeDifference(_SessionId, method, saveStatus, start, System.DateTime.Now.Ticks);

            return saveStatus;
        }

    }
}
