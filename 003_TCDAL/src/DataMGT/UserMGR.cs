/*
 * Reads and writes user accounts through SqlClient. Each database method opens its own
 * SqlConnection from the connection string given to the constructor, runs one SQL text or stored
 * procedure, catches any exception, and reports the outcome through Success, ErrMsg and
 * FriendlyMsg on the returned DTO. Login validation fills a UserDetsDTO supplied by the caller
 * from the staff-user procedure. It checks the user type, whether the user is enabled and the
 * password, and sets IsLoggedInOk only when Success, IsPasswordOk and IsEnabled are all true. The
 * two staff-list methods turn procedure rows into UserDetsDTO lists and record errors and elapsed
 * time through Trace.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using TC.DALHelpers;

namespace TC.DAL.DataMGT
{
    //=====================================================================================
    public class UserMGR : BaseMGR
    {
        //=====================================================================================
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// A parameterised insert of one login record. LogUserLogin fills it with the user ID and
        /// the time the caller passes in, not the server's clock.
        /// </summary>
        private string _LoginTimeSQL = @" INSERT INTO [UserLogin]
                                    (UserID, LoginTime)
                                    VALUES
                                    (@userid, @logintime) ";

        //=====================================================================================
        private string _UserStudentSP = "sp_WebPlus_StudentUser_Select";

        //=====================================================================================
        private string _UserStaffSP = "sp_WebPlus_StaffUser_Select";

        //=====================================================================================
        private string _AllStaffSP = "sp_WebPlus_StaffAll_Select";

        //=====================================================================================
        private string _CourseStaffSP = "sp_WebPlus_StaffAssignedToCourse_Select";

        //=====================================================================================
        private string _UserUpdateUserPasswordSQL = @" UPDATE [USER] 
                                    SET password = @newPassword 
                                    WHERE UserId = @userID 
                                    AND UserName = @userName ";

        //=====================================================================================
        public UserMGR
            (
            string sessionId,
            string connectionString
            )
        {
            // Only the connection string is checked; sessionId may be null or empty and is passed
            // on unchanged to the Trace calls. An empty connection string throws before any field
            // is set.
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }

            // These fields come from BaseMGR, and the database methods below read them when they
            // open a connection or write a trace.
            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }

        //=====================================================================================
        public BaseDTO LogUserLogin(int userID, DateTime loginTime)
        {
            // Success becomes true only after ExecuteNonQuery returns; an exception sends control
            // to the catch, which sets it false.
            var response = new BaseDTO();

            try
            {
                using (var objConn = new SqlConnection(_ConnectionString))
                {
                    // The connection must be opened explicitly, because ExecuteNonQuery, unlike
                    // SqlDataAdapter.Fill in the methods below, does not open it.
                    objConn.Open();

                    using (var objCmd = new SqlCommand(_LoginTimeSQL, objConn))
                    {
                        var prmUserID = new SqlParameter("@userid", userID);
                        var prmLoginTime = new SqlParameter("@logintime", loginTime);

                        objCmd.Parameters.Add(prmUserID);
                        objCmd.Parameters.Add(prmLoginTime);

                        // The affected-row count is not recorded here, unlike in SaveUserPassword.
                        objCmd.ExecuteNonQuery();

                        response.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception text goes into ErrMsg and a generic sentence into FriendlyMsg;
                // nothing is traced in this method.
                response.Success = false;
                response.ErrMsg = "Error from LogUserLogin (" + ex.Message + ")";
                response.FriendlyMsg = "An error occured Logging UserLogin";
            }

            return response;
        }

        //=====================================================================================
        public BaseDTO SaveUserPassword(int userID, string userName, string newPassword)
        {
            var response = new BaseDTO();

            try
            {
                string parameterName1 = "@newPassword";
                string parameterName2 = "@userID";
                string parameterName3 = "@userName";

                // The password is encrypted before any connection is opened, so a failure in
                // Encrypt returns an error without touching the database.
                var encPassword = LegacyEncryptDecrypt.Encrypt(newPassword);

                // The "ENCRYPTED:" marker is added only when Encrypt did not return it already.
                // For example, an Encrypt result of "abc123" is stored as "ENCRYPTED:abc123",
                // while "ENCRYPTED:abc123" is left as it is.
                if (!encPassword.StartsWith("ENCRYPTED:"))
                {
                    encPassword = "ENCRYPTED:" + encPassword;
                }

                using (SqlConnection objConn = new SqlConnection(_ConnectionString))
                {
                    objConn.Open();

                    using (SqlCommand objCmd = new SqlCommand(_UserUpdateUserPasswordSQL, objConn))
                    {
                        objCmd.CommandType = CommandType.Text;

                        // AddWithValue infers the SQL types from the .NET values: strings for the
                        // password and user name, and an int for the ID.
                        objCmd.Parameters.AddWithValue(parameterName1, encPassword);
                        objCmd.Parameters.AddWithValue(parameterName2, userID);
                        objCmd.Parameters.AddWithValue(parameterName3, userName);

                        // The UPDATE must match both UserId and UserName, so a mismatched pair
                        // changes no row. In that case ResultCount is 0 but Success is still true,
                        // and callers must read ResultCount to know whether the password was
                        // saved.
                        response.ResultCount = objCmd.ExecuteNonQuery();
                        response.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                response.Success = false;
                response.ErrMsg = "Error in SaveUserPassword() : (" + ex.Message + ")";
                response.FriendlyMsg = "An error occured Saving the User Password";
            }

            return response;
        }

        //=====================================================================================
        public UserDetsDTO ValidateUserIDpassword(
                UserDetsDTO dto,
                bool integratedAuthentication,
                string username,
                string userPassword,
                bool oAuth = false
            )
        {
            // methodPath joins the class name and the method name so the error trace in the catch
            // can say where the failure happened.
            string fullMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + fullMethodName;
            DateTime startTime = DateTime.Now;

            try
            {
                // A blank name returns at once without a database call. IsAssigned is still set
                // true, as on the normal path, and IsLoggedInOk is false.
                if (string.IsNullOrWhiteSpace(username))
                {
                    dto.Success = false;
                    dto.ErrMsg = "Error username cannot be null or empty";
                    dto.FriendlyMsg = "No username has been sent";
                    dto.IsLoggedInOk = false;
                    dto.IsAssigned = true;

                    return dto;
                }

                // The DTO keeps the lower-cased name, but the procedure's @username parameter gets
                // the name in its original casing.
                dto.UserName = username.ToLower();

                // In OAuth mode the lower-cased name is also stored as OAuthUserName, and the same
                // flag is sent to the procedure as @oAuth.
                if (oAuth)
                {
                    dto.OAuthUserName = username.ToLower();
                    dto.OAuth = true;
                }

                string parameterName1 = "@username";

                // The connection is never opened here; SqlDataAdapter.Fill opens it for the query
                // and closes it again.
                using (SqlConnection objConn = new SqlConnection(_ConnectionString))
                {
                    var prmName1 = new SqlParameter(parameterName1, username);
                    var prmName2 = new SqlParameter("@oAuth", oAuth);

                    using (SqlCommand objCmd = new SqlCommand(_UserStaffSP, objConn))
                    {
                        objCmd.CommandType = CommandType.StoredProcedure;

                        objCmd.Parameters.Add(prmName1);
                        objCmd.Parameters.Add(prmName2);

                        using (SqlDataAdapter objAdapt = new SqlDataAdapter(objCmd))
                        {
                            using (DataSet objData = new DataSet())
                            {
                                // Several rows can come back for one user name. The loop below
                                // folds them all into the same DTO: most fields are overwritten by
                                // each row, while permission group names are joined together.
                                objAdapt.Fill(objData);

                                if (objData.Tables[0].Rows.Count >= 1)
                                {
                                    // The role flags are cleared once before the loop, not on each
                                    // row. A flag set by any row therefore stays set, except
                                    // IsStaff, which the StaffID check below can clear again.
                                    dto.IsStaff = false;
                                    dto.IsStudent = false;
                                    dto.IsAdmin = false;
                                    dto.IsMarkbookAdministrator = false;

                                    foreach (DataRow r in objData.Tables[0].Rows)
                                    {
                                        // These per-user fields are rewritten from every row, so
                                        // after several rows they hold the values from the last
                                        // row read.
                                        dto.UserId = Convert.ToInt32(r["userID"]);
                                        dto.UserNameLegacy = Convert.ToString(r["Username"]);
                                        dto.UserEnabled = Convert.ToBoolean(r["UserEnabled"]);
                                        dto.UserTitle = Convert.ToString(r["Title"]);
                                        dto.UserForename = Convert.ToString(r["Forenames"]);
                                        dto.UserSurname = Convert.ToString(r["Surname"]);
                                        dto.UserEmail = Convert.ToString(r["EmailAddress"]);

                                        if (Convert.IsDBNull(r["Mobiletelephone"]))
                                        {
                                            dto.UserMobile = "";
                                        }
                                        else
                                        {
                                            dto.UserMobile = Convert.ToString(r["Mobiletelephone"]);
                                        }

                                        // Group names build up across the rows as a comma list.
                                        // For example, rows "Standard" and then "Administrator"
                                        // give "Standard,Administrator" and set IsAdmin. If the
                                        // DTO passed in already had a PermissionGroupName, the new
                                        // names are added after it.
                                        if (!Convert.IsDBNull(r["PermissionGroupName"]))
                                        {
                                            var permissionGroupName = Convert.ToString(r["PermissionGroupName"]);

                                            // The comparison goes through ToUpper, so
                                            // "Administrator" and "administrator" both match.
                                            if (permissionGroupName.ToUpper() == "ADMINISTRATOR")
                                            {
                                                dto.IsAdmin = true;
                                            }

                                            if (permissionGroupName.ToUpper() == "MARKBOOK ADMINISTRATOR")
                                            {
                                                dto.IsMarkbookAdministrator = true;
                                            }

                                            if (string.IsNullOrEmpty(dto.PermissionGroupName))
                                            {
                                                dto.PermissionGroupName = permissionGroupName;
                                            }
                                            else
                                            {
                                                dto.PermissionGroupName = dto.PermissionGroupName + "," + permissionGroupName;
                                            }
                                        }

                                        // Unlike the group name, the type name is replaced on each
                                        // row. IsStaff and IsStudent are set by any row whose type
                                        // matches, and those flags persist.
                                        if (Convert.IsDBNull(r["PermissionGroupTypeName"]))
                                        {
                                            dto.PermissionGroupTypeName = "";
                                        }
                                        else
                                        {
                                            dto.PermissionGroupTypeName = Convert.ToString(r["PermissionGroupTypeName"]);
                                        }

                                        if (dto.PermissionGroupTypeName.ToUpper() == "STAFF")
                                        {
                                            dto.IsStaff = true;
                                        }

                                        if (dto.PermissionGroupTypeName.ToUpper() == "STUDENT")
                                        {
                                            dto.IsStudent = true;
                                        }

                                        // StaffID is reset to "-1" and -1 on each row and then
                                        // takes the row's value when one is present.
                                        dto.StaffID = "-1";
                                        dto.StaffIDInt = -1;

                                        // A null StaffID clears IsStaff, even when this row's type
                                        // is STAFF. An administrator in that situation gets the
                                        // type name "Restricted" and still passes the role check
                                        // below through IsAdmin.
                                        if (!Convert.IsDBNull(r["StaffID"]))
                                        {
                                            dto.StaffID = Convert.ToString(r["StaffID"]);
                                            // Convert.ToInt32 throws if StaffID is not numeric;
                                            // the catch then ends validation with Success false.
                                            dto.StaffIDInt = Convert.ToInt32(r["StaffID"]);
                                        }
                                        else
                                        {
                                            dto.IsStaff = false;
                                            if (dto.IsAdmin && dto.PermissionGroupTypeName.ToUpper() == "STAFF")
                                            {
                                                dto.PermissionGroupTypeName = "Restricted";
                                            }
                                        }

                                        // Staff code, email and the staff enabled flag fall back
                                        // to "" or false when their column is null.
                                        dto.StaffCode = "";
                                        if (!Convert.IsDBNull(r["StaffCode"]))
                                        {
                                            dto.StaffCode = Convert.ToString(r["StaffCode"]);
                                        }

                                        dto.StaffEmail = "";
                                        if (!Convert.IsDBNull(r["StaffEmail"]))
                                        {
                                            dto.StaffEmail = Convert.ToString(r["StaffEmail"]);
                                        }

                                        dto.StaffEnabled = false;
                                        if (!Convert.IsDBNull(r["StaffEnabled"]))
                                        {
                                            dto.StaffEnabled = Convert.ToBoolean(r["StaffEnabled"]);
                                        }

                                        // Login continues only if this row or an earlier one
                                        // marked the user as staff, admin or student. For example,
                                        // a row with some other type name and no Administrator
                                        // group goes to the "not a recognised Type" branch.
                                        if (dto.IsStaff || dto.IsAdmin || dto.IsStudent)
                                        {
                                            // IsEnabled follows the UserEnabled value read from
                                            // this row.
                                            if (dto.UserEnabled)
                                            {
                                                dto.IsEnabled = true;

                                                // With integrated authentication the password is not
                                                // checked at all, and continue moves on so the next
                                                // row is checked in the same way.
                                                if (integratedAuthentication)
                                                {
                                                    dto.IsPasswordOk = true;
                                                    dto.Success = true;

                                                    continue;
                                                }

                                                // A null stored password becomes "", and
                                                // LoginHelper.ValidateUserPassword decides whether
                                                // the supplied password matches it.
                                                string storedPassword = "";

                                                if (!Convert.IsDBNull(r["Password"]))
                                                {
                                                    storedPassword = Convert.ToString(r["Password"]);
                                                }

                                                // After a match the loop goes on, so later rows can
                                                // still add permission groups to the DTO.
                                                if (LoginHelper.ValidateUserPassword(userPassword, storedPassword))
                                                {
                                                    dto.IsPasswordOk = true;
                                                    dto.Success = true;

                                                    continue;
                                                }
                                                else
                                                {
                                                    // A wrong password stops the loop at the first row
                                                    // that fails. Success stays true because the lookup
                                                    // itself worked; the rejection shows through
                                                    // IsPasswordOk, and later through IsLoggedInOk being
                                                    // false. ErrorAttemptCount is kept on the caller's
                                                    // DTO, so it keeps counting across calls that reuse
                                                    // that DTO.
                                                    dto.IsPasswordOk = false;
                                                    dto.ErrorAttemptCount = dto.ErrorAttemptCount + 1;
                                                    dto.ErrMsg = dto.FriendlyMsg = "Password is Invalid";
                                                    dto.Success = true;

                                                    break;
                                                }
                                            }
                                            else
                                            {
                                                // A disabled account also breaks out of the loop,
                                                // with Success true and the user name included in
                                                // the message.
                                                dto.IsEnabled = false;
                                                dto.ErrorAttemptCount = dto.ErrorAttemptCount + 1;
                                                dto.ErrMsg = dto.FriendlyMsg = "UserName '" + username + "' is Disabled";
                                                dto.Success = true;

                                                break;
                                            }
                                        }
                                        else
                                        {
                                            // The user name comes from the argument, not from the
                                            // row, so the message echoes exactly what the caller
                                            // sent.
                                            dto.ErrorAttemptCount = dto.ErrorAttemptCount + 1;
                                            dto.ErrMsg = dto.FriendlyMsg = "User '" + username + "' is not a recognised Type (Staff, Admin or Student)";
                                            dto.Success = true;

                                            break;
                                        }
                                    }
                                }
                                else
                                {
                                    // With no rows the attempt is counted and Success is true
                                    // because the query ran; only IsLoggedInOk shows that the
                                    // login was refused.
                                    dto.ErrorAttemptCount = dto.ErrorAttemptCount + 1;
                                    dto.ErrMsg = dto.FriendlyMsg = "UserName '" + username + "' not found";
                                    dto.Success = true;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Database or conversion errors set Success false, which also makes IsLoggedInOk
                // false below, and they are traced together with the user name.
                dto.Success = false;
                dto.ErrMsg = "Error in ValidateUserIDpassword() : (" + ex.Message + ")";
                dto.FriendlyMsg = "An error occured Validating User Credentials";

                Trace.TraceErrorDAL(_SessionId, methodPath, ex.Message, _ConnectionString, ex, username);
            }

            // This is the final decision, and all three flags must be true. For example, a user
            // who is found, enabled and gives the right password is marked logged in; the attempt
            // count goes back to 0 and both messages are cleared. A wrong password leaves
            // IsPasswordOk false, and "Password is Invalid" stays in ErrMsg.
            if (dto.Success && dto.IsPasswordOk && dto.IsEnabled)
            {
                dto.IsLoggedInOk = true;
                dto.IntegratedAuthentication = integratedAuthentication;
                dto.WhenLoggedIn = DateTime.Now;
                dto.ErrorAttemptCount = 0;
                dto.ErrMsg = "";
                dto.FriendlyMsg = "";
            }
            else
            {
                dto.IsLoggedInOk = false;
            }

            // IsAssigned is set on every path that reaches this point, failures included.
            dto.IsAssigned = true;

            return dto;
        }

        //=====================================================================================
        public UserDetsDTO ValidateDemoUser(UserDetsDTO dto, string username)
        {
            // Fills the DTO as a logged-in demo staff user without any database call or password
            // check. UserId and StaffID are -1, the group is "Standard" and
            // IntegratedAuthentication is true. The user name is stored as given, not lower-cased
            // as in ValidateUserIDpassword.
            dto.UserName = username;
            dto.UserId = -1;
            dto.UserEnabled = true;
            dto.UserTitle = "";
            dto.UserForename = "DEMO";
            dto.UserSurname = "USER";
            dto.UserEmail = "";
            dto.UserMobile = "";
            dto.PermissionGroupName = "Standard";
            dto.StaffID = "-1";
            dto.IsStaff = true;
            dto.PermissionGroupTypeName = "STAFF";
            dto.StaffCode = "DEMO";
            dto.StaffEnabled = true;
            dto.IsEnabled = true;
            dto.IsPasswordOk = true;
            dto.Success = true;
            dto.IsLoggedInOk = true;
            dto.IntegratedAuthentication = true;
            dto.WhenLoggedIn = DateTime.Now;
            dto.ErrorAttemptCount = 0;
            dto.ErrMsg = "";
            dto.FriendlyMsg = "";
            dto.IsAssigned = true;

            return dto;
        }

        //=====================================================================================
        public StudentDetsDTO RetrieveStudentUser(string academicYear, int userID, string username)
        {
            // Success starts false and becomes true both when a row is read and when none is
            // found; only an exception leaves it false.
            var response = new StudentDetsDTO();
            response.Success = false;

            try
            {
                string parameterName1 = "@AcademicYearID";
                string parameterName2 = "@UserID";
                string parameterName3 = "@Username";

                using (SqlConnection objConn = new SqlConnection(_ConnectionString))
                {
                    // academicYear is sent as a string to @AcademicYearID, and its SQL type is
                    // inferred from that string.
                    var prmName1 = new SqlParameter(parameterName1, academicYear);
                    var prmName2 = new SqlParameter(parameterName2, userID);
                    var prmName3 = new SqlParameter(parameterName3, username);

                    using (SqlCommand objCmd = new SqlCommand(_UserStudentSP, objConn))
                    {
                        objCmd.CommandType = CommandType.StoredProcedure;

                        objCmd.Parameters.Add(prmName1);
                        objCmd.Parameters.Add(prmName2);
                        objCmd.Parameters.Add(prmName3);

                        // Fill opens and closes the connection by itself, so no Open call is
                        // needed.
                        SqlDataAdapter objAdapt = new SqlDataAdapter(objCmd);
                        DataSet objData = new DataSet();

                        objAdapt.Fill(objData);

                        if (objData.Tables[0].Rows.Count >= 1)
                        {
                            // Only the first row is used; the break that follows ignores any other
                            // rows.
                            foreach (DataRow r in objData.Tables[0].Rows)
                            {
                                response.AcademicYearID = academicYear;
                                response.UserName = Convert.ToString(r["UserName"]);
                                response.UserId = Convert.ToInt32(r["userID"]);

                                response.StudentRef = "";
                                if (!Convert.IsDBNull(r["StudentRef"]))
                                {
                                    response.StudentRef = Convert.ToString(r["StudentRef"]);
                                }

                                response.IsEMStudent = false;
                                if (!Convert.IsDBNull(r["EMStudent"]))
                                {
                                    // Each flag is true only for "Y" or "y"; any other value, or
                                    // null, gives false.
                                    response.IsEMStudent = Convert.ToString(r["EMStudent"]).ToUpper() == "Y";
                                }

                                response.IsVAStudent = false;
                                if (!Convert.IsDBNull(r["VAStudent"]))
                                {
                                    response.IsVAStudent = Convert.ToString(r["VAStudent"]).ToUpper() == "Y";
                                }

                                response.Success = true;

                                break;
                            }
                        }
                        else
                        {
                            // A missing student is reported in ErrMsg with Success still true, so
                            // callers cannot rely on Success alone to know whether a student was
                            // found.
                            response.ErrMsg = response.FriendlyMsg = "Student UserName '" + username + "' not found";
                            response.Success = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                response.Success = false;
                response.ErrMsg = "Error in ValidateUserIDpassword() : (" + ex.Message + ")";
                response.FriendlyMsg = "An error occured Validating User Credentials";
            }

            return response;
        }

        //=====================================================================================
        public UserListDTO LoadAllStaff()
        {
            // methodPath and startTicks feed the timing trace in the finally block, which runs on
            // every path once the connection-string check has passed.
            var fullMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodPath = _ClassName + "." + fullMethodName;
            long startTicks = DateTime.Now.Ticks;
            var response = new UserListDTO();

            // This return comes before the try, so no timing trace is written for a missing
            // connection string.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                response.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                response.ErrMsg = methodPath + ": ConnectionString is Missing";
                response.Success = false;

                return response;
            }

            var spName = _AllStaffSP;

            try
            {
                using (var objConn = new SqlConnection(this._ConnectionString))
                {
                    // No CommandType or timeout is set, so the bare procedure name runs as a text
                    // batch with the default command timeout.
                    using (var objCmd = new SqlCommand(spName, objConn))
                    {
                        SqlDataAdapter objAdapt = new SqlDataAdapter(objCmd);
                        var objData = new DataSet();

                        objAdapt.Fill(objData);

                        // An empty result counts as a failure here, with Success false, whereas
                        // LoadStaffForCourse returns success with an empty list.
                        if (objData.Tables[0].Rows.Count >= 1)
                        {
                            // ResultCount is the raw row count, not the number of DTOs added. For
                            // example, three rows for two users, or rows skipped below, still give
                            // 3.
                            response.ResultCount = objData.Tables[0].Rows.Count;

                            foreach (DataRow r in objData.Tables[0].Rows)
                            {
                                // Rows without a StaffID or a UserID are skipped silently.
                                if (!Convert.IsDBNull(r["StaffID"]))
                                {
                                    if (!Convert.IsDBNull(r["UserID"]))
                                    {
                                        int userID = Convert.ToInt32(r["UserID"]);

                                        // Several rows can share a UserID. The first row creates
                                        // the DTO and later rows only add permission groups. Find
                                        // scans the list from the start each time.
                                        UserDetsDTO thisDto = response.DTOlist.Find(f => f.UserId == userID);

                                        if (thisDto == null)
                                        {
                                            thisDto = new UserDetsDTO();
                                             thisDto.IsStaff = true;
                                            thisDto.StaffID = Convert.ToString(r["StaffID"]);
                                            thisDto.StaffIDInt = Convert.ToInt32(r["StaffID"]);
                                            thisDto.UserId = Convert.ToInt32(r["UserID"]);

                                            thisDto.UserEnabled = false;
                                            if (!Convert.IsDBNull(r["UserEnabled"]))
                                            {
                                                thisDto.UserEnabled = Convert.ToBoolean(r["UserEnabled"]);
                                            }

                                            thisDto.StaffEnabled = false;
                                            if (!Convert.IsDBNull(r["StaffEnabled"]))
                                            {
                                                thisDto.StaffEnabled = Convert.ToBoolean(r["StaffEnabled"]);
                                            }

                                            // A user is added only if enabled both as a user and
                                            // as staff. If the first row for a UserID fails this
                                            // test, no DTO is added, so the next row for the same
                                            // UserID creates a fresh DTO and is tested again.
                                            if (thisDto.UserEnabled && thisDto.StaffEnabled)
                                            {
                                                thisDto.IsEnabled = true;
                                                thisDto.StaffCode = "";

                                                if (!Convert.IsDBNull(r["StaffCode"]))
                                                {
                                                    thisDto.StaffCode = Convert.ToString(r["StaffCode"]);
                                                }

                                                thisDto.UserForename = "";
                                                if (!Convert.IsDBNull(r["Forenames"]))
                                                {
                                                    thisDto.UserForename = Convert.ToString(r["Forenames"]);
                                                }

                                                thisDto.UserSurname = "";
                                                if (!Convert.IsDBNull(r["Surname"]))
                                                {
                                                    thisDto.UserSurname = Convert.ToString(r["Surname"]);
                                                }

                                                thisDto.StaffEmail = "";
                                                if (!Convert.IsDBNull(r["StaffEmail"]))
                                                {
                                                    thisDto.StaffEmail = Convert.ToString(r["StaffEmail"]);
                                                }

                                                thisDto.StaffMobile = "";
                                                if (!Convert.IsDBNull(r["Mobiletelephone"]))
                                                {
                                                    thisDto.StaffMobile = Convert.ToString(r["Mobiletelephone"]);
                                                }

                                                thisDto.PermissionGroupName = "";
                                                if (!Convert.IsDBNull(r["PermissionGroupName"]))
                                                {
                                                    thisDto.PermissionGroupName = Convert.ToString(r["PermissionGroupName"]);
                                                }

                                                // Only "Administrator" sets IsAdmin here; "Markbook
                                                // Administrator" is not flagged by this method.
                                                if (thisDto.PermissionGroupName.ToUpper() == "ADMINISTRATOR")
                                                {
                                                    thisDto.IsAdmin = true;
                                                }

                                                thisDto.PermissionGroupTypeName = "";
                                                if (!Convert.IsDBNull(r["PermissionGroupTypeName"]))
                                                {
                                                    thisDto.PermissionGroupTypeName = Convert.ToString(r["PermissionGroupTypeName"]);
                                                }

                                                response.DTOlist.Add(thisDto);
                                            }
                                        }
                                        else
                                        {
                                            // Later rows for a user already in the list only add
                                            // their group, so "Standard" followed by
                                            // "Administrator" gives "Standard,Administrator" with
                                            // IsAdmin true. Their other columns are ignored.
                                            if (!Convert.IsDBNull(r["PermissionGroupName"]))
                                            {
                                                var permissionGroupName = Convert.ToString(r["PermissionGroupName"]);

                                                if (permissionGroupName.ToUpper() == "ADMINISTRATOR")
                                                {
                                                    thisDto.IsAdmin = true;
                                                }

                                                if (string.IsNullOrEmpty(thisDto.PermissionGroupName))
                                                {
                                                    thisDto.PermissionGroupName = permissionGroupName;
                                                }
                                                else
                                                {
                                                    thisDto.PermissionGroupName = thisDto.PermissionGroupName + "," + permissionGroupName;
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            response.Success = true;
                        }
                        else
                        {
                            response.ResultCount = 0;
                            response.Success = false;
                            response.ErrMsg = "Unable to load Staff (rowcount=0)";
                            response.FriendlyMsg = "Unable to load Staff";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text names the procedure, and FriendlyMsg reports a timeout whenever
                // that text contains "TIMEOUT" in any letter case.
                var errMsg = "SQL Error from " + methodPath + " (" + spName + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    response.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    response.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }

                // _UserName is inherited and is not set in this class.
                Trace.TraceErrorDAL(_SessionId, methodPath, errMsg, _ConnectionString, ex, _UserName);
                response.ErrMsg = errMsg;
                response.ResultCount = 0;
                response.Success = false;
            }
            finally
            {
                // This runs after success or failure inside the try and records the elapsed ticks
                // together with the final response.
                Trace.TraceTimeDifference(_SessionId, methodPath, response, startTicks, DateTime.Now.Ticks);
            }

            return response;
        }

        //=====================================================================================
        public UserListDTO LoadStaffForCourse(int courseID)
        {
            // Follows the same steps as LoadAllStaff, but sends a course ID, uses the configured
            // timeout and adds one DTO for each qualifying row.
            var fullMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodPath = _ClassName + "." + fullMethodName;
            long startTicks = DateTime.Now.Ticks;
            var response = new UserListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                response.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                response.ErrMsg = methodPath + ": ConnectionString is Missing";
                response.Success = false;

                return response;
            }

            var spName = _CourseStaffSP;

            try
            {
                using (var objConn = new SqlConnection(_ConnectionString))
                {
                    var prmCourseID = new SqlParameter("@CourseID", courseID);

                    using (var objCmd = new SqlCommand(spName, objConn))
                    {
                        // _TimeoutSeconds is inherited from the base class; LoadAllStaff uses the
                        // default timeout instead.
                        objCmd.CommandTimeout = _TimeoutSeconds;
                        objCmd.CommandType = CommandType.StoredProcedure;
                        objCmd.Parameters.Add(prmCourseID);

                        SqlDataAdapter objAdapt = new SqlDataAdapter(objCmd);
                        var objData = new DataSet();

                        objAdapt.Fill(objData);

                        // ResultCount counts every returned row, including rows skipped below.
                        // Zero rows still ends with Success true and an empty list.
                        response.ResultCount = objData.Tables[0].Rows.Count;

                        foreach (DataRow r in objData.Tables[0].Rows)
                        {
                            if (!Convert.IsDBNull(r["StaffID"]))
                            {
                                if (!Convert.IsDBNull(r["UserID"]))
                                {
                                    // Unlike LoadAllStaff, this method does not check for a
                                    // repeated UserID, so two enabled rows for the same user
                                    // produce two DTOs. Permission groups are not read, so IsAdmin
                                    // and PermissionGroupName keep their defaults.
                                    UserDetsDTO thisDto = new UserDetsDTO();

                                    thisDto.IsStaff = true;
                                    thisDto.StaffID = Convert.ToString(r["StaffID"]);
                                    thisDto.StaffIDInt = Convert.ToInt32(r["StaffID"]);
                                    thisDto.UserId = Convert.ToInt32(r["UserID"]);

                                    thisDto.UserEnabled = false;
                                    if (!Convert.IsDBNull(r["UserEnabled"]))
                                    {
                                        thisDto.UserEnabled = Convert.ToBoolean(r["UserEnabled"]);
                                    }

                                    thisDto.StaffEnabled = false;
                                    if (!Convert.IsDBNull(r["StaffEnabled"]))
                                    {
                                        thisDto.StaffEnabled = Convert.ToBoolean(r["StaffEnabled"]);
                                    }

                                    // Users who are not enabled both as a user and as staff are
                                    // left out of the list.
                                    if (thisDto.UserEnabled && thisDto.StaffEnabled)
                                    {
                                        thisDto.IsEnabled = true;
                                        thisDto.StaffCode = "";

                                        if (!Convert.IsDBNull(r["StaffCode"]))
                                        {
                                            thisDto.StaffCode = Convert.ToString(r["StaffCode"]);
                                        }

                                        thisDto.UserForename = "";
                                        if (!Convert.IsDBNull(r["Forenames"]))
                                        {
                                            thisDto.UserForename = Convert.ToString(r["Forenames"]);
                                        }

                                        thisDto.UserSurname = "";
                                        if (!Convert.IsDBNull(r["Surname"]))
                                        {
                                            thisDto.UserSurname = Convert.ToString(r["Surname"]);
                                        }

                                        thisDto.StaffEmail = "";
                                        if (!Convert.IsDBNull(r["StaffEmail"]))
                                        {
                                            thisDto.StaffEmail = Convert.ToString(r["StaffEmail"]);
                                        }

                                        thisDto.StaffMobile = "";
                                        if (!Convert.IsDBNull(r["Mobiletelephone"]))
                                        {
                                            thisDto.StaffMobile = Convert.ToString(r["Mobiletelephone"]);
                                        }

                                        response.DTOlist.Add(thisDto);
                                    }
                                }
                            }
                        }

                        response.Success = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Errors are handled as in LoadAllStaff: the procedure name goes into ErrMsg, and
                // timeouts get their own FriendlyMsg.
                var errMsg = "SQL Error from " + methodPath + " (" + spName + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    response.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    response.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }

                Trace.TraceErrorDAL(_SessionId, methodPath, errMsg, _ConnectionString, ex, _UserName);
                response.ErrMsg = errMsg;
                response.ResultCount = 0;
                response.Success = false;
            }
            finally
            {
                // The elapsed time is traced whether the load succeeded or failed.
                Trace.TraceTimeDifference(_SessionId, methodPath, response, startTicks, DateTime.Now.Ticks);
            }

            return response;
        }
    }
}
