/*
 * Data-access methods for markbook maintenance. One method saves a staff member's three
 * alternative element-type names, colours and icons through a stored procedure. The others read
 * the group-element tree, a single element, Ofqual units and group-element students, all from the
 * one shared selection procedure, which is told what to return through @DataType plus @SelectID
 * and, for some, @SelectRef. Every method follows the same shape: create the result DTO, return
 * early if the connection string is empty, run the procedure under _TimeoutSeconds, and map
 * columns to DTO fields with defaults for database NULLs. Any exception is caught, logged with the
 * session and user, and reported as Success false with a friendly and a detailed message rather
 * than thrown. Elapsed time is traced for every call that gets past the connection-string check.
 */
namespace TC.DAL.DataMGT;

using ValnoRa;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Text.RegularExpressions;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;

public partial class MarkBookMaintMGR : BaseMGR
{
    //----------------------------------------------------------
    //----------------------------------------------------------
    /// <summary>Save Element Types Data</summary>
    /// <param name="staffId">staffId</param>
    /// <param name="altName1">altName1</param>
    /// <param name="altName2">altName2</param>
    /// <param name="altName3">altName3</param>
    /// <param name="colour1">colour1</param>
    /// <param name="colour2">colour2</param>
    /// <param name="colour3">colour3</param>
    /// <param name="icon1">icon1</param>
    /// <param name="icon2">icon2</param>
    /// <param name="icon3">icon3</param>
    /// <returns>BaseDTO</returns>
    public BaseDTO SaveElementTypesData(int staffId, string altName1, string altName2, string altName3, string colour1, string colour2, string colour3, byte[] icon1, byte[] icon2, byte[] icon3)
    {
        // The method name feeds ThisMessageLocation, which prefixes every error message and trace
        // entry below so a log line points back to this class and method.
        string ThisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
        string ThisMessageLocation = _ClassName + "." + ThisMethodName;
        // Start time in ticks, handed to TraceTimeDifference at the end so the call's duration can
        // be logged; the early return for a missing connection string skips that trace.
        long _BaseDALTimeIn = DateTime.Now.Ticks;
        // The DTO is created first so every exit path, including the connection-string check,
        // returns the same object with Success and the messages filled in.
        BaseDTO returnValue = new BaseDTO();
        // Are the connection strings there
        if (string.IsNullOrEmpty(_ConnectionString))
        {
            // With no connection string nothing is attempted: both messages say so and the DTO
            // comes back with Success false.
            returnValue.FriendlyMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.ErrMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.Success = false;
            return returnValue;
        }

        // The procedure name comes from _UpdateElementTypesSP; it is also quoted in the error text
        // if the call fails.
        string sql = _UpdateElementTypesSP;

        // setup connection and command, dataadapter and dataset
        try
        {
            using (SqlConnection cn = new SqlConnection(_ConnectionString))
            {
                // ExecuteScalar needs an open connection, so it is opened here; the using block
                // closes it on every exit path, including exceptions.
                cn.Open();

                // Null values will not pass through as empty strings
                if (String.IsNullOrEmpty(altName1)) { altName1 = null; }
                // The same rule applies to each alternative name, so "" and null both reach the
                // procedure as null and a cleared name is sent the same way as an unset one. The
                // colour strings get no such conversion and are passed exactly as given.
                if (String.IsNullOrEmpty(altName2)) { altName2 = null; }
                if (String.IsNullOrEmpty(altName3)) { altName3 = null; }

                // With CommandType.StoredProcedure the parameters are matched by name, so each
                // name here must match the procedure's own parameter name.
                var pStaffId = new SqlParameter("@staffId", staffId);
                var pAltName1 = new SqlParameter("@altName1", altName1);
                var pAltName2 = new SqlParameter("@altName2", altName2);
                var pAltName3 = new SqlParameter("@altName3", altName3);
                var pColour1 = new SqlParameter("@colour1", colour1);
                var pColour2 = new SqlParameter("@colour2", colour2);
                var pColour3 = new SqlParameter("@colour3", colour3);
                // Images are san-ed by default, so check there is data there, insert as null if missing
                var pIcon1 = new SqlParameter("@icon1", System.DBNull.Value);
                // An icon is sent as binary only when it has at least one byte; a null or
                // zero-length array leaves the DBNull parameter above in place, so the procedure
                // gets SQL NULL. For example, new byte[0] gives NULL, while a 2-byte array gives a
                // 2-byte value.
                if (icon1 != null && icon1.Length > 0) { pIcon1 = new SqlParameter("@icon1", (System.Data.SqlTypes.SqlBinary)icon1); }
                var pIcon2 = new SqlParameter("@icon2", System.DBNull.Value);
                if (icon2 != null && icon2.Length > 0) { pIcon2 = new SqlParameter("@icon2", (System.Data.SqlTypes.SqlBinary)icon2); }
                var pIcon3 = new SqlParameter("@icon3", System.DBNull.Value);
                if (icon3 != null && icon3.Length > 0) { pIcon3 = new SqlParameter("@icon3", (System.Data.SqlTypes.SqlBinary)icon3); }

                using (SqlCommand cmd = new SqlCommand(sql, cn))
                {
                    // _TimeoutSeconds bounds the command; if it runs out, the resulting exception
                    // lands in the catch block, whose text check can then report a timeout.
                    cmd.CommandTimeout = _TimeoutSeconds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add(pStaffId);
                    cmd.Parameters.Add(pAltName1);
                    cmd.Parameters.Add(pAltName2);
                    cmd.Parameters.Add(pAltName3);
                    cmd.Parameters.Add(pColour1);
                    cmd.Parameters.Add(pColour2);
                    cmd.Parameters.Add(pColour3);
                    cmd.Parameters.Add(pIcon1);
                    cmd.Parameters.Add(pIcon2);
                    cmd.Parameters.Add(pIcon3);

                    // ExecuteScalar returns the first column of the first row the procedure
                    // yields, or null when there is no row; in that case Success, ResultCount and
                    // the messages are left untouched here.
                    object objRetVal = cmd.ExecuteScalar();
                    if (objRetVal != null)
                    {
                        // The procedure's return code doubles as ResultCount. Zero or above counts
                        // as success; for example, 3 gives Success true and ResultCount 3.
                        int retVal = Convert.ToInt32(objRetVal);
                        returnValue.ResultCount = retVal;
                        if (retVal >= 0)
                        {
                            returnValue.Success = true;
                        }
                        else
                        {
                            // -2 is the one negative code with its own message: for staffId 42
                            // both messages read "Staff ID (42) not found". Any other negative
                            // value, such as -1, gets the generic message.
                            if (retVal == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = $"Staff ID ({staffId}) not found";
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Markbook Types could Not be Updated";
                            }
                            returnValue.Success = false;
                        }
                    }
                }
            }
        }
        catch (Exception ex)
        {
            // The procedure name and the location are added to the exception text so the logged
            // ErrMsg says which call failed.
            string sqlError = "SQL Error from " + ThisMessageLocation + " (" + sql + "): " + ex.Message;
            // The upper-cased check runs over the whole composed string, so it matches "timeout"
            // in any casing, whether it appears in the exception message or in the location and
            // procedure name.
            if (sqlError.ToUpper().Contains("TIMEOUT"))
            {
                returnValue.FriendlyMsg = "The SQL Operation Timed out";
            }
            else
            {
                returnValue.FriendlyMsg = "A SQL error has occured (" + ThisMessageLocation + ")";
            }
            // The session ID, connection string and user name are passed to the trace together
            // with the exception.
            Trace.TraceErrorDAL(_SessionId, ThisMessageLocation, sqlError, _ConnectionString, ex, _UserName);

            returnValue.ErrMsg = sqlError;
            // ResultCount is reset to 0 so a failed call does not carry the return code or row
            // count set before the exception.
            returnValue.ResultCount = 0;
            returnValue.Success = false;
        }
        // Runs on both the success and the error path, with the DTO and the start and end ticks.
        Trace.TraceTimeDifference(_SessionId, ThisMessageLocation, returnValue, _BaseDALTimeIn, DateTime.Now.Ticks, "");
        return (returnValue);
    }// End SaveElementTypesData()


    //----------------------------------------------------------
    //----------------------------------------------------------
    /// <summary>Load Group Element Tree Data</summary>
    /// <param name="groupID">groupID to show data for</param>
    /// <returns>MarkbookMaintCourseElementListDTO - List of MarkbookMaintCourseElementDTO</returns>
    public MarkbookMaintCourseElementListDTO LoadGroupElementTreeData(int groupID)
    {
        string ThisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
        string ThisMessageLocation = _ClassName + "." + ThisMethodName;
        long _BaseDALTimeIn = DateTime.Now.Ticks;
        MarkbookMaintCourseElementListDTO returnValue = new MarkbookMaintCourseElementListDTO();
        // Are the connection strings there
        if (string.IsNullOrEmpty(_ConnectionString))
        {
            returnValue.FriendlyMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.ErrMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.Success = false;
            return returnValue;
        }

        // All the read methods share _SelectMaintDataSP; the @DataType value passed below picks
        // which data it returns.
        string sql = _SelectMaintDataSP;

        // setup connection and command, dataadapter and dataset
        try
        {
            // No explicit Open here: SqlDataAdapter.Fill opens a closed connection itself and
            // closes it again once the data is read.
            using (SqlConnection cn = new SqlConnection(_ConnectionString))
            {
                // @DataType is GROUPELEMENTSTREEDATA, and the group ID goes in as @SelectID.
                var param1 = new SqlParameter("@DataType", "GROUPELEMENTSTREEDATA");
                var param2 = new SqlParameter("@SelectID", groupID);

                using (SqlCommand cmd = new SqlCommand(sql, cn))
                {
                    cmd.CommandTimeout = _TimeoutSeconds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add(param1);
                    cmd.Parameters.Add(param2);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    // Fill puts each result set in its own table, and only the first table is
                    // read. If the procedure returns no result set at all, Tables[0] throws and
                    // the catch block reports it like any other SQL error.
                    da.Fill(ds);

                    // ResultCount is set from the row count before mapping. If a row then fails to
                    // convert, the catch block resets it to 0, and the DTOlist filled so far is
                    // still returned with Success false.
                    returnValue.ResultCount = ds.Tables[0].Rows.Count;
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        MarkbookMaintCourseElementDTO tempRec = new MarkbookMaintCourseElementDTO();
                        // ElementID and ElementTypeID are read without a NULL check, so a NULL in
                        // either throws on conversion and ends the whole load in the catch block.
                        tempRec.ID = Convert.ToInt32(dr["ElementID"]);
                        tempRec.ElementTypeID = Convert.ToInt32(dr["ElementTypeID"]);
                        tempRec.GroupElementID = -1;
                        // The group-element ID comes from the ID column; a NULL there gives -1,
                        // which is kept distinct from 0.
                        if (!Convert.IsDBNull(dr["ID"])) { tempRec.GroupElementID = Convert.ToInt32(dr["ID"]); }
                        tempRec.ElementTypeName = "";
                        if (!Convert.IsDBNull(dr["ElementTypeName"])) { tempRec.ElementTypeName = Convert.ToString(dr["ElementTypeName"]); }
                        tempRec.ElementAlternativeName = "";
                        if (!Convert.IsDBNull(dr["ElementAlternativeName"])) { tempRec.ElementAlternativeName = Convert.ToString(dr["ElementAlternativeName"]); }
                        tempRec.ElementCode = "";
                        if (!Convert.IsDBNull(dr["ElementCode"])) { tempRec.ElementCode = Convert.ToString(dr["ElementCode"]); }
                        tempRec.Description = "";
                        // ElementDescription may be missing from the result set. Columns.Contains
                        // avoids the ArgumentException that indexing a missing column would raise,
                        // and Description is left empty. The resubmission, retake and
                        // DisplayInStudentView columns below are handled the same way.
                        if (dr.Table.Columns.Contains("ElementDescription") && !Convert.IsDBNull(dr["ElementDescription"])) { 
                            tempRec.Description = Convert.ToString(dr["ElementDescription"]); 
                        }
                        // The parent IDs and OrderBy fall back to 0 for NULL, unlike
                        // GroupElementID and StaffID, which fall back to -1.
                        tempRec.DirectParentID = 0;
                        if (!Convert.IsDBNull(dr["DirectParentID"])) { tempRec.DirectParentID = Convert.ToInt32(dr["DirectParentID"]); }
                        tempRec.TopLevelParentID = 0;
                        if (!Convert.IsDBNull(dr["TopLevelParentID"])) { tempRec.TopLevelParentID = Convert.ToInt32(dr["TopLevelParentID"]); }
                        tempRec.RecordStatus = "";
                        if (!Convert.IsDBNull(dr["RecordStatus"])) { tempRec.RecordStatus = Convert.ToString(dr["RecordStatus"]); }
                        tempRec.OrderBy = 0;
                        if (!Convert.IsDBNull(dr["OrderBy"])) { tempRec.OrderBy = Convert.ToInt32(dr["OrderBy"]); }

                        tempRec.StaffID = -1;
                        if (!Convert.IsDBNull(dr["StaffID"])) { tempRec.StaffID = Convert.ToInt32(dr["StaffID"]); }

                        tempRec.StaffFullName = "";
                        // The display name is built only for a positive StaffID, so a NULL (-1) or
                        // 0 leaves it empty. Each part defaults to empty: forenames Ann, surname
                        // Lee and code AL give "Ann Lee (AL)", while a NULL code gives "Ann Lee
                        // ()".
                        if (tempRec.StaffID > 0)
                        {
                            string staffforenames = "";
                            string staffsurname = "";
                            string staffCode = "";
                            if (!Convert.IsDBNull(dr["StaffForenames"])) 
                                { staffforenames = Convert.ToString(dr["StaffForenames"]); }
                            if (!Convert.IsDBNull(dr["StaffSurname"])) 
                                { staffsurname = Convert.ToString(dr["StaffSurname"]); }
                            if (!Convert.IsDBNull(dr["StaffCode"])) 
                                { staffCode = Convert.ToString(dr["StaffCode"]); }
                            tempRec.StaffFullName = staffforenames + " " + staffsurname + " (" + staffCode + ")";
                        }


                        // Each date is copied only when it is not NULL, and its string form is
                        // built from the date part alone, so the time of day is dropped. For a
                        // NULL date, neither the DateTime nor its string is set here.
                        if (!Convert.IsDBNull(dr["DateSet"])) 
                        { 
                            tempRec.DateSet = Convert.ToDateTime(dr["DateSet"]); 
                            tempRec.DateSetString = tempRec.DateSet.Date.ToOnegradeDateString();
                        }
                        if (!Convert.IsDBNull(dr["DateExpected"])) 
                        { 
                            tempRec.DateExpected = Convert.ToDateTime(dr["DateExpected"]); 
                            tempRec.DateExpectedString = tempRec.DateExpected.Date.ToOnegradeDateString();
                        }
                        if (dr.Table.Columns.Contains("ResubmissionLaunch") && !Convert.IsDBNull(dr["ResubmissionLaunch"])) 
                        { 
                            tempRec.ResubmissionLaunch = Convert.ToDateTime(dr["ResubmissionLaunch"]); 
                            tempRec.ResubmissionLaunchString = tempRec.ResubmissionLaunch.Date.ToOnegradeDateString();
                        }
                        if (dr.Table.Columns.Contains("ResubmissionHandIn") && !Convert.IsDBNull(dr["ResubmissionHandIn"])) 
                        { 
                            tempRec.ResubmissionHandIn = Convert.ToDateTime(dr["ResubmissionHandIn"]); 
                            tempRec.ResubmissionHandInString = tempRec.ResubmissionHandIn.Date.ToOnegradeDateString();
                        }
                        if (dr.Table.Columns.Contains("RetakeLaunch") && !Convert.IsDBNull(dr["RetakeLaunch"])) 
                        { 
                            tempRec.RetakeLaunch = Convert.ToDateTime(dr["RetakeLaunch"]); 
                            tempRec.RetakeLaunchString = tempRec.RetakeLaunch.Date.ToOnegradeDateString();
                        }
                        if (dr.Table.Columns.Contains("RetakeHandIn") && !Convert.IsDBNull(dr["RetakeHandIn"])) 
                        { 
                            tempRec.RetakeHandIn = Convert.ToDateTime(dr["RetakeHandIn"]); 
                            tempRec.RetakeHandInString = tempRec.RetakeHandIn.Date.ToOnegradeDateString();
                        }
                        // False both when the column is missing and when it is NULL.
                        tempRec.DisplayInStudentView = false;
                        if (dr.Table.Columns.Contains("DisplayInStudentView") && !Convert.IsDBNull(dr["DisplayInStudentView"])) { tempRec.DisplayInStudentView = Convert.ToBoolean(dr["DisplayInStudentView"]); }

                        //IsActive
                        tempRec.IsActive = false;
                        // IsActive compares the status text with "ACTIVE" after upper-casing, so
                        // "Active" or "active" give true and anything else, NULL included, gives
                        // false.
                        if (!Convert.IsDBNull(dr["RecordStatus"])
                            && Convert.ToString(dr["RecordStatus"]).ToUpper() == "ACTIVE") { tempRec.IsActive = true; }


                        // Rows are added in the order the procedure returns them; no sorting is
                        // done here, and OrderBy is only carried along.
                        returnValue.DTOlist.Add(tempRec);
                    }
                    // Set only after every row is mapped; zero rows still count as success, with
                    // ResultCount 0 and an empty list.
                    returnValue.Success = true;
                }
            }
        }
        catch (Exception ex)
        {
            string sqlError = "SQL Error from " + ThisMessageLocation + " (" + sql + "): " + ex.Message;
            if (sqlError.ToUpper().Contains("TIMEOUT"))
            {
                returnValue.FriendlyMsg = "The SQL Operation Timed out";
            }
            else
            {
                returnValue.FriendlyMsg = "A SQL error has occured (" + ThisMessageLocation + ")";
            }
            Trace.TraceErrorDAL(_SessionId, ThisMessageLocation, sqlError, _ConnectionString, ex, _UserName);

            returnValue.ErrMsg = sqlError;
            returnValue.ResultCount = 0;
            returnValue.Success = false;
        }
        Trace.TraceTimeDifference(_SessionId, ThisMessageLocation, returnValue, _BaseDALTimeIn, DateTime.Now.Ticks, "");
        return (returnValue);
    }//End LoadGroupElementTreeData()



    //----------------------------------------------------------
    //----------------------------------------------------------
    /// <summary>Load Element Data</summary>
    /// <param name="elementID">elementID to show data for</param>
    /// <returns>MarkbookMaintCourseElementDTO</returns>
    public MarkbookMaintCourseElementDTO LoadElementData(int elementID)
    {
        string ThisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
        string ThisMessageLocation = _ClassName + "." + ThisMethodName;
        long _BaseDALTimeIn = DateTime.Now.Ticks;
        // Unlike the list loaders, this returns a single DTO, which also carries the Success and
        // message fields.
        MarkbookMaintCourseElementDTO returnValue = new MarkbookMaintCourseElementDTO();
        // Are the connection strings there
        if (string.IsNullOrEmpty(_ConnectionString))
        {
            returnValue.FriendlyMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.ErrMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.Success = false;
            return returnValue;
        }

        string sql = _SelectMaintDataSP;

        // setup connection and command, dataadapter and dataset
        try
        {
            using (SqlConnection cn = new SqlConnection(_ConnectionString))
            {
                // @DataType is ELEMENT, and the element ID goes in as @SelectID.
                var param1 = new SqlParameter("@DataType", "ELEMENT");
                var param2 = new SqlParameter("@SelectID", elementID);

                using (SqlCommand cmd = new SqlCommand(sql, cn))
                {
                    cmd.CommandTimeout = _TimeoutSeconds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add(param1);
                    cmd.Parameters.Add(param2);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    da.Fill(ds);

                    // Every row writes into the same DTO, so with several rows the last one wins.
                    // With no rows the DTO keeps its initial values while Success is still set
                    // true. ResultCount is not set on this path.
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        // The column names differ from the tree load: the key is ID and the type
                        // is OGP_ElementTypeID. Both are read without a NULL check, so a NULL
                        // throws into the catch block.
                        returnValue.ID = Convert.ToInt32(dr["ID"]);
                        returnValue.ElementTypeID = Convert.ToInt32(dr["OGP_ElementTypeID"]);
                        returnValue.ElementTypeName = "";
                        if (!Convert.IsDBNull(dr["ElementTypeName"])) { returnValue.ElementTypeName = Convert.ToString(dr["ElementTypeName"]); }
                        returnValue.ElementAlternativeName = "";
                        if (!Convert.IsDBNull(dr["ElementAlternativeName"])) { returnValue.ElementAlternativeName = Convert.ToString(dr["ElementAlternativeName"]); }
                        returnValue.ParentElementTypeName = "";
                        if (!Convert.IsDBNull(dr["ParentElementTypeName"])) { returnValue.ParentElementTypeName = Convert.ToString(dr["ParentElementTypeName"]); }

                        returnValue.ElementLevelID = 0;
                        if (!Convert.IsDBNull(dr["OGP_ElementLevelID"])) { returnValue.ElementLevelID = Convert.ToInt32(dr["OGP_ElementLevelID"]); }
                        returnValue.ElementLevelName = "";
                        if (!Convert.IsDBNull(dr["ElementLevelName"])) { returnValue.ElementLevelName = Convert.ToString(dr["ElementLevelName"]); }

                        returnValue.DirectParentID = 0;
                        if (!Convert.IsDBNull(dr["DirectParentID"])) { returnValue.DirectParentID = Convert.ToInt32(dr["DirectParentID"]); }
                        returnValue.TopLevelParentID = 0;
                        if (!Convert.IsDBNull(dr["TopLevelParentID"])) { returnValue.TopLevelParentID = Convert.ToInt32(dr["TopLevelParentID"]); }
                        returnValue.ElementCode = "";
                        if (!Convert.IsDBNull(dr["ElementCode"])) { returnValue.ElementCode = Convert.ToString(dr["ElementCode"]); }
                        returnValue.Description = "";
                        // Description and CourseCode are optional columns, checked with
                        // Columns.Contains before they are read.
                        if ( dr.Table.Columns.Contains("Description") && !Convert.IsDBNull(dr["Description"])) { returnValue.Description = Convert.ToString(dr["Description"]); }

                        returnValue.CourseID = 0;
                        if (!Convert.IsDBNull(dr["CourseID"])) { returnValue.CourseID = Convert.ToInt32(dr["CourseID"]); }
                        returnValue.CourseCode = "";
                        if (dr.Table.Columns.Contains("CourseCode") && !Convert.IsDBNull(dr["CourseCode"])) { returnValue.CourseCode = Convert.ToString(dr["CourseCode"]); }

                        // Size and OutOfPoints have no fallback: for NULL they keep whatever value
                        // the new DTO started with.
                        if (!Convert.IsDBNull(dr["Size"])) { returnValue.Size = Convert.ToDecimal(dr["Size"]); }
                        if (!Convert.IsDBNull(dr["OutOfPoints"])) { returnValue.OutOfPoints = Convert.ToDecimal(dr["OutOfPoints"]); }

                        returnValue.RecordStatus = "";
                        if (!Convert.IsDBNull(dr["RecordStatus"])) { returnValue.RecordStatus = Convert.ToString(dr["RecordStatus"]); }
                        returnValue.OrderBy = 0;
                        if (!Convert.IsDBNull(dr["OrderBy"])) { returnValue.OrderBy = Convert.ToInt32(dr["OrderBy"]); }

                        // Each of the three flags below is true only when the column's text form
                        // is exactly "1". For example, 1 gives true, while 0, 2 or NULL give
                        // false.
                        returnValue.InUse = false;
                        if (!Convert.IsDBNull(dr["IsUsed"])
                            && Convert.ToString(dr["IsUsed"]).ToUpper() == "1") { returnValue.InUse = true; }

                        returnValue.IsAllocated = false;
                        if (!Convert.IsDBNull(dr["IsAllocatedToGroup"])
                            && Convert.ToString(dr["IsAllocatedToGroup"]).ToUpper() == "1") { returnValue.IsAllocated = true; }

                        returnValue.HasChildren = false;
                        if (!Convert.IsDBNull(dr["HasChildren"])
                            && Convert.ToString(dr["HasChildren"]).ToUpper() == "1") { returnValue.HasChildren = true; }

                        // Same case-insensitive "ACTIVE" test on RecordStatus as in the tree load.
                        returnValue.IsActive = false;
                        if (!Convert.IsDBNull(dr["RecordStatus"])
                            && Convert.ToString(dr["RecordStatus"]).ToUpper() == "ACTIVE") { returnValue.IsActive = true; }
                    }
                    returnValue.Success = true;
                }
            }
        }
        catch (Exception ex)
        {
            string sqlError = "SQL Error from " + ThisMessageLocation + " (" + sql + "): " + ex.Message;
            if (sqlError.ToUpper().Contains("TIMEOUT"))
            {
                returnValue.FriendlyMsg = "The SQL Operation Timed out";
            }
            else
            {
                returnValue.FriendlyMsg = "A SQL error has occured (" + ThisMessageLocation + ")";
            }
            Trace.TraceErrorDAL(_SessionId, ThisMessageLocation, sqlError, _ConnectionString, ex, _UserName);

            returnValue.ErrMsg = sqlError;
            returnValue.ResultCount = 0;
            returnValue.Success = false;
        }
        Trace.TraceTimeDifference(_SessionId, ThisMessageLocation, returnValue, _BaseDALTimeIn, DateTime.Now.Ticks, "");
        return (returnValue);
    }//End LoadElementData()


    //----------------------------------------------------------
    //----------------------------------------------------------
    /// <summary>Load Ofqual Unit Data</summary>
    /// <param name="learnRef">UniqueLearnerNumber to show data for</param>
    /// <returns>MarkbookMaintOfqualUnitListDTO - List of MarkbookMaintOfqualUnitDTO</returns>
    public MarkbookMaintOfqualUnitListDTO LoadOfqualUnitData(string learnRef)
    {
        string ThisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
        string ThisMessageLocation = _ClassName + "." + ThisMethodName;
        long _BaseDALTimeIn = DateTime.Now.Ticks;
        MarkbookMaintOfqualUnitListDTO returnValue = new MarkbookMaintOfqualUnitListDTO();
        // Are the connection strings there
        if (string.IsNullOrEmpty(_ConnectionString))
        {
            returnValue.FriendlyMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.ErrMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.Success = false;
            return returnValue;
        }

        string sql = _SelectMaintDataSP;

        // setup connection and command, dataadapter and dataset
        try
        {
            using (SqlConnection cn = new SqlConnection(_ConnectionString))
            {
                var param1 = new SqlParameter("@DataType", "OFQUALUNITS");
                // @SelectID is given a BigInt type but no value; the learner reference goes in as
                // @SelectRef instead.
                var param2 = new SqlParameter("@SelectID", SqlDbType.BigInt);
                var param3 = new SqlParameter("@SelectRef", learnRef);

                using (SqlCommand cmd = new SqlCommand(sql, cn))
                {
                    cmd.CommandTimeout = _TimeoutSeconds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add(param1);
                    cmd.Parameters.Add(param2);
                    cmd.Parameters.Add(param3);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    da.Fill(ds);

                    // ResultCount is the number of unit rows in the first result set.
                    returnValue.ResultCount = ds.Tables[0].Rows.Count;
                    // ID is a running row number starting at 1, not a database key: the first row
                    // gets 1, the second 2, and so on, in the order the procedure returns them.
                    int ID = 0;
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        MarkbookMaintOfqualUnitDTO tempRec = new MarkbookMaintOfqualUnitDTO();

                        ID++;
                        tempRec.ID = ID;
                        // Every row starts unselected.
                        tempRec.RowSelected = false;
                        tempRec.UnitKey = "";
                        if (!Convert.IsDBNull(dr["UnitKey"])) { tempRec.UnitKey = Convert.ToString(dr["UnitKey"]); }
                        tempRec.UniqueReferenceNumber = "";
                        // Only UniqueReferenceNumber is treated as optional; the other columns are
                        // read by name and throw if they are absent.
                        if (dr.Table.Columns.Contains("UniqueReferenceNumber") && !Convert.IsDBNull(dr["UniqueReferenceNumber"])) { tempRec.UniqueReferenceNumber = Convert.ToString(dr["UniqueReferenceNumber"]); }
                        tempRec.Title = "";
                        if (!Convert.IsDBNull(dr["Title"])) { tempRec.Title = Convert.ToString(dr["Title"]); }
                        tempRec.UnitOwnerReference = "";
                        if (!Convert.IsDBNull(dr["UnitOwnerReference"])) { tempRec.UnitOwnerReference = Convert.ToString(dr["UnitOwnerReference"]); }

                        tempRec.UnitLevel = "";
                        if (!Convert.IsDBNull(dr["UnitLevel"])) { tempRec.UnitLevel = Convert.ToString(dr["UnitLevel"]); }
                        // Guided learning hours, credit value and withdrawal date are nullable, so
                        // a NULL stays null here rather than becoming 0. Callers can therefore
                        // tell a missing value from a zero.
                        tempRec.GuidedLearningHours = null;
                        if (!Convert.IsDBNull(dr["GuidedLearningHours"])) { tempRec.GuidedLearningHours = Convert.ToInt32(dr["GuidedLearningHours"]); }
                        tempRec.UnitCreditValue = null;
                        if (!Convert.IsDBNull(dr["UnitCreditValue"])) { tempRec.UnitCreditValue = Convert.ToInt32(dr["UnitCreditValue"]); }
                        tempRec.DateofWithdrawal = null;
                        if (!Convert.IsDBNull(dr["DateofWithdrawal"])) { tempRec.DateofWithdrawal = Convert.ToDateTime(dr["DateofWithdrawal"]); }

                        returnValue.DTOlist.Add(tempRec);
                    }
                    // Zero rows still give Success true, with ResultCount 0 and an empty list.
                    returnValue.Success = true;
                }
            }
        }
        catch (Exception ex)
        {
            string sqlError = "SQL Error from " + ThisMessageLocation + " (" + sql + "): " + ex.Message;
            if (sqlError.ToUpper().Contains("TIMEOUT"))
            {
                returnValue.FriendlyMsg = "The SQL Operation Timed out";
            }
            else
            {
                returnValue.FriendlyMsg = "A SQL error has occured (" + ThisMessageLocation + ")";
            }
            Trace.TraceErrorDAL(_SessionId, ThisMessageLocation, sqlError, _ConnectionString, ex, _UserName);

            returnValue.ErrMsg = sqlError;
            returnValue.ResultCount = 0;
            returnValue.Success = false;
        }
        Trace.TraceTimeDifference(_SessionId, ThisMessageLocation, returnValue, _BaseDALTimeIn, DateTime.Now.Ticks, "");
        return (returnValue);
    }//End LoadOfqualUnitData()


    //----------------------------------------------------------
    //----------------------------------------------------------
    /// <summary>Load Group Element Student Data</summary>
    /// <param name="groupID">groupID to show data for</param>
    /// <param name="groupElementID">groupElementID to show data for</param>
    /// <returns>MarkbookMaintGroupElementStudentListDTO - List of MarkbookMaintGroupElementStudentDTO</returns>
    public MarkbookMaintGroupElementStudentListDTO LoadGroupElementStudentData(int groupID, int groupElementID)
    {
        string ThisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
        string ThisMessageLocation = _ClassName + "." + ThisMethodName;
        long _BaseDALTimeIn = DateTime.Now.Ticks;
        MarkbookMaintGroupElementStudentListDTO returnValue = new MarkbookMaintGroupElementStudentListDTO();
        // Are the connection strings there
        if (string.IsNullOrEmpty(_ConnectionString))
        {
            returnValue.FriendlyMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.ErrMsg = ThisMessageLocation + ": ConnectionString is Missing";
            returnValue.Success = false;
            return returnValue;
        }

        string sql = _SelectMaintDataSP;

        // setup connection and command, dataadapter and dataset
        try
        {
            using (SqlConnection cn = new SqlConnection(_ConnectionString))
            {
                // The IDs cross over: groupElementID goes in as @SelectID and groupID as
                // @SelectRef. Both arguments are ints, so swapping them raises no error and simply
                // sends the wrong keys.
                var param1 = new SqlParameter("@DataType", "GROUPELEMENTSTUDENTS");
                var param2 = new SqlParameter("@SelectID", groupElementID);
                var param3 = new SqlParameter("@SelectRef", groupID);

                using (SqlCommand cmd = new SqlCommand(sql, cn))
                {
                    cmd.CommandTimeout = _TimeoutSeconds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add(param1);
                    cmd.Parameters.Add(param2);
                    cmd.Parameters.Add(param3);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    da.Fill(ds);

                    // ResultCount is the number of student rows in the first result set, counted
                    // before mapping.
                    returnValue.ResultCount = ds.Tables[0].Rows.Count;
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        MarkbookMaintGroupElementStudentDTO tempRec = new MarkbookMaintGroupElementStudentDTO();
                        // Each student row is keyed by EnrolmentID, read with no NULL check; the
                        // other IDs below fall back to -1 for NULL.
                        tempRec.ID = Convert.ToInt32(dr["EnrolmentID"]);

                        tempRec.EnrolmentElementID = -1;
                        if (!Convert.IsDBNull(dr["EnrolmentElementID"])) { tempRec.EnrolmentElementID = Convert.ToInt32(dr["EnrolmentElementID"]); }
                        tempRec.ElementID = -1;
                        if (!Convert.IsDBNull(dr["ElementID"])) { tempRec.ElementID = Convert.ToInt32(dr["ElementID"]); }
                        tempRec.GroupID = -1;
                        if (!Convert.IsDBNull(dr["GroupID"])) { tempRec.GroupID = Convert.ToInt32(dr["GroupID"]); }
                        tempRec.GroupElementID = -1;
                        if (!Convert.IsDBNull(dr["GroupElementID"])) { tempRec.GroupElementID = Convert.ToInt32(dr["GroupElementID"]); }
                        // The text fields fall back to an empty string for NULL, so callers never
                        // get null names or references from this mapping.
                        tempRec.StudentRef = "";
                        if (!Convert.IsDBNull(dr["StudentRef"])) { tempRec.StudentRef = Convert.ToString(dr["StudentRef"]); }
                        tempRec.Forenames = "";
                        if (!Convert.IsDBNull(dr["Forenames"])) { tempRec.Forenames = Convert.ToString(dr["Forenames"]); }
                        tempRec.Surname = "";
                        if (!Convert.IsDBNull(dr["Surname"])) { tempRec.Surname = Convert.ToString(dr["Surname"]); }
                        tempRec.CompletionDescription = "";
                        if (!Convert.IsDBNull(dr["CompletionDescription"])) { tempRec.CompletionDescription = Convert.ToString(dr["CompletionDescription"]); }

                        // StudentDoesElement is the inverse of DoesNotDoElement: NULL or false
                        // gives true, and only a true flag gives false.
                        tempRec.StudentDoesElement = true;
                        if (!Convert.IsDBNull(dr["DoesNotDoElement"]) && Convert.ToBoolean(dr["DoesNotDoElement"])) { tempRec.StudentDoesElement = false; }

                        returnValue.DTOlist.Add(tempRec);
                    }

                    // Reached only if every row mapped; an empty result gives Success true with
                    // ResultCount 0.
                    returnValue.Success = true;
                }
            }
        }
        catch (Exception ex)
        {
            string sqlError = "SQL Error from " + ThisMessageLocation + " (" + sql + "): " + ex.Message;
            if (sqlError.ToUpper().Contains("TIMEOUT"))
            {
                returnValue.FriendlyMsg = "The SQL Operation Timed out";
            }
            else
            {
                returnValue.FriendlyMsg = "A SQL error has occured (" + ThisMessageLocation + ")";
            }
            Trace.TraceErrorDAL(_SessionId, ThisMessageLocation, sqlError, _ConnectionString, ex, _UserName);

            returnValue.ErrMsg = sqlError;
            returnValue.ResultCount = 0;
            returnValue.Success = false;
        }
        Trace.TraceTimeDifference(_SessionId, ThisMessageLocation, returnValue, _BaseDALTimeIn, DateTime.Now.Ticks, "");
        return (returnValue);
    }//End LoadGroupElementStudentData()




    //----------------------------------------------------------
    //----------------------------------------------------------
}// End MarkBookMaintMGR class
