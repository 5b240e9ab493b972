/*
 * Builds course lists for one academic year, reading them from the application cache under a key
 * that includes the year and loading them through CourseMGR only when that key is empty. Both
 * overloads run the same steps: stamp the cache time for the year, fetch or load the list, filter
 * the "N/A" course, then optionally put a placeholder entry with ID -1 at the top. They differ
 * only in the placeholder text, which is fixed in the first overload and passed in by the caller
 * in the second. Failures break into an attached debugger and are rethrown unchanged.
 */
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Web;
using TC.DAL.DataMGT;
using Kendo.Mvc.Extensions;
using TC.DAL.DataMGT.DTO;
using BrileDor.Helpers;
using System.Linq;
using System.Diagnostics;

namespace BrileDor.Cache.DataCache
{
    public class Courses
    {
        /// <summary>
        /// Returns a new list object on each call, so callers can insert or remove items without
        /// changing the list held in the cache. When includeNA is false, the course coded "N/A" is
        /// left out.
        /// </summary>
        public static List<CourseDTO> LoadCoursesForYear(HttpContext context, string academicYearID, bool addPleaseSelect, bool includeNA = true)
        {
            var courseList = new List<CourseDTO>();
            try
            {
                // The access time for the year is recorded before any lookup, so it is stamped
                // even when the load below fails.
                CacheHelper.SetCacheTimestamp(context, DateTime.Now, academicYearID);

                var cacheCourseList = new List<CourseDTO>();
                var sessionCourseVar = "SESSION_COURSES_FOR_{YEAR}";
                if (sessionCourseVar.Contains("{YEAR}"))
                {
                    // For a year of "2023/24" the key becomes "SESSION_COURSES_FOR_2023/24", which
                    // gives each year its own cache entry.
                    sessionCourseVar = sessionCourseVar.Replace("{YEAR}", academicYearID);
                }
                dynamic cacheDTO = context.Cache[sessionCourseVar];

                if (cacheDTO == null)
                {
                    var mgr = new CourseMGR(SessionHelper.GetSessionParams(context)); // default timeout
                    var coursesListDTO = mgr.LoadAllCourses(academicYearID);
                    // On an unsuccessful load nothing is cached and cacheCourseList stays empty.
                    // The next call tries the load again, and this call returns at most the
                    // placeholder.
                    if (coursesListDTO.Success)
                    {
                        context.Cache[sessionCourseVar] = cacheCourseList = coursesListDTO.DTOlist;
                    }
                }
                else
                {
                    cacheCourseList = cacheDTO as List<CourseDTO>;
                }
                foreach (var course in cacheCourseList)
                {
                    // The match goes through ToUpper, so "n/a" counts as the N/A course too.
                    if (course.CourseCode.ToUpper() == "N/A")
                    {
                        if (includeNA)
                        {
                            // The N/A course is shown with a blank title, so only its code
                            // appears.
                            course.CourseTitle = "";
                            courseList.Add(course);
                        }
                    }
                    else
                    {
                        courseList.Add(course);
                    }
                }
                if (addPleaseSelect)
                {
                    var addPler = new CourseDTO { ID = -1, CourseCode = "Select Course...", CourseTitle = "" };
                    // Checking for an existing ID of -1 prevents a second placeholder if the list
                    // already holds one.
                    if (!courseList.Any(ob => ob.ID == -1))
                    {
                        courseList.Insert(0, addPler);
                    }
                }
            }
            catch (Exception ex)
            {
                var dummy = ex.Message;
                if (Debugger.IsAttached)
                    Debugger.Break();
                // A bare throw keeps the original stack trace. The assignment above only exposes
                // the message for inspection while debugging.
                throw;
            }
            return courseList;
        }

        /// <summary>
        /// Works like the overload above, except that the placeholder's CourseCode is
        /// pleaseSelectText; for example, "Choose..." would become the first item shown.
        /// </summary>
        public static List<CourseDTO> LoadCoursesForYear(HttpContext context, string academicYearID, bool addPleaseSelect, string pleaseSelectText, bool includeNA = true)
        {
            var courseList = new List<CourseDTO>();
            try
            {
                CacheHelper.SetCacheTimestamp(context, DateTime.Now, academicYearID);

                var cacheCourseList = new List<CourseDTO>();
                var sessionCourseVar = "SESSION_COURSES_FOR_{YEAR}";
                if (sessionCourseVar.Contains("{YEAR}"))
                {
                    sessionCourseVar = sessionCourseVar.Replace("{YEAR}", academicYearID);
                }
                dynamic cacheDTO = context.Cache[sessionCourseVar];

                if (cacheDTO == null)
                {
                    var mgr = new CourseMGR(SessionHelper.GetSessionParams(context)); // default timeout
                    var coursesListDTO = mgr.LoadAllCourses(academicYearID);
                    if (coursesListDTO.Success)
                    {
                        context.Cache[sessionCourseVar] = cacheCourseList = coursesListDTO.DTOlist;
                    }
                }
                else
                {
                    cacheCourseList = cacheDTO as List<CourseDTO>;
                }
                foreach (var course in cacheCourseList)
                {
                    if (course.CourseCode.ToUpper() == "N/A")
                    {
                        if (includeNA)
                        {
                            course.CourseTitle = "";
                            courseList.Add(course);
                        }
                    }
                    else
                    {
                        courseList.Add(course);
                    }
                }
                if (addPleaseSelect)
                {
                    var addPler = new CourseDTO { ID = -1, CourseCode = pleaseSelectText, CourseTitle = "" };
                    if (!courseList.Any(ob => ob.ID == -1))
                    {
                        courseList.Insert(0, addPler);
                    }
                }
            }
            catch (Exception ex)
            {
                var dummy = ex.Message;
                if (Debugger.IsAttached)
                    Debugger.Break();
                throw;
            }
            return courseList;
        }
    }
}
