/*
 * Reads learning aims, and the student and skill rows linked to a learning aim, from SQL Server
 * stored procedures, and returns them as DTOs that carry their own success flag and messages
 * instead of throwing. Every public load method follows the same sequence. It checks the
 * connection string and any required argument, builds SqlParameters, fills a DataSet through a
 * SqlDataAdapter, copies rows from the first table into a list or a single DTO, then records the
 * elapsed time with Utils.Trace. A caught exception is logged through TraceErrorDAL and turned
 * into Success = false with a friendly message and a detailed one. The methods share the
 * procedure-name constants at the bottom of the class, the class label used in logs, and the
 * connection string, timeout, session ID and user name inherited from BaseMGR.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Diagnostics;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Query manager built on BaseMGR, which supplies _ConnectionString, _TimeoutSeconds,
    /// _SessionId and _UserName; each call creates and disposes its own connection, command and
    /// DataSet, so calls do not depend on one another. The static _ClassName comes from a
    /// StackFrame created in the static initializer, whose method belongs to this class, and that
    /// type's full name is passed through StringUtils.ShortenFullNamespace to form the prefix of
    /// every log label.
    /// </summary>
    public class LearningAimMGR : BaseMGR
    {
        // ***********************

        // constructor, requires user details to be passed
        public LearningAimMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {

            // This runs after base(sessionParams) has finished, so a session that leaves
            // _ConnectionString null or empty makes construction throw a plain Exception instead
            // of yielding a manager on which every load method would return a failed DTO.
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        // *******************
        // Load Methods

        // *******************

        public StudentListDTO LoadStudentsForLearningAimVA(string selectedYear, string learningAimRef, int maxRowsAllowed)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            // procInfo joins the shortened class name and the method name with a dot; it prefixes
            // every message and trace entry this call produces, so renaming the method changes the
            // label that shows up in logs.
            var procInfo = _ClassName + "." + procShortName;
            // Ticks are 100-nanosecond units, so if the call takes 1.5 seconds the start and end
            // values passed to TraceTimeDifference differ by 15,000,000.
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            // Repeats the constructor's check, but reports through the DTO instead of throwing; on
            // this path FriendlyMsg and ErrMsg get the same text, and the method returns before
            // the timing trace, so no duration is logged.
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // The procedure name is held in a local so the catch block can quote it in errMsg,
            // even when the failure happens before the command is built.
            string SQLcmd = _SelectVAStudentsForLearningAimSP;

            try
            {
                // No explicit Open is needed, because SqlDataAdapter.Fill opens a closed
                // connection and closes it again afterwards; the using block disposes the
                // connection on both the success path and the exception path.
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    // @SearchType is fixed to the literal LEARNINGAIM, and @SearchCode carries the
                    // caller's reference. A null learningAimRef is not turned into DBNull here,
                    // and ADO.NET treats a parameter whose Value is null as not supplied, so the
                    // procedure's own default or error applies.
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);



                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        // _TimeoutSeconds from the base class limits how long the procedure may
                        // run; when it is exceeded SqlClient throws, and the catch block below
                        // looks for the word TIMEOUT to choose its friendly text.
                        comm.CommandTimeout = this._TimeoutSeconds;
                        // With CommandType.StoredProcedure, SQLcmd is sent as a procedure name and
                        // the values travel as named parameters, never spliced into the SQL text.
                        comm.CommandType = CommandType.StoredProcedure;
                        // For a stored procedure call, parameters bind by name, so the order of
                        // these Add calls does not affect which value reaches which procedure
                        // parameter.
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                // Fill loads every result set the procedure returns, but only
                                // Tables[0] is read below; if no result set comes back, the
                                // Tables[0] index throws and the call ends in the catch block.
                                a.Fill(ds);
                                // ResultCount holds the full row count, taken before the cap below
                                // is applied, so it can exceed DTOlist.Count: 250 rows with
                                // maxRowsAllowed 100 gives ResultCount 250 and 100 list entries.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // Column-to-field mapping lives in StudentDTO.CopyDataRowVA,
                                    // which receives selectedYear along with each row.
                                    aDTO.CopyDataRowVA(dRow, selectedYear);
                                    // The cap is tested only after the add, so one row is kept
                                    // whenever any row exists: with maxRowsAllowed 0 or negative,
                                    // the first row is added, Count becomes 1, 1 >= 0 holds, and
                                    // the loop stops.
                                    DTO.DTOlist.Add(aDTO);
                                    // check if any more rows allowed
                                    if (DTO.DTOlist.Count >= maxRowsAllowed) { break; }
                                }
                                // Success is set only after the loop ends; an exception thrown
                                // inside CopyDataRowVA skips this line, and any rows added before
                                // it stay in DTOlist.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // errMsg combines procInfo, the procedure name and the exception text for the log
                // and ErrMsg, while FriendlyMsg gets one of two shorter texts that leave out the
                // exception detail.
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                // The test upper-cases the whole composed message, so it matches any casing of the
                // word and looks at procInfo and the procedure name as well as ex.Message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                // The error is traced here, and the call then continues to the timing trace below,
                // so a failed call produces both an error entry and a timing entry.
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                // ResultCount is reset to 0 so a count taken before the failure is not reported;
                // DTOlist is not cleared, so it can still hold rows added before the exception.
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            // Successful calls and caught failures both reach this return after the timing trace,
            // which receives the finished DTO and an empty extra-info string.
            return DTO;
        }


        // *******************

        // *******************

        public StudentListDTO LoadStudentsForLearningAimEM(string selectedYear, string productType, string learningAimRef, int maxRowsAllowed)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // Follows the same flow as LoadStudentsForLearningAimVA, but calls the EM students
            // procedure, sends one extra parameter, and maps rows with CopyDataRowEM.
            string SQLcmd = _SelectEMStudentsForLearningAimSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);
                    // productType is passed unchanged as @EngMatType; like the other string
                    // arguments, it is neither validated nor converted to DBNull when null.
                    SqlParameter _EngMatTypeparam = new SqlParameter("@EngMatType", productType);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);



                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_EngMatTypeparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        // The EM procedures take four parameters, so this command binds
                        // @EngMatType alongside the three search parameters that the VA loads
                        // send.
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // As in the VA load, this count is taken before maxRowsAllowed
                                // trims the list, so callers can compare the two values to see
                                // whether the list was cut short.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // CopyDataRowEM is also the mapper used by
                                    // LoadUniqueStudentsForLearningAimEM, so changing its column
                                    // handling affects both methods.
                                    aDTO.CopyDataRowEM(dRow, selectedYear);
                                    // The cap check that follows matches the VA load: it runs
                                    // after the add, so at least one row is kept even when
                                    // maxRowsAllowed is 0.
                                    DTO.DTOlist.Add(aDTO);
                                    // check if any more rows allowed
                                    if (DTO.DTOlist.Count >= maxRowsAllowed) { break; }
                                }
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                // The timeout check and the two friendly texts are the same as in the other loads,
                // so callers can tell which operation failed only from the procInfo inside the
                // message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                // Success is false and ResultCount is 0, but any StudentDTO entries already added
                // stay in DTOlist.
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }


        // *******************
        // Load Methods

        // *******************

        public StudentListDTO LoadSkillsForForLearningAimVA(string selectedYear, string learningAimRef, int maxRowsAllowed)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // Sends the same three search parameters as LoadStudentsForLearningAimVA, but calls
            // the VA skills procedure and maps rows with CopySkillsRowVA; the result is still a
            // StudentListDTO of StudentDTO entries.
            string SQLcmd = _SelectVASkillStudentsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    // The search is again pinned to the LEARNINGAIM search type, so this method
                    // cannot run any other kind of search the procedure may accept.
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);



                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // ResultCount again counts all returned rows; DTOlist holds at
                                // most maxRowsAllowed of them, and always at least one when any
                                // rows come back.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // Skill rows go through CopySkillsRowVA rather than
                                    // CopyDataRowVA, so the two VA loads fill StudentDTO from
                                    // different column sets even though they share a return type.
                                    aDTO.CopySkillsRowVA(dRow, selectedYear);
                                    DTO.DTOlist.Add(aDTO);
                                    // check if any more rows allowed
                                    if (DTO.DTOlist.Count >= maxRowsAllowed) { break; }
                                }
                                // Success becomes true even when the procedure returns zero rows;
                                // an empty DTOlist with Success true means nothing matched, not a
                                // failure.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                // The logged connection string comes from the base class, so the error entry
                // records which database this call used.
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }

        // *******************

        // *******************

        public StudentListDTO LoadSkillsForForLearningAimEM(string selectedYear, string productType, string learningAimRef, int maxRowsAllowed)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // Skills counterpart of LoadStudentsForLearningAimEM: it sends the same four
            // parameters, including @EngMatType, but calls the EM skills procedure.
            string SQLcmd = _SelectEMSkillStudentsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);
                    // productType travels only to the procedure; the row mapper below receives
                    // just the row and selectedYear.
                    SqlParameter _EngMatTypeparam = new SqlParameter("@EngMatType", productType);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);



                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_EngMatTypeparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // ResultCount is set before the row loop starts, so a mapper
                                // exception partway through would leave an inflated count, except
                                // that the catch block resets it to 0.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // CopySkillsRowEM is used only by this method.
                                    aDTO.CopySkillsRowEM(dRow, selectedYear);
                                    DTO.DTOlist.Add(aDTO);
                                    // check if any more rows allowed
                                    if (DTO.DTOlist.Count >= maxRowsAllowed) { break; }
                                }
                                // Reached only when every row up to the cap was mapped without an
                                // exception.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                // Error handling is identical to the other loads; only the procInfo label and the
                // procedure name inside errMsg differ.
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }

        // *******************

        // *******************

        public StudentListDTO LoadUniqueStudentsForLearningAimEM(string selectedYear, string productType, string learningAimRef)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // This method takes no maxRowsAllowed and keeps every returned row, so on success
            // DTOlist.Count equals ResultCount.
            string SQLcmd = _SelectEMUniqueStudentsSP;

            // logging
            string extraInfo;
            // extraInfo is assigned only after the try/catch, so the same Year and LearningAimRef
            // text is logged on both the success path and the failure path.
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);
                    // Sends the same four parameters as the other EM loads, so the unique-students
                    // procedure receives the same search type and code.
                    SqlParameter _EngMatTypeparam = new SqlParameter("@EngMatType", productType);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);



                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_EngMatTypeparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // Without a cap, a large result set is copied into DTOlist in
                                // full, so memory use grows with the number of rows returned.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // Rows are mapped by CopyDataRowEM, the same mapper
                                    // LoadStudentsForLearningAimEM uses.
                                    aDTO.CopyDataRowEM(dRow, selectedYear);
                                    // LearningAimRef is overwritten with the caller's argument
                                    // after the mapper runs, so every entry carries the requested
                                    // reference, whatever value the mapper set from the row.
                                    aDTO.LearningAimRef= learningAimRef;
                                    DTO.DTOlist.Add(aDTO);
                                }
                                // No per-row Success flag is set on the StudentDTO entries; only
                                // the list DTO is marked successful.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            extraInfo = "Year=" + selectedYear + " LearningAimRef=" + learningAimRef;
            // extraInfo, built just above, goes into the timing trace; with selectedYear "A" and
            // learningAimRef "B" it reads Year=A LearningAimRef=B.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, extraInfo);
            return DTO;
        }


        // ***

        // *******************

        public StudentListDTO OLD_LoadDeltaStudentsForLearningAimVA(string selectedYear, string learningAimRef)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            StudentListDTO DTO = new StudentListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            var SQLcmd = "";

            // logging
            var extraInfo = "";
            // Uses the same three-parameter LEARNINGAIM search shape as the VA student load, but
            // without a row cap and with a different row mapper.
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);

                    // handle predefined searches
                    SqlParameter _SearchTypeparam = new SqlParameter("@SearchType", "LEARNINGAIM");
                    SqlParameter _SearchCodeparam = new SqlParameter("@SearchCode", learningAimRef);

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_SearchTypeparam);
                        comm.Parameters.Add(_SearchCodeparam);
                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // create new DTO
                                    StudentDTO aDTO = new StudentDTO();
                                    // Rows go through CopyDeltaRowVA with a fixed second argument
                                    // rather than selectedYear, so the year reaches the database
                                    // only through @AcademicYearID.
                                    aDTO.CopyDeltaRowVA(dRow, -1);
                                    DTO.DTOlist.Add(aDTO);
                                }
                                // As in the other uncapped loads, DTOlist.Count matches
                                // ResultCount when every row maps without an exception.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            extraInfo = "Year=" + selectedYear + " LearningAimRef=" + learningAimRef;
            // Like the unique-students load, this trace adds the Year and LearningAimRef text to
            // the timing entry.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, extraInfo);
            return DTO;
        }


        // *******************

        public LearningAimDTO LoadLearningAimForRef(string selectedYear, string learningAimRef)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            LearningAimDTO DTO = new LearningAimDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }
            // A reference that is null or empty is rejected before any database work, returning
            // Success = false with the same text in FriendlyMsg and ErrMsg and skipping the timing
            // trace.
            if (string.IsNullOrEmpty(learningAimRef))
            {
                DTO.FriendlyMsg = procInfo + ": LearningAim Ref is Missing";
                DTO.ErrMsg = procInfo + ": LearningAim Ref is Missing";
                DTO.Success = false;
                return DTO;
            }

            string SQLcmd = _SelectLearningAimForRefSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);
                    // This procedure takes the reference under its own @LearningAimRef name rather
                    // than the @SearchType/@SearchCode pair the student loads use.
                    SqlParameter _LearningAimRefparam = new SqlParameter("@LearningAimRef", learningAimRef);

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_LearningAimRefparam);

                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // ResultCount still counts every row the procedure returns, even
                                // though only the first row's values are copied into the DTO.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // ID is the only column read without a DBNull test, so the
                                    // procedure must return a non-null ID for the row to load;
                                    // otherwise Convert.ToInt32 throws and the call ends in the
                                    // catch block.
                                    DTO.ID = Convert.ToInt32(dRow["ID"]);
                                    // Each text column starts as an empty string and is replaced
                                    // only when the value is not DBNull, so a NULL column arrives
                                    // as an empty string.
                                    DTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRef"]))
                                    {
                                        DTO.LearningAimRef = Convert.ToString(dRow["LearningAimRef"]);
                                    }
                                    DTO.LearningAimRefTitle = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefTitle"]))
                                    {
                                        DTO.LearningAimRefTitle = Convert.ToString(dRow["LearningAimRefTitle"]);
                                    }
                                    DTO.LearningAimRefType = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefType"]))
                                    {
                                        DTO.LearningAimRefType = Convert.ToString(dRow["LearningAimRefType"]);
                                    }
                                    DTO.NotionalNVQLevel = "";
                                    if (!Convert.IsDBNull(dRow["NotionalNVQLevel"]))
                                    {
                                        DTO.NotionalNVQLevel = Convert.ToString(dRow["NotionalNVQLevel"]);
                                    }
                                    DTO.AwardBodyCode = "";
                                    if (!Convert.IsDBNull(dRow["AwardBodyCode"]))
                                    {
                                        DTO.AwardBodyCode = Convert.ToString(dRow["AwardBodyCode"]);
                                    }
                                    // GuidedLearningHours and SizeEquivalence are kept as strings
                                    // through Convert.ToString, so no number parsing or range
                                    // check happens here.
                                    DTO.GuidedLearningHours = "";
                                    if (!Convert.IsDBNull(dRow["GuidedLearningHours"]))
                                    {
                                        DTO.GuidedLearningHours = Convert.ToString(dRow["GuidedLearningHours"]);
                                    }
                                    DTO.SizeEquivalence = "";
                                    if (!Convert.IsDBNull(dRow["SizeEquivalence"]))
                                    {
                                        DTO.SizeEquivalence = Convert.ToString(dRow["SizeEquivalence"]);
                                    }

                                    // Success is set inside the loop, and the loop breaks after
                                    // the first row. When the procedure returns no rows, this
                                    // method leaves Success and both messages at whatever
                                    // LearningAimDTO starts with, and ResultCount is 0.
                                    DTO.Success = true;
                                    // only want one.
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }


        // *******************************
        // LearningAim Load Methods

        // *******************************
        public LearningAimListDTO LoadLearningAimForGroup(string selectedYear, int groupID)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            LearningAimListDTO DTO = new LearningAimListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // A groupID of 0 or less is rejected before querying; for example, -1 returns a failed
            // DTO without opening a connection.
            if (groupID <= 0)
            {
                DTO.FriendlyMsg = procInfo + ": GroupID is Missing";
                DTO.ErrMsg = procInfo + ": GroupID is Missing";
                DTO.Success = false;
                return DTO;
            }

            string SQLcmd = _SelectLearningAimForGroupSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _AcademicYearIDparam = new SqlParameter("@AcademicYearID", selectedYear);
                    // groupID is an int here, so this parameter is typed as an integer, while the
                    // year goes in as a string.
                    SqlParameter _GroupIDparam = new SqlParameter("@GroupID", groupID);

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_AcademicYearIDparam);
                        comm.Parameters.Add(_GroupIDparam);

                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // This loop has no cap, so every aim linked to the group is
                                // returned and DTOlist.Count equals ResultCount on success.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // init objects
                                    LearningAimDTO aDTO = new LearningAimDTO();
                                    // Only LearningAimRef and LearningAimRefTitle are filled for
                                    // each list item, and a NULL column becomes an empty string;
                                    // the other LearningAimDTO fields keep their initial values.
                                    aDTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRef"]))
                                    {
                                        aDTO.LearningAimRef = Convert.ToString(dRow["LearningAimRef"]);
                                    }
                                    aDTO.LearningAimRefTitle = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefTitle"]))
                                    {
                                        aDTO.LearningAimRefTitle = Convert.ToString(dRow["LearningAimRefTitle"]);
                                    }

                                    // Each item gets its own Success flag as well as the list's
                                    // flag, so code that checks items one at a time sees them as
                                    // loaded.
                                    aDTO.Success = true;
                                    DTO.DTOlist.Add(aDTO);
                                }
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }

        // *******************

        public LearningAimListDTO LoadLearningAimForCourse(string selectedYear, int courseID)
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            LearningAimListDTO DTO = new LearningAimListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // courseID follows the same rule as groupID in LoadLearningAimForGroup: 0 or less
            // returns early without querying.
            if (courseID <= 0)
            {
                DTO.FriendlyMsg = procInfo + ": GroupID is Missing";
                DTO.ErrMsg = procInfo + ": GroupID is Missing";
                DTO.Success = false;
                return DTO;
            }

            string SQLcmd = _SelectLearningAimForCourseSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _CourseIDparam = new SqlParameter("@CourseID", courseID);
                    // @FilterText is sent as an empty string here, while LoadLearningAimForYear
                    // passes the caller's filter to the same procedure.
                    SqlParameter _FilterTextparam = new SqlParameter("@FilterText", "");

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_CourseIDparam);
                        comm.Parameters.Add(_FilterTextparam);

                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // As with the group load, all rows are kept; the list and
                                // ResultCount match on success.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // init objects
                                    LearningAimDTO aDTO = new LearningAimDTO();
                                    // Each item again gets only its reference and title, with NULL
                                    // columns turned into empty strings.
                                    aDTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRef"]))
                                    {
                                        aDTO.LearningAimRef = Convert.ToString(dRow["LearningAimRef"]);
                                    }
                                    aDTO.LearningAimRefTitle = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefTitle"]))
                                    {
                                        aDTO.LearningAimRefTitle = Convert.ToString(dRow["LearningAimRefTitle"]);
                                    }

                                    aDTO.Success = true;
                                    DTO.DTOlist.Add(aDTO);
                                }
                                // Zero rows still gives Success true with an empty DTOlist.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }


        // *******************

        public LearningAimListDTO LoadLearningAimForYear(string selectedYear, String filterText = "")
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            LearningAimListDTO DTO = new LearningAimListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // Calls the same procedure as LoadLearningAimForCourse but skips any ID check, sending
            // @CourseID fixed at -1 together with the caller's filterText.
            string SQLcmd = _SelectLearningAimForCourseSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _CourseIDparam = new SqlParameter("@CourseID", -1);
                    // filterText defaults to an empty string when omitted; an explicit null is
                    // passed on as a null Value, which ADO.NET treats as not supplied.
                    SqlParameter _FilterTextparam = new SqlParameter("@FilterText", filterText);

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(_CourseIDparam);
                        comm.Parameters.Add(_FilterTextparam);

                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // The list is uncapped, so the full result of the filter comes
                                // back in DTOlist.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // init objects
                                    LearningAimDTO aDTO = new LearningAimDTO();
                                    // Mapping matches the course and group loads: reference and
                                    // title only, with NULL columns turned into empty strings.
                                    aDTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRef"]))
                                    {
                                        aDTO.LearningAimRef = Convert.ToString(dRow["LearningAimRef"]);
                                    }
                                    aDTO.LearningAimRefTitle = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefTitle"]))
                                    {
                                        aDTO.LearningAimRefTitle = Convert.ToString(dRow["LearningAimRefTitle"]);
                                    }

                                    aDTO.Success = true;
                                    DTO.DTOlist.Add(aDTO);
                                }
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }


        // *******************

        public LearningAimListDTO LoadLearningAimByUnit(String filterText = "")
        {
            // *** LOGGING
            string procShortName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var procInfo = _ClassName + "." + procShortName;
            long ticksTimeStarted = DateTime.Now.Ticks;

            // check settings
            LearningAimListDTO DTO = new LearningAimListDTO();
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                DTO.FriendlyMsg = procInfo + ": ConnectionString is Missing";
                DTO.ErrMsg = procInfo + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            // Takes only filterText: there is no year or ID argument to check, so the connection
            // string is the only guard before the query.
            string SQLcmd = _SelectLearningAimByUnitSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    // params
                    SqlParameter _FilterTextparam = new SqlParameter("@FilterText", filterText);

                    using (SqlCommand comm = new SqlCommand(SQLcmd, conn))
                    {
                        comm.CommandTimeout = this._TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        // @FilterText is the only parameter this procedure receives.
                        comm.Parameters.Add(_FilterTextparam);

                        // Create new DataAdapter
                        using (SqlDataAdapter a = new SqlDataAdapter(comm))
                        {
                            // Use DataAdapter to fill DataTable
                            using (DataSet ds = new DataSet())
                            {
                                a.Fill(ds);
                                // Every returned row is kept, so the list size is set entirely by
                                // the procedure's filtering.
                                DTO.ResultCount = ds.Tables[0].Rows.Count;
                                // load data
                                foreach (DataRow dRow in ds.Tables[0].Rows)
                                {
                                    // init objects
                                    LearningAimDTO aDTO = new LearningAimDTO();
                                    // Each item gets only its reference and title; the remaining
                                    // LearningAimDTO fields are left unset.
                                    aDTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRef"]))
                                    {
                                        aDTO.LearningAimRef = Convert.ToString(dRow["LearningAimRef"]);
                                    }
                                    aDTO.LearningAimRefTitle = "";
                                    if (!Convert.IsDBNull(dRow["LearningAimRefTitle"]))
                                    {
                                        aDTO.LearningAimRefTitle = Convert.ToString(dRow["LearningAimRefTitle"]);
                                    }

                                    aDTO.Success = true;
                                    DTO.DTOlist.Add(aDTO);
                                }
                                // As in the other list loads, an empty result is still a success.
                                DTO.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + procInfo + " (" + SQLcmd + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "A SQL error has occured (" + procInfo + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, procInfo, errMsg, _ConnectionString, ex, _UserName);
                DTO.ErrMsg = errMsg;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            // *** LOGGING
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, procInfo, DTO, ticksTimeStarted, DateTime.Now.Ticks, "");
            return DTO;
        }

        // ****************************
        // Class Constants
        // ****************************
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);
        /// <summary>
        /// Stored procedure names that the load methods copy into SQLcmd; they are static, so one
        /// value is shared by every instance of this class.
        /// </summary>
        private static string _SelectVAStudentsForLearningAimSP = "sp_WebPlus_VAStudents_Select";
        private static string _SelectEMStudentsForLearningAimSP = "sp_WebPlus_EMStudents_Select";
        private static string _SelectVASkillStudentsSP = "sp_WebPlus_VASkills_Select";
        private static string _SelectEMSkillStudentsSP = "sp_WebPlus_EMSkills_Select";
        /// <summary>
        /// Used only by LoadUniqueStudentsForLearningAimEM, the one EM student load without a row
        /// cap.
        /// </summary>
        private static string _SelectEMUniqueStudentsSP = "sp_WebPlus_EMUniqueStudents_Select";
        /// <summary>
        /// Used by LoadLearningAimForRef, which reads only the first row returned.
        /// </summary>
        private static string _SelectLearningAimForRefSP = "sp_WebPlus_LearningAim_Select";
        private static string _SelectLearningAimForGroupSP = "sp_WebPlus_LearningAimsForGroup_Select";
        private static string _SelectLearningAimForCourseSP = "sp_WebPlus_LearningAimsForCourse_Select";
        private static string _SelectLearningAimByUnitSP = "sp_WebPlus_LearningAimsByUnit_Select";

    }
}
