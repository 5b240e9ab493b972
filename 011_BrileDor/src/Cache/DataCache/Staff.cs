/*
 * Loads staff members through UserMGR and maps each returned user record to a StaffViewModel with
 * derived display names, either for all staff or only for those linked to one course. LoadAllStaff
 * writes its mapped list to the application cache under "SESSION_All_STAFF", while
 * LoadStaffForCourse builds its list fresh on every call and caches nothing. Both stamp the cache
 * time for the year, copy the mapped items into a new list and can prepend a placeholder with
 * StaffID "-1". Errors are traced with the method name, break into an attached debugger and are
 * rethrown.
 */
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Web;
using TC.DAL.DataMGT;
using BrileDor.Helpers;
using TC.DAL.DataMGT.DTO;
using System.Diagnostics;

namespace BrileDor.Cache.DataCache
{
    public class Staff
    {

        /// <summary>
        /// Returns all staff, optionally headed by a placeholder whose FullnameCode is
        /// pleaseSelectCaption. academicYearID only feeds the cache timestamp, not the staff query.
        /// </summary>
        public static List<StaffViewModel> LoadAllStaff(HttpContext context, string academicYearID, bool addPleaseSelect, string pleaseSelectCaption = "")
        {
            var staffList = new List<StaffViewModel>();
            var cacheStaffList = new List<StaffViewModel>();
            try
            {
                CacheHelper.SetCacheTimestamp(context, DateTime.Now, academicYearID);

                var connectionString = ConfigHelper.GetConnectionString();

                object cacheDTO = context.Cache["SESSION_All_STAFF"];
                // The cached value is set to null right after it is read, so the load branch below
                // runs on every call and the cache entry is rewritten each time.
                cacheDTO = null;

                if (cacheDTO == null)
                {
                    var mgr = new UserMGR(SessionHelper.GetSessionId(context), connectionString);
                    var staffListDTO = mgr.LoadAllStaff();
                    // When the load fails nothing is cached, and the returned list is empty apart
                    // from any placeholder.
                    if (staffListDTO.Success)
                    {
                        foreach (var userDetsDTO in staffListDTO.DTOlist)
                        {
                            var staffViewModel = new StaffViewModel();
                            staffViewModel.Username = userDetsDTO.UserName;
                            staffViewModel.StaffCode = userDetsDTO.StaffCode;
                            staffViewModel.StaffID = userDetsDTO.StaffID;
                            staffViewModel.Surname = userDetsDTO.UserSurname;
                            staffViewModel.Forenames = userDetsDTO.UserForename;
                            // The name parts are joined with a single space. For example,
                            // forenames "Ann", surname "Lee" and code "AL1" give a Fullname of
                            // "Ann Lee" and a FullnameCode of "Ann Lee (AL1)".
                            staffViewModel.Fullname = staffViewModel.Forenames + " " + staffViewModel.Surname;
                            staffViewModel.FullnameCode = staffViewModel.Forenames + " " + staffViewModel.Surname + " (" + staffViewModel.StaffCode + ")";
                            // When both name parts are null or empty, FullnameOrCode falls back to
                            // the staff code, so a list bound to it shows the code instead of a
                            // bare space.
                            if (string.IsNullOrEmpty(staffViewModel.Forenames) && string.IsNullOrEmpty(staffViewModel.Surname)) {
                                staffViewModel.FullnameOrCode = staffViewModel.StaffCode;
                            }
                            else
                            {
                                staffViewModel.FullnameOrCode = staffViewModel.Fullname;
                            }

                            staffViewModel.StaffEmail = userDetsDTO.StaffEmail;
                            staffViewModel.StaffType = userDetsDTO.PermissionGroupTypeName;
                            // Every staff member loaded here starts with FAO_Note_OptIn set to
                            // false.
                            staffViewModel.FAO_Note_OptIn = false;
                            cacheStaffList.Add(staffViewModel);
                        }
                        if (context.Cache != null)
                        {
                            context.Cache["SESSION_All_STAFF"] = cacheStaffList;
                        }
                    }
                }
                else
                {
                    cacheStaffList = cacheDTO as List<StaffViewModel>;
                }

                // Items are copied into a separate list so that inserting the placeholder does not
                // change the list stored in the cache.
                foreach (var staff in cacheStaffList)
                {
                    staffList.Add(staff);
                }
                if (addPleaseSelect)
                {
                    // StaffID is a string, so the placeholder is found by the text "-1". An
                    // existing entry with that ID stops a second one from being added.
                    var existing = staffList.Find(f => f.StaffID == "-1");
                    if (existing == null)
                    {
                        // Only FullnameCode carries the caption here, whereas LoadStaffForCourse
                        // sets FullnameOrCode as well.
                        staffList.Insert(0, new StaffViewModel { StaffID = "-1", FullnameCode = pleaseSelectCaption, StaffEmail = "" });
                    }
                }
            }
            catch (Exception ex)
            {
                // The trace line holds the full exception text, including the stack trace,
                // prefixed by the method name.
                Trace.TraceError("LoadAllStaff failed: " + ex);
                if (Debugger.IsAttached)
                    Debugger.Break();
                throw;
            }
            return staffList;
        }

        /// <summary>
        /// Queries staff for courseID on every call with no cache read or write. The mapping
        /// matches LoadAllStaff, except that FAO_Note_OptIn keeps its default value.
        /// </summary>
        public static List<StaffViewModel> LoadStaffForCourse(HttpContext context, string academicYearID, int courseID, bool addPleaseSelect, string pleaseSelectCaption = "")
        {
            var staffList = new List<StaffViewModel>();
            var sessionStaffList = new List<StaffViewModel>();
            try
            {
                CacheHelper.SetCacheTimestamp(context, DateTime.Now, academicYearID);

                var connectionString = ConfigHelper.GetConnectionString();

                var mgr = new UserMGR(SessionHelper.GetSessionId(context), connectionString);
                var staffListDTO = mgr.LoadStaffForCourse(courseID);
                // On a failed load sessionStaffList stays empty, so only the placeholder is
                // returned, and only if one was requested.
                if (staffListDTO.Success)
                {
                    foreach (UserDetsDTO userDetsDTO in staffListDTO.DTOlist)
                    {
                        var staffViewModel = new StaffViewModel();
                        staffViewModel.Username = userDetsDTO.UserName;
                        staffViewModel.StaffCode = userDetsDTO.StaffCode;
                        staffViewModel.StaffID = userDetsDTO.StaffID;
                        staffViewModel.Surname = userDetsDTO.UserSurname;
                        staffViewModel.Forenames = userDetsDTO.UserForename;
                        staffViewModel.StaffEmail = userDetsDTO.StaffEmail;
                        staffViewModel.StaffType = userDetsDTO.PermissionGroupTypeName;
                        staffViewModel.Fullname = staffViewModel.Forenames + " " + staffViewModel.Surname;
                        staffViewModel.FullnameCode = staffViewModel.Forenames + " " + staffViewModel.Surname + " (" + staffViewModel.StaffCode + ")";
                        if (string.IsNullOrEmpty(staffViewModel.Forenames) && string.IsNullOrEmpty(staffViewModel.Surname))
                        {
                            staffViewModel.FullnameOrCode = staffViewModel.StaffCode;
                        }
                        else
                        {
                            staffViewModel.FullnameOrCode = staffViewModel.Fullname;
                        }
                        sessionStaffList.Add(staffViewModel);
                    }
                }

                foreach (var staff in sessionStaffList)
                {
                    staffList.Add(staff);
                }
                if (addPleaseSelect)
                {
                    var existing = staffList.Find(f => f.StaffID == "-1");
                    if (existing == null)
                    {
                        // The caption fills both FullnameCode and FullnameOrCode, so it appears
                        // whichever of the two fields a list binds to.
                        staffList.Insert(0, new StaffViewModel { StaffID = "-1", FullnameCode = pleaseSelectCaption, FullnameOrCode = pleaseSelectCaption, StaffEmail = "" });
                    }
                }
            }
            catch (Exception ex)
            {
                Trace.TraceError("LoadStaffForCourse failed: " + ex);
                if (Debugger.IsAttached)
                    Debugger.Break();
                throw;
            }
            return staffList;
        }
    }
}
