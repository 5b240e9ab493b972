/*
 * Runs department-related stored procedures and one inline SQL query against SQL Server, and maps
 * the rows into DTOs for departments, teaching groups and students. Each method builds a
 * ClassName.MethodName tag for tracing, notes the start ticks and creates its result: a DTO, or a
 * plain string in SelectDepartmentName. It returns early if the inherited connection string is
 * empty, then runs the command inside a try and maps rows with defaults for NULL columns. On an
 * exception most methods trace the error and mark the DTO failed instead of throwing. The
 * connection string, timeout, session id and user name come from the base class and are shared by
 * all methods. Each call opens and disposes its own connection, so no call order is needed.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
//
using TC.DAL.Utils;
using TC.DAL.DataMGT.DTO;
//
namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Holds no instance fields of its own; every method reads _ConnectionString, _TimeoutSeconds,
    /// _SessionId and _UserName from BaseMGR, so one instance can serve any number of calls in any
    /// order.
    /// </summary>
    public class DepartmentMGR : BaseMGR
    {

        #region constructor

        /// <summary>
        /// constructor
        /// </summary>
        public DepartmentMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // Runs after the base constructor, so an instance that exists had a non-empty
            // connection string when it was built; the same test at the top of each method only
            // matters if the inherited field changes later.
            if (string.IsNullOrEmpty(_ConnectionString)) { throw new Exception("Missing Connection String"); };
        }

        #endregion

        #region Private Constants

        /// <summary>
        /// Evaluated once, during the type's static initialization: the stack frame created here
        /// belongs to that initializer, so DeclaringType is this class and its name need not be
        /// typed in. It is passed through StringUtils.ShortenFullNamespace and prefixes every trace
        /// and error text as ClassName.MethodName.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new System.Diagnostics.StackFrame()).GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Stored procedure names, each run with CommandType.StoredProcedure by one method. The
        /// parameter names are written in the calling methods, so renaming a procedure only needs
        /// the string here, but changing its parameters needs the matching method changed too.
        /// </summary>
        private static string _SelectDeptsForStudents = "sp_WebPlus_DepartmentForEnrolments";
        private static string _SelectDeptNameSP = "sp_WebPlus_DepartmentNameSelect";
        private static string _SelectAllDeptsSP = "sp_WebPlus_Departments_Select";
        private static string _SelectGroupsForDepartmentSP = "sp_WebPlus_DepartmentTeachingGroups_Select";
        private static string _SelectStudentsForDepartmentSP = "sp_WebPlus_DepartmentStudents_Select";
        private static string _SelectVAStudentsForDepartmentSP = "sp_WebPlus_VAStudents_Select";
        private static string _SelectEMStudentsForDepartmentSP = "sp_WebPlus_EMStudents_Select";
        private static string _SelectEMUniqueStudentsSP = "sp_WebPlus_EMUniqueStudents_Select";
        private static string _SelectVASkillStudentsSP = "sp_WebPlus_VASkills_Select";
        private static string _SelectEMSkillStudentsSP = "sp_WebPlus_EMSkills_Select";

        private static string _UpdateStaffDeptSP = "sp_WebPlus_StaffDepartment_Update"; // @AcademicYearID, @StaffId, @DepartmentID
        /// <summary>
        /// The only inline query in the class, run as CommandType.Text by GetDepartmentForName.
        /// Year and name are sent as SQL parameters, not concatenated into the text. Rows are
        /// sorted by RecordStatus and only the first is read, so the sort decides which record is
        /// returned when a name occurs more than once in a year.
        /// </summary>
        private static string _SelectDeptByNameSQL = "SELECT * FROM OGP_CollegeStructure WHERE AcademicYearID = @AcademicYearID AND CollegeStructureName = @DepartmentName ORDER BY RecordStatus  -- Obsolete at bottom";

        #endregion

        #region Public Methods

        /// <summary>
        /// Load the single Department Name that the Head of Department is assigned to.
        /// </summary>
        public string SelectDepartmentName()
        {
            #region standard boilerplate variables

            // Returns one string that can be a department name, an empty string, or error text.
            // Error text starts with "Error:" when the connection string is missing, or with "SQL
            // Error from" after an exception. Callers can only tell a name from an error by its
            // content. The procedure is called with no parameters, and this method writes no
            // timing trace.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            // Starts empty, so a procedure that returns no row leaves the result as "".
            string deptName = "";

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // Can't call the DB! Please refer to your administrator
                deptName = "Error: " + classMethod + ": ConnectionString is Missing";

                return deptName;
            }

            #endregion


            // Define SQL Command
            string sql = _SelectDeptNameSP;


            #region Sql

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar needs an open connection. SqlDataAdapter.Fill, used by the
                    // list methods, opens and closes a closed connection by itself, which is why
                    // those methods skip Open.
                    con.Open();

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        // returns deptName only, as string

                        object deptvalue = cmd.ExecuteScalar();

                        // ExecuteScalar returns null when there is no row, which keeps deptName
                        // empty. A NULL first column arrives as DBNull, which Convert.ToString
                        // turns into an empty string, so both cases give "".
                        if (deptvalue != null)
                        {
                            deptName = Convert.ToString(deptvalue);
                        }

                    }
                }

            }
            catch (Exception ex)
            {
                // The message carries the method tag, the procedure name and the exception text,
                // e.g. "SQL Error from DepartmentMGR.SelectDepartmentName (sp_...): ...".
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;

                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);

                // The traced error text is returned in place of the name, so callers must not
                // display the result blindly as a department.
                deptName = errMsg;
            }

            #endregion

            // Reached on success, on no row and after a caught exception alike.
            return deptName;
        }

        /// <summary>
        /// Load a list of  all departments.
        /// </summary>
        public DepartmentListDTO LoadAllDepartments(string selectedYear, int staffId)
        {
            #region standard boilerplate variables

            // Loads the departments for a year and a staff member into DTOlist. Each entry carries
            // its ID, name, group count and whether it is assigned to that staff member.
            // ResultCount is the number of rows returned. Failures set Success false with ErrMsg
            // and FriendlyMsg instead of throwing.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            DepartmentListDTO dto = new DepartmentListDTO();

            #endregion

            #region ConnectionString missing

            // Returns before any database work, with the same text in FriendlyMsg and ErrMsg; no
            // timing trace is written on this path. The same guard opens every DTO-returning
            // method below.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // A staff id of zero or below returns Success true with nothing added to DTOlist,
            // without querying or tracing. For example, staffId = 0 never reaches the procedure,
            // while staffId = 7 runs it.
            if (staffId <= 0)
            {
                dto.Success = true;
                return dto;
            }

            // Define SQL Command
            string sql = _SelectAllDeptsSP;  

            #region Sql

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@StaffID";
 
                    // SqlParameter infers the SQL type from the .NET value, so the year is sent as
                    // text and staffId as an int; the procedure must accept these types.
                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    SqlParameter paramStaffID = new SqlParameter(param2Name, staffId);
              
                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID); 
                        cmd.Parameters.Add(paramStaffID); 

                        int ordID;

                        // Fill opens the connection, runs the procedure and closes it again. Only
                        // the first result table is read; if the procedure returned no result set,
                        // Tables[0] would throw, and the catch turns that into a failed DTO.
                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            DepartmentDTO dtoEntry = new DepartmentDTO();

                            // ID is required: a NULL ID makes Convert.ToInt32 throw
                            // InvalidCastException, which ends the loop in the catch. StaffFlag,
                            // Department and GroupCount fall back to false, "" and 0. Example: a
                            // row with ID 12, StaffFlag NULL, Department "Maths" and GroupCount 3
                            // becomes an entry with ID 12, not assigned, "Maths", 3.
                            ordID = Convert.ToInt32(dr["ID"]);
                            dtoEntry.ID = ordID;

                            dtoEntry.IsAssignedToStaff = false;
                            if (!Convert.IsDBNull(dr["StaffFlag"]))
                            {
                                dtoEntry.IsAssignedToStaff = Convert.ToBoolean(dr["StaffFlag"]);
                            }

                            dtoEntry.DepartmentName = "";
                            if (!Convert.IsDBNull(dr["Department"]))
                            {
                                dtoEntry.DepartmentName = Convert.ToString(dr["Department"]);
                            }

                            dtoEntry.GroupCount = 0;
                            if (!Convert.IsDBNull(dr["GroupCount"]))
                            {
                                dtoEntry.GroupCount = Convert.ToInt32(dr["GroupCount"]);
                            }

                            dto.DTOlist.Add(dtoEntry);
                        }

                        // Set only after every row has mapped. If a row fails part way, the
                        // entries already added stay in DTOlist, while the catch sets ResultCount
                        // to 0 and Success to false.
                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                // The friendly text is chosen by a case-insensitive search for "TIMEOUT" anywhere
                // in the full error string. A SqlException whose message contains "Timeout
                // expired" gives "The SQL Operation Timed out"; anything else gives the generic
                // text naming the method.
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            // Optional performance logging
            var miscInfo = "Year=" + selectedYear;
            // Runs after success and after a caught failure alike, logging the elapsed ticks since
            // ticksThen with the year as extra context.
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Load a list of teaching groups for a department.
        /// </summary>
        public TeachingGroupListDTO LoadGroupsForDepartment(string selectedYear, string departmentName)
        {
            #region standard boilerplate variables

            // Loads the teaching groups of one named department in a year, one TeachingGroupDTO
            // per returned row in the procedure's order. The list is meant for choosing a group
            // rather than editing it, so no ownership is filled in.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectGroupsForDepartmentSP;

            #region Sql

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@DepartmentName";
 
                    // The department is identified by its name, not its ID, so the text must match
                    // what the procedure compares against.
                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    SqlParameter paramDeptName = new SqlParameter(param2Name, departmentName);
              
                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID); 
                        cmd.Parameters.Add(paramDeptName); 

                        // header data
                        int groupId;
                        int courseId;
                        string courseCode;
                        string courseTitle;
                        string groupCode;
                        string groupTitle;
                        string groupTypeProduct;
                        string recordStatus;
                        string deptIdList;

                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            TeachingGroupDTO dtoEntry = new TeachingGroupDTO();

                            // TeachingGroupID and CourseID must be non-NULL, or Convert.ToInt32
                            // throws and the whole call fails. Each text column below defaults to
                            // "" when NULL, so a row with only the two IDs still maps.
                            groupId = Convert.ToInt32(dr["TeachingGroupID"]);
                            dtoEntry.GroupID = groupId;

                            courseId = Convert.ToInt32(dr["CourseID"]);
                            dtoEntry.CourseID = courseId;

                            courseCode = "";
                            if (!Convert.IsDBNull(dr["CourseCode"]))
                            {
                                courseCode = Convert.ToString(dr["CourseCode"]);
                            }
                            dtoEntry.CourseCode = courseCode;

                            courseTitle = "";
                            if (!Convert.IsDBNull(dr["CourseTitle"]))
                            {
                                courseTitle = Convert.ToString(dr["CourseTitle"]);
                            }
                            dtoEntry.CourseTitle = courseTitle;

                            groupCode = "";
                            if (!Convert.IsDBNull(dr["TeachingGroupCode"]))
                            {
                                groupCode = Convert.ToString(dr["TeachingGroupCode"]);
                            }
                            dtoEntry.GroupCode = groupCode;

                            groupTitle = "";
                            if (!Convert.IsDBNull(dr["TeachingGroupTitle"]))
                            {
                                groupTitle = Convert.ToString(dr["TeachingGroupTitle"]);
                            }
                            dtoEntry.GroupTitle = groupTitle;

                            groupTypeProduct = "";
                            if (!Convert.IsDBNull(dr["TeachingGroupType"]))
                            {
                                groupTypeProduct = Convert.ToString(dr["TeachingGroupType"]);
                            }
                            dtoEntry.GroupTypeProduct = groupTypeProduct;

                            recordStatus = "";
                            if (!Convert.IsDBNull(dr["RecordStatus"]))
                            {
                                recordStatus = Convert.ToString(dr["RecordStatus"]);
                            }
                            dtoEntry.RecordStatus = recordStatus;

                            // hardwire this situation
                            dtoEntry.DepartmentName = departmentName;

                            // DepartmentIDs is copied as the raw string the procedure returns; it
                            // is not split or parsed here. The department name set just above
                            // comes from the argument, not the row, so every entry carries exactly
                            // the name the caller passed.
                            deptIdList = "";
                            if (!Convert.IsDBNull(dr["DepartmentIDs"]))
                            {
                                deptIdList = Convert.ToString(dr["DepartmentIDs"]);
                            }
                            dtoEntry.DepartmentIdList = deptIdList;

                            // Permissions - Not Relevant. This ListDTO is not used for edits, just to launch an edit
                            dtoEntry.GroupOwnerStaffID = -1;

                            dto.DTOlist.Add(dtoEntry);
                        }

                        // Success is set only after every row has mapped; an exception in any row
                        // ends the loop in the catch and marks the whole result failed.
                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            // Optional performance logging
            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Get Departments for students
        /// </summary>
        public DepartmentListDTO DEPRECATED_LoadDepartmentsForStudents(string VAEngMatType, StudentListDTO dtoStudents)
        {
            #region standard boilerplate variables

            // Looks up the departments for a set of students in one procedure call, returns them
            // as a DepartmentListDTO, and writes each department name back onto the matching
            // StudentDTO. That write-back changes the caller's dtoStudents list as a side effect.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            DepartmentListDTO dto = new DepartmentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion


            // Builds the comma-separated ID list for @EnrolmentIDs: IDs 5, 9 and 14 give "5,9,14",
            // and a single student gives "5" with no comma. Duplicate IDs are repeated. The loop
            // is outside the try, so a null dtoStudents throws to the caller.
            string engEnrolmentIDList = "";

            #region compile csv list of id numbers

            foreach (StudentDTO item in dtoStudents.DTOlist)
            {
                if (string.IsNullOrEmpty(engEnrolmentIDList))
                {
                    engEnrolmentIDList = item.ID.ToString();
                }
                else
                {
                    engEnrolmentIDList = engEnrolmentIDList + "," + item.ID.ToString();
                }
            }

            #endregion

            // With no students the method skips the database and the timing trace, and returns the
            // DTO with Success and ResultCount as constructed, neither set here.
            if (!string.IsNullOrEmpty(engEnrolmentIDList))
            {
                // Define SQL Command
                string sql = _SelectDeptsForStudents;

                #region SQL

                try
                {

                    string param1Name = "@VAEngMatType";
                    string param2Name = "@EnrolmentIDs";

                    using (var con = new SqlConnection(_ConnectionString))
                    {
                        SqlParameter paramEngMat = new SqlParameter(param1Name, VAEngMatType);
                        SqlParameter paramIds = new SqlParameter(param2Name, engEnrolmentIDList);

                        using (var cmd = new SqlCommand(sql, con))
                        {
                            cmd.CommandTimeout = _TimeoutSeconds;
                            cmd.CommandType = CommandType.StoredProcedure;

                            cmd.Parameters.Add(paramEngMat);
                            cmd.Parameters.Add(paramIds);

                            var sda = new SqlDataAdapter(cmd);
                            var ds = new DataSet();
                            sda.Fill(ds);
                            // Counts only rows with a non-NULL ID, so ResultCount can be lower
                            // than the number of rows returned. For example, 4 rows with one NULL
                            // ID give 3.
                            dto.ResultCount = 0;

                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                                // row may exist but with an id that doesn't match the primary
                                // key that we're allowed to see
                                if (!Convert.IsDBNull(dr["ID"]))
                                {
                                    dto.ResultCount = dto.ResultCount + 1;

                                    DepartmentDTO dtoEntry = new DepartmentDTO();

                                    dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                                    dtoEntry.DepartmentName = "";
                                    if (!Convert.IsDBNull(dr["DepartmentName"]))
                                    {
                                        dtoEntry.DepartmentName = Convert.ToString(dr["DepartmentName"]);
                                    }

                                    dto.DTOlist.Add(dtoEntry);

                                    // Read entry from main student list 
                                    foreach (StudentDTO xdto in dtoStudents.DTOlist)
                                    {
                                        // Searches the caller's list in order for the first
                                        // student whose ID equals the returned row ID. Because of
                                        // the break, only that first match is updated when IDs
                                        // repeat. A returned row with no matching student still
                                        // stays in DTOlist. The cost grows with rows times
                                        // students.
                                        if (xdto.ID == dtoEntry.ID)
                                        {
                                            xdto.DepartmentName = dtoEntry.DepartmentName;
                                            break;
                                        }

                                    }



                                }
                            }
                            dto.Success = true;
                        }
                    }

                }

                catch (Exception ex)
                {
                    string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                    Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                    // Here the error is traced before the friendly text is chosen; the DTO ends in
                    // the same failed state as in the other loaders.
                    if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                    dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
                }

                #endregion

                // Optional performance logging
                Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, "");
            }

            // Returned whether or not the ID list was empty; when it was, nothing in the DTO was
            // set by this method.
            return dto;
        }

        /// <summary>
        /// Load a list of students for a department, 
        /// based on the Main person edit screen list and select option
        /// </summary>
        public StudentListDTO LoadStudentsForDepartmentVA(string selectedYear, string departmentName, int maxRowsAllowed)
        {
            #region standard boilerplate variables

            // Loads the students of one department for a year through the VA procedure. Each row
            // is mapped by StudentDTO.CopyDataRowVA, and at most maxRowsAllowed entries are kept
            // in DTOlist.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectVAStudentsForDepartmentSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@SearchType";
                    string param3Name = "@SearchCode";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear); 
                    // @SearchType is fixed to "DEPARTMENT", so this procedure is always searched
                    // by department, with departmentName as the search code.
                    SqlParameter paramSearcType = new SqlParameter(param2Name, "DEPARTMENT");
                    SqlParameter paramSearchCode = new SqlParameter(param3Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramSearcType); 
                        cmd.Parameters.Add(paramSearchCode);
 
                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        // Holds the full number of rows returned, taken before the maxRowsAllowed
                        // cut, so it can exceed DTOlist.Count. Comparing the two shows whether the
                        // list was truncated.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO dtoEntry = new StudentDTO();

                            // ID is read outside the inner try. A NULL ID therefore fails the
                            // whole call, while an exception from CopyDataRowVA only affects that
                            // one entry.
                            dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                            try
                            {
                                dtoEntry.CopyDataRowVA(dr, selectedYear);

                                // The limit is checked after mapping but before adding, so the
                                // list stops at exactly maxRowsAllowed. With 2, rows one and two
                                // are added at counts 0 and 1, and row three sees count 2 and
                                // breaks. A limit of 0 or less gives an empty list. If
                                // CopyDataRowVA throws, this check is skipped and the entry is
                                // still added, so failed rows can go past the limit.
                                if (dto.DTOlist.Count >= maxRowsAllowed) { break; };
                            }
                            catch (Exception ex)
                            {
                                // any problems at this level, report once
                                // at front of warning strip
                                dtoEntry.DepartmentName = ex.Message;
                            }

                            // An entry whose mapping failed is added with the exception message in
                            // DepartmentName, so the caller sees the problem on that row while the
                            // call as a whole still succeeds.
                            dto.DTOlist.Add(dtoEntry);
                        }

                        // True even when some rows failed to map; only errors outside the per-row
                        // try, such as the query itself or a NULL ID, make it false.
                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            // The elapsed-time trace records the year and department name for this call.
            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Load a list of students for a department, 
        /// based on the Main person edit screen list and select option
        /// </summary>
        public StudentListDTO LoadStudentsForDepartmentEM(string selectedYear, string engMatType, string departmentName, int maxRowsAllowed)
        {
            #region standard boilerplate variables

            // Same flow as LoadStudentsForDepartmentVA, with an extra @EngMatType parameter taken
            // from engMatType and rows mapped by CopyDataRowEM.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectEMStudentsForDepartmentSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@EngMatType";
                    string param3Name = "@SearchType";
                    string param4Name = "@SearchCode";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear); 
                    SqlParameter paramEngMat = new SqlParameter(param2Name, engMatType);
                    // Fixed to "DEPARTMENT" as in the VA loader, with departmentName as the search
                    // code.
                    SqlParameter paramSearcType = new SqlParameter(param3Name, "DEPARTMENT");
                    SqlParameter paramSearchCode = new SqlParameter(param4Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramEngMat);
                        cmd.Parameters.Add(paramSearcType);
                        cmd.Parameters.Add(paramSearchCode);

                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        // The count before the maxRowsAllowed cut, so it may be larger than the
                        // list returned.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO dtoEntry = new StudentDTO();

                            dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                            try
                            {
                                dtoEntry.CopyDataRowEM(dr, selectedYear);

                                // Same limit rule as the VA method. For example, maxRowsAllowed 3
                                // keeps three entries. A row whose CopyDataRowEM throws skips the
                                // check and is still added, carrying the exception message.
                                if (dto.DTOlist.Count >= maxRowsAllowed) { break; };
                            }
                            catch (Exception ex)
                            {
                                // any problems at this level, report once
                                // at front of warning strip
                                dtoEntry.DepartmentName = ex.Message;
                            }

                            dto.DTOlist.Add(dtoEntry);
                        }

                        // True even if individual rows failed to map; their messages sit in
                        // DepartmentName.
                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Load a list of students for a department, regardless of how many teaching groups they are in
        /// </summary>
        public StudentListDTO LoadStudentsForDepartment(string selectedYear, string groupTypeProduct, string departmentName, int maxRowsAllowed)
        {
            #region standard boilerplate variables

            // Runs one procedure for both product kinds. groupTypeProduct is sent to the procedure
            // as @RowType and also picks the row mapper, so a single value decides both which rows
            // come back and how their columns are read.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectStudentsForDepartmentSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@RowType";
                    string param3Name = "@DepartmentName";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    // Despite the variable name, this parameter is @RowType and carries
                    // groupTypeProduct.
                    SqlParameter paramEngMat = new SqlParameter(param2Name, groupTypeProduct);
                    SqlParameter paramSearchCode = new SqlParameter(param3Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID); 
                        cmd.Parameters.Add(paramEngMat); 
                        cmd.Parameters.Add(paramSearchCode);

                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO dtoEntry = new StudentDTO();

                            dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                            try
                            {
                                // The comparison ignores case: "VA", "va" or "Va" use
                                // CopyDataRowVA, and any other value uses CopyDataRowEM. A null
                                // groupTypeProduct makes ToUpper throw inside this per-row try.
                                // Every row is then added with the exception message and without
                                // the limit check.
                                if (groupTypeProduct.ToUpper() == "VA")
                                {
                                    dtoEntry.CopyDataRowVA(dr, selectedYear);
                                }
                                else
                                {
                                    dtoEntry.CopyDataRowEM(dr, selectedYear);
                                };

                                // Same limit rule as the other loaders: the check comes before
                                // each add, so the list holds at most maxRowsAllowed successfully
                                // mapped entries.
                                if (dto.DTOlist.Count >= maxRowsAllowed) { break; };
                            }
                            catch (Exception ex)
                            {
                                // any problems at this level, report once
                                // at front of warning strip
                                dtoEntry.DepartmentName = ex.Message;
                            }

                            dto.DTOlist.Add(dtoEntry);
                        }

                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Load a list of unique students for a department, 
        /// based on the Main person edit screen list and select option.
        /// Could be used for EM only
        /// </summary>
        public StudentListDTO LoadUniqueStudentsForDepartmentEM(string selectedYear, string productType, string departmentName)
        {
            #region standard boilerplate variables

            // Loads students for one department through the unique-students procedure and maps
            // every row with CopyDataRowEM. There is no row limit and no per-row try, so any
            // mapping exception fails the whole call.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectEMUniqueStudentsSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@EngMatType";
                    string param3Name = "@SearchType";
                    string param4Name = "@SearchCode";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    SqlParameter paramEngMat = new SqlParameter(param2Name, productType);
                    // This method sends "DEPT" as @SearchType, where the other student loaders
                    // send "DEPARTMENT".
                    SqlParameter paramSearcType = new SqlParameter(param3Name, "DEPT");
                    SqlParameter paramSearchCode = new SqlParameter(param4Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramEngMat);
                        cmd.Parameters.Add(paramSearcType);
                        cmd.Parameters.Add(paramSearchCode);

                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        // Every row is added, so on success ResultCount equals DTOlist.Count.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO dtoEntry = new StudentDTO();

                            // Unlike the other student loaders, ID is not read here before the
                            // copy; whatever CopyDataRowEM sets is kept.
                            dtoEntry.CopyDataRowEM(dr, selectedYear);

                            // Overwrites any department name the copy set, so every entry carries
                            // the requested departmentName.
                            dtoEntry.DepartmentName = departmentName;

                            dto.DTOlist.Add(dtoEntry);

                        }

                        dto.Success = true;

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Get all skills for students in a department
        /// </summary>
        public StudentListDTO LoadSkillsForDepartmentVA(string selectedYear, string departmentName, int maxRowsAllowed)
        {
            #region standard boilerplate variables

            // Loads skill rows for the students of one department with CopySkillsRowVA. It uses
            // the same fixed "DEPARTMENT" search type, the same maxRowsAllowed limit and the same
            // per-row error handling as the student loaders.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectVASkillStudentsSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@SearchType";
                    string param3Name = "@SearchCode";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    // The search type is fixed; only the year and department name vary between
                    // calls.
                    SqlParameter paramSearcType = new SqlParameter(param2Name, "DEPARTMENT");
                    SqlParameter paramSearchCode = new SqlParameter(param3Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID); 
                        cmd.Parameters.Add(paramSearcType); 
                        cmd.Parameters.Add(paramSearchCode);
                        
                        // Here the adapter and DataSet are disposed by using blocks. Success is
                        // set inside them, after the loop, so it is only reached when every row
                        // was read without an uncaught exception.
                        using (var da = new SqlDataAdapter(cmd))
                        {
                            using (var ds = new DataSet())
                            {
                                da.Fill(ds);
                                dto.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    StudentDTO dtoEntry = new StudentDTO();

                                    dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                                    try
                                    {
                                        dtoEntry.CopySkillsRowVA(dr, selectedYear);

                                        // Checked before adding, so the list stops at
                                        // maxRowsAllowed entries. A row whose CopySkillsRowVA
                                        // throws skips this check and is still added with the
                                        // exception message.
                                        if (dto.DTOlist.Count >= maxRowsAllowed) { break; };
                                    }
                                    catch (Exception ex)
                                    {
                                        // any problems at this level, report once
                                        // at front of warning strip
                                        dtoEntry.DepartmentName = ex.Message;
                                    }

                                    dto.DTOlist.Add(dtoEntry);

                                }

                                dto.Success = true;
                            }
                        }

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion
            
            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }


        /// <summary>
        /// Get all skills for students in a department
        /// </summary>
        public StudentListDTO LoadSkillsForDepartmentEM(string selectedYear, string productType, string departmentName, int maxRowsAllowed)
        {
            #region standard boilerplate variables

            // Same flow as LoadSkillsForDepartmentVA, with productType sent as @EngMatType and
            // rows mapped by CopySkillsRowEM.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            StudentListDTO dto = new StudentListDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

           

            // Define SQL Command
            string sql = _SelectEMSkillStudentsSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    string param1Name = "@AcademicYearID";
                    string param2Name = "@EngMatType";
                    string param3Name = "@SearchType";
                    string param4Name = "@SearchCode";

                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    // productType fills @EngMatType; the search type below is fixed to
                    // "DEPARTMENT".
                    SqlParameter paramEngMat = new SqlParameter(param2Name, productType);
                    SqlParameter paramSearcType = new SqlParameter(param3Name, "DEPARTMENT");
                    SqlParameter paramSearchCode = new SqlParameter(param4Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramEngMat);
                        cmd.Parameters.Add(paramSearcType);
                        cmd.Parameters.Add(paramSearchCode);

                        // Adapter and DataSet are disposed when the block ends, after the rows
                        // have been copied into DTOs.
                        using (var da = new SqlDataAdapter(cmd))
                        {
                            using (var ds = new DataSet())
                            {
                                da.Fill(ds);
                                dto.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    StudentDTO dtoEntry = new StudentDTO();

                                    dtoEntry.ID = Convert.ToInt32(dr["ID"]);

                                    try
                                    {
                                        dtoEntry.CopySkillsRowEM(dr, selectedYear);

                                        // Same limit rule: at most maxRowsAllowed entries are
                                        // added unless a failing row skips the check.
                                        if (dto.DTOlist.Count >= maxRowsAllowed) { break; };
                                    }
                                    catch (Exception ex)
                                    {
                                        // any problems at this level, report once
                                        // at front of warning strip
                                        dtoEntry.DepartmentName = ex.Message;
                                    }

                                    dto.DTOlist.Add(dtoEntry);

                                }

                                dto.Success = true;
                            }

                        }
                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "A SQL error has occured (" + classMethod + ")"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            var miscInfo = "Year=" + selectedYear + " DepartmentName=" + departmentName;
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, miscInfo);

            return dto;
        }

        /// <summary>
        /// Staff joining this dept
        /// </summary>
        public BaseDTO JoinLeaveStaffDept(string selectedYear, int staffID, int deptIDToJoinLeave)
        {
            #region standard boilerplate variables

            // Runs the staff-department update procedure for one staff member, department and
            // year. Its scalar return code becomes Success: a code of 0 or above succeeds, and a
            // negative code fails.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            BaseDTO dto = new BaseDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _UpdateStaffDeptSP;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {

                    // Opened here because ExecuteScalar, unlike SqlDataAdapter.Fill, does not open
                    // the connection itself.
                    con.Open();

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@StaffId";
                    string param3Name = "@DepartmentID";
 
                    // staffID and deptIDToJoinLeave are sent as ints and the year as text,
                    // matching the parameter list noted on _UpdateStaffDeptSP.
                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    SqlParameter paramStaffID = new SqlParameter(param2Name, staffID);
                    SqlParameter paramDeptIDToJoinLeave = new SqlParameter(param3Name, deptIDToJoinLeave);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramStaffID);
                        cmd.Parameters.Add(paramDeptIDToJoinLeave);

                        // Returns the first column of the first row the procedure selects. Null
                        // means the procedure selected no row at all.
                        object obj = cmd.ExecuteScalar();
                        if (obj != null)
                        {
                            // A NULL return value arrives as DBNull, and Convert.ToInt32 throws;
                            // the catch reports that as "An error occured Updating the
                            // Department". Example: 0 or 5 gives Success true, while -1 or -7
                            // gives "Department could Not be Updated".
                            int result = Convert.ToInt32(obj);
                            if (result >= 0)
                            {
                                dto.Success = true;
                            }
                            else
                            {
                                // The -1 case and the default set identical values, so every
                                // negative code reports "Department could Not be Updated", with
                                // ErrMsg and FriendlyMsg equal.
                                switch (result)
                                {
                                    case -1:
                                        dto.ErrMsg = dto.FriendlyMsg = "Department could Not be Updated";
                                        dto.Success=false;
                                        break;
                                    default:
                                        dto.ErrMsg = dto.FriendlyMsg = "Department could Not be Updated";
                                        dto.Success=false;
                                        break;
                                }
                            };
                        }
                        else
                        {
                            // No returned row counts as a failure, not as a silent success.
                            dto.ErrMsg = dto.FriendlyMsg = "Missing return Value";
                            dto.Success = false;
                        }

                    }
                }

            }

            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                // The non-timeout friendly text names the update, unlike the generic "A SQL error
                // has occured" text of the loaders.
                if (errMsg.ToUpper().Contains("TIMEOUT")) { dto.FriendlyMsg = "The SQL Operation Timed out"; } else { dto.FriendlyMsg = "An error occured Updating the Department"; };
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg; dto.ResultCount = 0; dto.Success = false;
            }

            #endregion

            // Traced on every path past the connection check, with no extra context string.
            Utils.Trace.TraceTimeDifference(_SessionId, classMethod, dto, ticksThen, DateTime.Now.Ticks, "");

            return dto;
        }
        #endregion

        #region GetDepartmentForName

        public DepartmentDTO GetDepartmentForName(string selectedYear, string departmentName)
        {

            #region standard boilerplate variables

            // Finds one department record by exact name within a year using the inline query. It
            // returns the record's ID, the passed-in name and its RecordStatus in a DepartmentDTO.
            // Unlike the other methods it writes no timing trace, and its catch does not set the
            // failure fields.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classMethod = _ClassName + "." + methodName;
            long ticksThen = DateTime.Now.Ticks;
            DepartmentDTO dto = new DepartmentDTO();

            #endregion

            #region ConnectionString missing

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = classMethod + ": ConnectionString is Missing";
                dto.ErrMsg = classMethod + ": ConnectionString is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            #region DepartmentName compulsory

            // A null or empty name returns a failed DTO before any database work.
            if (string.IsNullOrEmpty(departmentName))
            {
                dto.FriendlyMsg = classMethod + ": DepartmentName is Missing";
                dto.ErrMsg = classMethod + ": DepartmentName is Missing"; ;
                dto.Success = false;

                return dto;
            }

            #endregion

            // Define SQL Command
            string sql = _SelectDeptByNameSQL;

            #region SQL

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    con.Open();

                    string param1Name = "@AcademicYearID";
                    string param2Name = "@DepartmentName";
 
                    SqlParameter paramACID = new SqlParameter(param1Name, selectedYear);
                    SqlParameter paramDepartmentName = new SqlParameter(param2Name, departmentName);

                    using (var cmd = new SqlCommand(sql, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // Text rather than StoredProcedure, because the command string is a SQL
                        // statement; the parameters are still bound by name.
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.Add(paramACID);
                        cmd.Parameters.Add(paramDepartmentName); ;

                        var sda = new SqlDataAdapter(cmd);
                        var ds = new DataSet();
                        sda.Fill(ds);
                        // Holds the number of matching rows even though only the first is read.
                        // With no match it is 0, ID and RecordStatus keep their constructed
                        // values, and Success is still set true, so callers must check ResultCount
                        // to know whether the name was found.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            dto.ID = Convert.ToInt32(dr["ID"]);
                            // The name stored is the argument, not the CollegeStructureName
                            // column, so any difference the SQL comparison ignores is not
                            // reflected in the DTO.
                            dto.DepartmentName = departmentName;
                            dto.RecordStatus = "";

                            if (!Convert.IsDBNull(dr["RecordStatus"]))
                            {
                                dto.RecordStatus = Convert.ToString(dr["RecordStatus"]);
                            }
                            // Only the first row after ORDER BY RecordStatus is used; later rows
                            // for the same name are ignored.
                            break; // only 1 row expected anyway
                        }

                        dto.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                // Only traces the error. ErrMsg, FriendlyMsg and Success are left as they were, so
                // a failed query returns the DTO without Success having been set true by this
                // method. ResultCount is already filled if the failure came after Fill.
                string errMsg = "SQL Error from " + classMethod + " (" + sql + "): " + ex.Message;
                Utils.Trace.TraceErrorDAL(_SessionId, classMethod, errMsg, _ConnectionString, ex, _UserName);
            }

            #endregion

            // Returned on success, on no match and after a caught exception, so ResultCount and
            // Success together tell the outcome.
            return dto;
        }
        #endregion
    }
}
