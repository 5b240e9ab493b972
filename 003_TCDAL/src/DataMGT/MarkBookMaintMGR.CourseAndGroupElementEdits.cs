/*
 * Sends markbook element edits to SQL Server stored procedures and turns the numeric result code
 * each procedure returns into a BaseDTO outcome. Each public method follows the same path: it
 * checks the class's connection string, opens a new connection, binds its arguments as named
 * parameters to a procedure whose name is held in a class field, reads one result code, and maps
 * that code onto Success, ErrMsg, FriendlyMsg and ResultID or ResultCount. Any exception is caught
 * inside the method, logged through Trace.TraceErrorDAL, and reduced to a shorter message by
 * matching words in the error text. No method calls another, and none of them writes class state,
 * so each call stands alone.
 */
using System;
using System.Linq;
using System.Data.SqlClient;
using System.Data;
using TC.DAL.Utils;
using System.Reflection;

namespace TC.DAL.DataMGT
{
    public partial class MarkBookMaintMGR : BaseMGR
    {
        /// <summary>
        /// Creates course elements in a single stored procedure call. The prefix and both ends of
        /// the startAt to endAt range are passed through unchanged; the procedure receives the
        /// range, not a list of elements. The procedure returns two columns. The first is the
        /// result code, copied into ResultID whether it means success or failure. The second is
        /// either the name of a duplicate element (code -100) or error text (code -101).
        /// </summary>
        public BaseDTO CreateMultipleCourseElementData(int staffId,
														string prefix,
														int startAt,
														int endAt,
														int? parentGridRowID,
														int structureLevelID,
														int courseID,
														decimal? size,
														decimal? outOfPoints,
														bool reportToPG,
                                                        int? elementLevelID,
                                                        int optionalGroupID,
														int addElementsID)
		{
			string sMethod = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); ;
			string sErrMethod = _ClassName + "." + sMethod;
			long lTime = DateTime.Now.Ticks;
			BaseDTO oReturn = new BaseDTO();
			// Without a connection string the method returns at once with Success false, and no
			// timing trace is written on this path.
			if (string.IsNullOrEmpty(_ConnectionString))
			{
				oReturn.FriendlyMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.ErrMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.Success = false;
				return oReturn;
			}

			// The procedure name is read before the try so that the catch block can include it in
			// the logged message.
			string sSql = _CreateMultipleCourseElementSP;
			try
			{
				// Zero or negative IDs mean there is no parent or no level and are sent as null. A
				// null input stays null, because a lifted comparison with null is false. For
				// example, a parentGridRowID of 0 becomes null, while 5 passes through.
				if (parentGridRowID <= 0) { parentGridRowID = null; }
				if (elementLevelID <= 0) { elementLevelID = null; }

				using (SqlConnection cn = new SqlConnection(_ConnectionString))
				{
					cn.Open();
					SqlParameter staffIdParam = new SqlParameter("@staffId", staffId);
					SqlParameter prefixParam = new SqlParameter("@Prefix", prefix);
					SqlParameter startAtParam = new SqlParameter("@StartAt", startAt);
					SqlParameter endAtParam = new SqlParameter("@EndAt", endAt);
					SqlParameter parentIDParam = new SqlParameter("@DirectParentID", parentGridRowID);
					SqlParameter structureLevelIDParam = new SqlParameter("@ElementTypeID", structureLevelID);
					SqlParameter courseIDParam = new SqlParameter("@CourseID", courseID);
					SqlParameter sizeParam = new SqlParameter("@Size", size);
					SqlParameter outOfPointsParam = new SqlParameter("@OutOfPoints", outOfPoints);
					SqlParameter reportToPGParam = new SqlParameter("@ReportToPG", reportToPG);
					SqlParameter elementLevelIDParam = new SqlParameter("@ElementLevelID", elementLevelID);
					SqlParameter groupIdParam = new SqlParameter("@GroupID", optionalGroupID);
					SqlParameter addElementsParam = new SqlParameter("@AddGroupElements", addElementsID);

					using (SqlCommand cmd = new SqlCommand(sSql, cn))
					{
						cmd.CommandTimeout = _TimeoutSeconds;
						cmd.CommandType = CommandType.StoredProcedure;
						// CommandType is StoredProcedure, so these parameters are matched to the
						// procedure by name and the order in which they are added does not matter.
						cmd.Parameters.Add(staffIdParam);
						cmd.Parameters.Add(prefixParam);
						cmd.Parameters.Add(endAtParam);
						cmd.Parameters.Add(startAtParam);
						cmd.Parameters.Add(parentIDParam);
						cmd.Parameters.Add(structureLevelIDParam);
						cmd.Parameters.Add(courseIDParam);
						cmd.Parameters.Add(sizeParam);
						cmd.Parameters.Add(outOfPointsParam);
						cmd.Parameters.Add(reportToPGParam);
						cmd.Parameters.Add(elementLevelIDParam);
						cmd.Parameters.Add(groupIdParam);
						cmd.Parameters.Add(addElementsParam);

						// If the reader returns no rows, both strings stay empty and all of the
						// result-code mapping below is skipped, so this method never sets Success.
						string sResult = "";
						string sDuplicateName = "";
						System.Data.SqlClient.SqlDataReader dataReader = cmd.ExecuteReader();
						// Each row overwrites the values from the previous one, so only the last
						// row is used. Every row must have at least two columns; otherwise the
						// indexer throws and the catch block handles the error.
						while (dataReader.Read())
						{
							sResult = dataReader[0].ToString();
							sDuplicateName = dataReader[1].ToString();
						}

						if (!string.IsNullOrEmpty(sResult))
						{
							// A first column that is not numeric makes Convert.ToInt32 throw,
							// which ends in the catch block with its generic SQL error message.
							int iRes = Convert.ToInt32(sResult);
							oReturn.ResultID = iRes;

							// Zero counts as success here. The delete and save methods below
							// require a positive code instead.
							if (iRes >= 0)
							{
								oReturn.Success = true;
							}
							else if (iRes == -1)
							{
								// The message quotes the normalised parent ID, so an input of 0
								// appears as an empty value in the text.
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Parent ID ({0}) not found", parentGridRowID);
								oReturn.Success = false;
							}
							else if (iRes == -2)
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
								oReturn.Success = false;
							}
							else if (iRes == -100)
							{
								// duplicate
								if (string.IsNullOrEmpty(sDuplicateName))
								{
									// Code -100 reports a duplicate. When the second column is
									// present it names the element that clashed.
									oReturn.ErrMsg = oReturn.FriendlyMsg = "Element already exists";
								}
								else
								{
									oReturn.ErrMsg = oReturn.FriendlyMsg = "Element (" + sDuplicateName + ") already exists";
								}

								oReturn.Success = false;
							}
							else if (iRes == -101)
							{
								// Code -101 carries error text in the second column, and that text
								// may be empty.
								if (string.IsNullOrEmpty(sDuplicateName))
								{
									oReturn.ErrMsg = oReturn.FriendlyMsg = "Error Creating Element";
								}
								else
								{
									// The full error text goes only to ErrMsg. FriendlyMsg only
									// says whether the text mentions a unique key constraint,
									// matched without regard to case through ToUpper.
									if (sDuplicateName.ToUpper().Contains("UNIQUE KEY CONSTRAINT"))
									{
										oReturn.FriendlyMsg = "Error Creating Element (Duplicate Found)";
									}
									else
									{
										oReturn.FriendlyMsg = "Error Creating Element";
									}
									oReturn.ErrMsg = "Error Creating Element: " + sDuplicateName;
								}

								oReturn.Success = false;
							}
							else
							{
								// Any other negative code, for example -3, ends here with a
								// generic failure.
								oReturn.ErrMsg = oReturn.FriendlyMsg = "Course Elements could Not be Created";
								oReturn.Success = false;
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// The logged text joins the method name, the procedure name and the exception
				// message. The friendly message is chosen by searching that whole text after
				// converting it to upper case.
				string s = "SQL Error from " + sErrMethod + " (" + sSql + "): " + ex.Message;
				if (s.ToUpper().Contains("TIMEOUT"))
				{
					oReturn.FriendlyMsg = "The SQL Operation Timed out";
				}
				else if (s.ToUpper().Contains("UNIQUE KEY CONSTRAINT"))
				{
					// A unique key violation raised as an exception gets a duplicate message, in
					// the same way as codes -100 and -101.
					oReturn.FriendlyMsg = "The Element already exists";
				}
				else
				{
					oReturn.FriendlyMsg = "A SQL error has occured (" + sErrMethod + ")";
				}

				Trace.TraceErrorDAL(_SessionId, sErrMethod, s, _ConnectionString, ex, _UserName);
				oReturn.ErrMsg = s;
				// ResultCount is reset to 0 on every exception path.
				oReturn.ResultCount = 0;
				oReturn.Success = false;
			}

			// Timing is traced on both the success and the exception paths, measured from the
			// ticks taken when the method started.
			Trace.TraceTimeDifference(_SessionId, sErrMethod, oReturn, lTime, DateTime.Now.Ticks);
			return oReturn;
		}

		/// <summary>
		/// Deletes an element by calling the element update procedure in _UpdateCourseElementSP.
		/// Only staffId and the negated ID come from the caller; every other parameter is a fixed
		/// placeholder. Success requires a positive scalar result, while -1 and -2 report which ID
		/// was not found.
		/// </summary>
		public BaseDTO DeleteCourseElementData(int staffId, int ID)
		{
			string sMethod = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
			string sErrMethod = _ClassName + "." + sMethod;
			long lTime = DateTime.Now.Ticks;
			BaseDTO oReturn = new BaseDTO();
			if (string.IsNullOrEmpty(_ConnectionString))
			{
				oReturn.FriendlyMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.ErrMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.Success = false;
				return oReturn;
			}

			string sSql = _UpdateCourseElementSP;
			try
			{
				using (SqlConnection cn = new SqlConnection(_ConnectionString))
				{
					cn.Open();
					SqlParameter staffIdParam = new SqlParameter("@staffId", staffId);
					// An ID of 42 reaches the procedure as -42. A caller that passes an ID that is
					// already negative would send a positive one.
					SqlParameter idParam = new SqlParameter("@ID", -ID); // LEAVE THIS AS -ve !!!!
					SqlParameter structureLevelParam = new SqlParameter("@ElementTypeID", -1);
					SqlParameter courseIDParam = new SqlParameter("@CourseID", -1);

					SqlParameter codeParam = new SqlParameter("@Code", "");
					SqlParameter descriptionParam = new SqlParameter("@Description", "");
					SqlParameter sizeParam = new SqlParameter("@Size", -1);
					SqlParameter outOfPointsParam = new SqlParameter("@OutOfPoints", -1);
					SqlParameter parentIDParam = new SqlParameter("@DirectParentID", -1);
					SqlParameter elementLevelIDParam = new SqlParameter("@ElementLevelID", -1);
					SqlParameter externalCodeParam = new SqlParameter("@ExternalCode", "");
					SqlParameter reportToPGParam = new SqlParameter("@ReportToPG", false);
					SqlParameter isActiveParam = new SqlParameter("@IsActive", false);
					SqlParameter orderByParam = new SqlParameter("@OrderBy", 1);
					SqlParameter optionalGroupIdParam = new SqlParameter("@GroupID", SqlDbType.BigInt);
					SqlParameter addElementsParam = new SqlParameter("@AddGroupElements", SqlDbType.BigInt);


					using (SqlCommand cmd = new SqlCommand(sSql, cn))
					{
						cmd.CommandTimeout = _TimeoutSeconds;
						cmd.CommandType = CommandType.StoredProcedure;
						cmd.Parameters.Add(staffIdParam);
						cmd.Parameters.Add(idParam);
						cmd.Parameters.Add(structureLevelParam);
						cmd.Parameters.Add(courseIDParam);
						cmd.Parameters.Add(codeParam);
						cmd.Parameters.Add(descriptionParam);
						cmd.Parameters.Add(sizeParam);
						cmd.Parameters.Add(outOfPointsParam);
						cmd.Parameters.Add(parentIDParam);
						cmd.Parameters.Add(elementLevelIDParam);
						cmd.Parameters.Add(externalCodeParam);
						cmd.Parameters.Add(reportToPGParam);
						cmd.Parameters.Add(isActiveParam);
						cmd.Parameters.Add(orderByParam);
						cmd.Parameters.Add(optionalGroupIdParam);
						cmd.Parameters.Add(addElementsParam);

						// ExecuteScalar returns the first column of the first row. With no row the
						// result is null and none of the outcome fields are set. A DBNull value
						// makes Convert.ToInt32 throw into the catch block.
						object result = cmd.ExecuteScalar();
						if (result != null)
						{
							int iRes = Convert.ToInt32(result);
							// Zero does not count as success here, so a code of 0 falls through to
							// the generic message saying the element could not be deleted.
							if (iRes > 0)
							{
								oReturn.Success = true;
							}
							else if (iRes == -1)
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Markbook Element ID ({0}) not found", ID);
								oReturn.Success = false;
							}
							else if (iRes == -2)
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
								oReturn.Success = false;
							}
							else
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = "Markbook Element could Not be Deleted";
								oReturn.Success = false;
							}
						}

					}
				}
			}
			catch (Exception ex)
			{
				string s = "SQL Error from " + sErrMethod + " (" + sSql + "): " + ex.Message;
				if (s.ToUpper().Contains("TIMEOUT"))
				{
					oReturn.FriendlyMsg = "The SQL Operation Timed out";
				}
				else if (s.ToUpper().Contains("REFERENCE CONSTRAINT"))
				{
					oReturn.FriendlyMsg = "This Element is being referenced and cannot be Deleted";
				}
				else
				{
					oReturn.FriendlyMsg = "A SQL error has occured (" + sErrMethod + ")";
				}

				Trace.TraceErrorDAL(_SessionId, sErrMethod, s, _ConnectionString, ex, _UserName);
				oReturn.ErrMsg = s;
				oReturn.ResultCount = 0;
				oReturn.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, sErrMethod, oReturn, lTime, DateTime.Now.Ticks);
			return oReturn;
		}

		/// <summary>
		/// Sets the selected flag of one element for one group through a single procedure call. Any
		/// positive scalar counts as success. Zero, a negative value, or no row at all produces the
		/// same failure message.
		/// </summary>
		public BaseDTO UpdateGroupSelected(string selectedYear, int loggedOnStaffId, int selectedGroupID, int elementID, bool isSelected)
		{
			string sMethod = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
			string sErrMethod = _ClassName + "." + sMethod;
			long lTime = DateTime.Now.Ticks;
			BaseDTO oReturn = new BaseDTO();
			if (string.IsNullOrEmpty(_ConnectionString))
			{
				oReturn.FriendlyMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.ErrMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.Success = false;
				return oReturn;
			}

			string sSql = _UpdateGroupSelectedSP;
			try
			{
				using (SqlConnection cn = new SqlConnection(_ConnectionString))
				{
					cn.Open();
					SqlParameter staffIdParam = new SqlParameter("@StaffID", loggedOnStaffId);
					SqlParameter groupIdParam = new SqlParameter("@GroupID", selectedGroupID);
					SqlParameter elementIdParam = new SqlParameter("@ElementID", elementID);
					SqlParameter isSelectedParam = new SqlParameter("@IsSelected", isSelected);


					using (SqlCommand cmd = new SqlCommand(sSql, cn))
					{
						cmd.CommandTimeout = _TimeoutSeconds;
						cmd.CommandType = CommandType.StoredProcedure;
						cmd.Parameters.Add(staffIdParam);
						cmd.Parameters.Add(groupIdParam);
						cmd.Parameters.Add(elementIdParam);
						cmd.Parameters.Add(isSelectedParam);

						int iRes = 0;
						object result = cmd.ExecuteScalar();
						// This direct unbox only works when the procedure returns an SQL int.
						// DBNull or any other numeric type throws here and is handled by the catch
						// block.
						if (result != null) { iRes = (int)result; }

						if (iRes > 0)
						{
							oReturn.Success = true;
						}
						else
						{
							oReturn.ErrMsg = oReturn.FriendlyMsg = "Group Element could Not be Selected";
							oReturn.Success = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Apart from timeouts, the friendly message here speaks of saving the group
				// selection rather than giving the generic SQL error text.
				string s = "SQL Error from " + sErrMethod + " (" + sSql + "): " + ex.Message;
				if (s.ToUpper().Contains("TIMEOUT"))
				{
					oReturn.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					oReturn.FriendlyMsg = "An error occured Saving Group Selection";
				}

				Trace.TraceErrorDAL(_SessionId, sErrMethod, s, _ConnectionString, ex, _UserName);
				oReturn.ErrMsg = s;
				oReturn.ResultCount = 0;
				oReturn.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, sErrMethod, oReturn, lTime, DateTime.Now.Ticks);
			return oReturn;
		}


		/// <summary>
		/// Saves the six dates, the student-view flag and the selected staff ID of one group
		/// element. The scalar code is stored in ResultCount. A positive code means success, 0
		/// means there was nothing to change, and -1 and -2 report which ID was not found.
		/// </summary>
		public BaseDTO SaveGroupElementData(int staffId,
										int ID,
										DateTime? dateSet,
										DateTime? dateExpected,
										DateTime? resubmissionLaunch,
										DateTime? resubmissionHandIn,
										DateTime? retakeLaunch,
										DateTime? retakeHandIn,
										bool displayInStudentView,
										int? selectedStaffID)
		{
			string sMethod = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
			string sErrMethod = _ClassName + "." + sMethod;
			long lTime = DateTime.Now.Ticks;
			BaseDTO oReturn = new BaseDTO();
			if (string.IsNullOrEmpty(_ConnectionString))
			{
				oReturn.FriendlyMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.ErrMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.Success = false;
				return oReturn;
			}

			string sSql = _UpdateGroupElementSP;
			try
			{
				using (SqlConnection cn = new SqlConnection(_ConnectionString))
				{
					cn.Open();

					// DateTime.MinValue is treated the same as null, so a default DateTime from a
					// caller is sent as no date. Any other value loses its time of day; for
					// example, 14:30 on some day is sent as midnight of that day.
					DateTime? tempDateSet = null;
					if (dateSet != null && dateSet != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(dateSet);
						tempDateSet = dt.Date;
					}

					// The same trimming is repeated for each of the remaining dates.
					DateTime? tempDateExpected = null;
					if (dateExpected != null && dateExpected != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(dateExpected);
						tempDateExpected = dt.Date;
					}

					DateTime? tempResubmissionLaunch = null;
					if (resubmissionLaunch != null && resubmissionLaunch != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(resubmissionLaunch);
						tempResubmissionLaunch = dt.Date;
					}

					DateTime? tempRresubmissionHandIn = null;
					if (resubmissionHandIn != null && resubmissionHandIn != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(resubmissionHandIn);
						tempRresubmissionHandIn = dt.Date;
					}

					DateTime? tempRetakeLaunch = null;
					if (retakeLaunch != null && retakeLaunch != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(retakeLaunch);
						tempRetakeLaunch = dt.Date;
					}

					DateTime? tempRetakeHandIn = null;
					if (retakeHandIn != null && retakeHandIn != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(retakeHandIn);
						tempRetakeHandIn = dt.Date;
					}

					SqlParameter staffIdParam = new SqlParameter("@StaffId", staffId);
					SqlParameter idParam = new SqlParameter("@GroupElementID", ID);
					SqlParameter dateSetParam = new SqlParameter("@DateSet", tempDateSet);
					SqlParameter dateExpectedParam = new SqlParameter("@DateExpected", tempDateExpected);
					SqlParameter resubmissionLaunchParam = new SqlParameter("@ResubmissionLaunch", tempResubmissionLaunch);
					SqlParameter resubmissionHandInParam = new SqlParameter("@ResubmissionHandIn", tempRresubmissionHandIn);
					SqlParameter retakeLaunchParam = new SqlParameter("@RetakeLaunch", tempRetakeLaunch);
					SqlParameter retakeHandInParam = new SqlParameter("@RetakeHandIn", tempRetakeHandIn);
					SqlParameter displayInStudentViewParam = new SqlParameter("@DisplayInStudentView", displayInStudentView);
					// selectedStaffID is passed exactly as given; this method does not turn
					// negative values into null.
					SqlParameter selectedStaffIDParam = new SqlParameter("@SelectedStaffID", selectedStaffID);

					using (SqlCommand cmd = new SqlCommand(sSql, cn))
					{
						cmd.CommandTimeout = _TimeoutSeconds;
						cmd.CommandType = CommandType.StoredProcedure;
						cmd.Parameters.Add(staffIdParam);
						cmd.Parameters.Add(idParam);
						cmd.Parameters.Add(dateSetParam);
						cmd.Parameters.Add(dateExpectedParam);
						cmd.Parameters.Add(resubmissionLaunchParam);
						cmd.Parameters.Add(resubmissionHandInParam);
						cmd.Parameters.Add(retakeLaunchParam);
						cmd.Parameters.Add(retakeHandInParam);
						cmd.Parameters.Add(displayInStudentViewParam);
						cmd.Parameters.Add(selectedStaffIDParam);

						// A null scalar leaves ResultCount and Success untouched by this method.
						object result = cmd.ExecuteScalar();
						if (result != null)
						{
							int iRes = Convert.ToInt32(result);
							// ResultCount keeps the raw code, including 0 and negative values, so
							// callers can tell the failure cases apart.
							oReturn.ResultCount = iRes;

							if (iRes > 0)
							{
								oReturn.Success = true;
							}
							else if (iRes == 0)
							{
								// A code of 0 counts as a failure, and the message says there were
								// no changes to save.
								oReturn.ErrMsg = oReturn.FriendlyMsg = "No Changes to Save";
								oReturn.Success = false;
							}
							else if (iRes == -1)
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Group Element ID ({0}) not found", ID);
								oReturn.Success = false;
							}
							else if (iRes == -2)
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
								oReturn.Success = false;
							}
							else
							{
								oReturn.ErrMsg = oReturn.FriendlyMsg = "Group Element could Not be Updated";
								oReturn.Success = false;
							}
						}

					}
				}
			}
			catch (Exception ex)
			{
				string s = "SQL Error from " + sErrMethod + " (" + sSql + "): " + ex.Message;
				if (s.ToUpper().Contains("TIMEOUT"))
				{
					oReturn.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					oReturn.FriendlyMsg = "A SQL error has occured (" + sErrMethod + ")";
				}

				Trace.TraceErrorDAL(_SessionId, sErrMethod, s, _ConnectionString, ex, _UserName);
				oReturn.ErrMsg = s;
				oReturn.ResultCount = 0;
				oReturn.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, sErrMethod, oReturn, lTime, DateTime.Now.Ticks);
			return oReturn;
		}


		/// <summary>
		/// Sends one element's dates and selected staff ID for the given group to the procedure in
		/// _CopyToAllGroupsSP in a single call. Dates are prepared in the same way as in
		/// SaveGroupElementData. Zero or any positive code counts as success, and any negative code
		/// fails.
		/// </summary>
		public BaseDTO CopyToAllGroups(int staffId,
										int groupID,
										int elementID,
										DateTime? dateSet,
										DateTime? dateExpected,
										DateTime? rowResubmissionLaunch,
										DateTime? rowResubmissionHandIn,
										DateTime? rowRetakeLaunch,
										DateTime? rowRetakeHandIn,
										int? selectedStaffID)
		{
			string sMethod = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
			string sErrMethod = _ClassName + "." + sMethod;
			long lTime = DateTime.Now.Ticks;
			BaseDTO oReturn = new BaseDTO();
			if (string.IsNullOrEmpty(_ConnectionString))
			{
				oReturn.FriendlyMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.ErrMsg = sErrMethod + ": ConnectionString is Missing";
				oReturn.Success = false;
				return oReturn;
			}

			string sSql = _CopyToAllGroupsSP;
			try
			{
				using (SqlConnection cn = new SqlConnection(_ConnectionString))
				{
					cn.Open();

					// As in SaveGroupElementData, a null date or DateTime.MinValue becomes null,
					// and any other date keeps only its date part.
					DateTime? tempDateSet = null;
					if (dateSet != null && dateSet != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(dateSet);
						tempDateSet = dt.Date;
					}

					DateTime? tempDateExpected = null;
					if (dateExpected != null && dateExpected != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(dateExpected);
						tempDateExpected = dt.Date;
					}

					DateTime? tempResubmissionLaunch = null;
					if (rowResubmissionLaunch != null && rowResubmissionLaunch != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(rowResubmissionLaunch);
						tempResubmissionLaunch = dt.Date;
					}

					DateTime? tempResubmissionHandIn = null;
					if (rowResubmissionHandIn != null && rowResubmissionHandIn != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(rowResubmissionHandIn);
						tempResubmissionHandIn = dt.Date;
					}

					DateTime? tempRetakeLaunch = null;
					if (rowRetakeLaunch != null && rowRetakeLaunch != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(rowRetakeLaunch);
						tempRetakeLaunch = dt.Date;
					}

					DateTime? tempRetakeHandIn = null;
					if (rowRetakeHandIn != null && rowRetakeHandIn != DateTime.MinValue)
					{
						// just want the date
						DateTime dt = Convert.ToDateTime(rowRetakeHandIn);
						tempRetakeHandIn = dt.Date;
					}

					// A negative staff ID is sent as null, while 0 and positive IDs pass through.
					// For example, -1 becomes null but 0 stays 0.
					if (selectedStaffID < 0) { selectedStaffID = null; }


					SqlParameter staffIdParam = new SqlParameter("@StaffID", staffId);
					SqlParameter groupIdParam = new SqlParameter("@GroupID", groupID);
					SqlParameter elementeIdParam = new SqlParameter("@ElementID", elementID);
					SqlParameter dateSetParam = new SqlParameter("@DateSet", tempDateSet);
					SqlParameter dateExpectedParam = new SqlParameter("@DateExpected", tempDateExpected);
					SqlParameter resubmissionLaunchParam = new SqlParameter("@ResubmissionLaunch", tempResubmissionLaunch);
					SqlParameter resubmissionHandInParam = new SqlParameter("@ResubmissionHandIn", tempResubmissionHandIn);
					SqlParameter retakeLaunchParam = new SqlParameter("@RetakeLaunch", tempRetakeLaunch);
					SqlParameter retakeHandInParam = new SqlParameter("@RetakeHandIn", tempRetakeHandIn);
					SqlParameter selectedStaffIDParam = new SqlParameter("@SelectedStaffID", selectedStaffID);

					using (SqlCommand cmd = new SqlCommand(sSql, cn))
					{
						cmd.CommandTimeout = _TimeoutSeconds;
						cmd.CommandType = CommandType.StoredProcedure;
						cmd.Parameters.Add(staffIdParam);
						cmd.Parameters.Add(groupIdParam);
						cmd.Parameters.Add(elementeIdParam);
						cmd.Parameters.Add(dateSetParam);
						cmd.Parameters.Add(dateExpectedParam);
						cmd.Parameters.Add(resubmissionLaunchParam);
						cmd.Parameters.Add(resubmissionHandInParam);
						cmd.Parameters.Add(retakeLaunchParam);
						cmd.Parameters.Add(retakeHandInParam);
						cmd.Parameters.Add(selectedStaffIDParam);

						// The cast needs the scalar to be a boxed int; DBNull or any other type
						// throws into the catch block. If no row comes back, ResultID keeps the
						// value BaseDTO gave it, and that value alone decides the outcome below.
						object result = cmd.ExecuteScalar();
						if (result != null)
						{
							oReturn.ResultID = (int)result;
						}

						// Both branches set the same outcome, so 0 and positive codes are equally
						// treated as success.
						if (oReturn.ResultID == 0)
						{
							oReturn.Success = true;
						}
						else if (oReturn.ResultID > 0)
						{
							oReturn.Success = true;
						}
						else
						{
							oReturn.ErrMsg = oReturn.FriendlyMsg = "Group Element could Not be Updated";
							oReturn.Success = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Apart from timeouts, the friendly message uses the same group selection wording
				// as UpdateGroupSelected.
				string s = "SQL Error from " + sErrMethod + " (" + sSql + "): " + ex.Message;
				if (s.ToUpper().Contains("TIMEOUT"))
				{
					oReturn.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					oReturn.FriendlyMsg = "An error occured Saving Group Selection";
				}

				Trace.TraceErrorDAL(_SessionId, sErrMethod, s, _ConnectionString, ex, _UserName);
				oReturn.ErrMsg = s;
				oReturn.ResultCount = 0;
				oReturn.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, sErrMethod, oReturn, lTime, DateTime.Now.Ticks);
			return oReturn;
		}
    }
}
