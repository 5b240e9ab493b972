/*
 * Builds column-title lookups for grids and keeps each one in the ASP.NET session, so the database
 * is read only once per session for each key. The three public getters share one path. They check
 * a session key. On a miss they ask SystemMGR.LoadTableColumns for ColTitleDTO rows, copy each row
 * into a ColTitles model, then store the dictionary in session and return it. On a hit the stored
 * object is cast back and returned. A private parser builds the same kind of dictionary from a
 * comma-separated text file, and a small helper tests whether a folder exists.
 */
using System;
using System.Web;

using BrileDor.Cache;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;
using System.IO;
using BrileDor.Controllers;
using BrileDor.Helpers;
using TC.DAL.Utils;
using BrileDor.Models;
using System.Collections.Generic;

namespace BrileDor.Helpers
{
    public class FileHelper
    {
        /// <summary>
        /// Looks after getting the grid field dict - may need more than one - depening on cache content
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        public static Dictionary<string, ColTitles> GetGroupGridFieldInfoValues(HttpContext context)
        {
            // Query to load the table columns

            Dictionary<string, ColTitles> Dict = new Dictionary<string, ColTitles>();
            // Session parameters are fetched with the short timeout before the cache check, so
            // this call runs even when the cached dictionary is returned.
            TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(context,TC.DALHelpers.MGRHelper.TimeoutTypes.ShortTimeout);

            // Each getter has its own session key, and a stored dictionary stays for the rest of
            // the session, so later column changes in the database are not picked up here while
            // the entry exists.
            object cachedData = context.Session["SESSION_GROUPGRID_FIELD_INFO_VALUES"];
            if (cachedData == null)
            {
                ColTitleDTO[] dtoArr = new SystemMGR(sessionParams).LoadTableColumns("GROUP");

                foreach (var item in dtoArr)
                {
                    var colTitles = new BrileDor.Models.ColTitles();
                    string colName = item.ColName;
                    colTitles.ColName = colName;
                    colTitles.ColHdg  = item.ColHdg;
                    colTitles.ColTitle1  = item.ColTitle1;
                    colTitles.ColTitle2 = item.ColTitle2;

                    // Entries are keyed by ColName alone. If two rows share a name, Dictionary.Add
                    // throws ArgumentException before the session entry is written, so the next
                    // call tries the load again.
                    Dict.Add(colName, colTitles);
                }
                context.Session["SESSION_GROUPGRID_FIELD_INFO_VALUES"]  = Dict;
            }
            else
            {
                // If an object of another type is stored under this key, this cast throws
                // InvalidCastException.
                Dict = (Dictionary<string, ColTitles>)(cachedData);
            }

            return Dict;
        }


        /// <summary>
        /// Looks after getting the VAStudent grid field dict - may need more than one - depening on cache content
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        public static Dictionary<string, ColTitles> GetVAStudentGridFieldInfoValues(HttpContext context)
        {
            // Query to load the table columns

            Dictionary<string, ColTitles> Dict = new Dictionary<string, ColTitles>();
            TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.ShortTimeout);

            object cachedData = context.Session["SESSION_STUDENTGRID_FIELD_INFO_VALUES"];
            if (cachedData == null)
            {
                // Same flow as the group grid getter, but for the VASTUDENT table and under its
                // own session key, so the two dictionaries never overwrite each other.
                ColTitleDTO[] dtoArr = new SystemMGR(sessionParams).LoadTableColumns("VASTUDENT");

                foreach (var item in dtoArr)
                {
                    var colTitles = new BrileDor.Models.ColTitles();
                    string colName = item.ColName;
                    colTitles.ColName = colName;
                    colTitles.ColHdg = item.ColHdg;
                    colTitles.ColTitle1 = item.ColTitle1;
                    colTitles.ColTitle2 = item.ColTitle2;

                    Dict.Add(colName, colTitles);
                }
                context.Session["SESSION_STUDENTGRID_FIELD_INFO_VALUES"] = Dict;
            }
            else
            {
                Dict = (Dictionary<string, ColTitles>)(cachedData);
            }

            return Dict;
        }


        /// <summary>
        /// Unlike the two getters above, this one fetches session parameters only on a cache miss
        /// and keys each entry by grid as well as column.
        /// </summary>
        public static Dictionary<string, ColTitles> GetAllFieldInfoValues(HttpContext context)
        {
            Dictionary<string, ColTitles> Dict = new Dictionary<string, ColTitles>();

            object cachedData = context.Session["SESSION_ALL_FIELD_INFO_VALUES"];

            if (cachedData == null)
            {
                TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.ShortTimeout);

                ColTitleDTO[] dtoArr = new SystemMGR(sessionParams).LoadTableColumns("");

                foreach (var item in dtoArr)
                {
                    var colTitles = new BrileDor.Models.ColTitles();
                  
                    colTitles.GridName = item.GridName;

                    colTitles.ColName = item.ColName;
                    colTitles.ColHdg = item.ColHdg;
                    colTitles.ColTitle1 = item.ColTitle1;
                    colTitles.ColTitle2 = item.ColTitle2;

                    // Example: GridName "GROUP" and ColName "Surname" give the key
                    // "GROUP_Surname". The same column in another grid gets a different key, but a
                    // repeated grid and column pair makes Add throw.
                    string entryFieldName = item.GridName + "_" + item.ColName;

                    Dict.Add(entryFieldName, colTitles);
                }
                context.Session["SESSION_ALL_FIELD_INFO_VALUES"] = Dict;
            }
            else
            {
                Dict = (Dictionary<string, ColTitles>)(cachedData);
            }

            return Dict;
        }
        
        /// <summary>
        /// Reads the file line by line and skips empty lines and lines that begin with --.
        /// File.Open with FileMode.Open throws if the file is missing, and the using block disposes
        /// the reader together with its stream.
        /// </summary>
        private static Dictionary<string, ColTitles> ReadAppDataDictionaryFile(string filename)
        {
            Dictionary<string, ColTitles> Dict = new Dictionary<string, ColTitles>();

            using (StreamReader r = new StreamReader(System.IO.File.Open(filename, FileMode.Open)))
            {
                string contentLine;
                while ((contentLine = r.ReadLine()) != null)
                {
                    // Data format is
                    // ColName, ColHdg, ColTitle1, ColTitle2
                    // comment lines start with -- so ignore them
                    // if colHdg is empty then assigned it colName
                    // if colTitle is empty then use defaults "No Title1" etc
                    //
                    
                    if (!string.IsNullOrEmpty(contentLine))
                    {
                        if (contentLine.StartsWith("--") == false)
                        {
                            int foundposn = contentLine.IndexOf(',');
                            // A line with no comma (-1) or with a comma first (0) is skipped, so a
                            // bare column name never becomes an entry.
                            if (foundposn != 0 && foundposn != -1)
                            {
                                string colName = contentLine.Substring(0, foundposn);
                                if (!string.IsNullOrEmpty(colName))
                                {
                                   
                                    string act1 =  contentLine.Substring(foundposn + 1);
                                    string  colTitle1 = "";
                                    string  colTitle2 = "";
                                    // With no second comma the heading runs to the end of the
                                    // line. Example: "Surname,Last Name" gives heading "Last Name"
                                    // and an empty act2, which leaves both titles empty.
                                    foundposn = act1.IndexOf(',');
                                    if (foundposn < 0)
                                        foundposn = act1.Length;
                                    string colHdg = act1.Substring(0, foundposn);
                                    if (string.IsNullOrEmpty(colHdg))
                                        colHdg = colName;
                                    string act2 = foundposn < act1.Length ? act1.Substring(foundposn + 1) : "";
                                    foundposn = act2.IndexOf(',');
                                    // Titles are set only when act2 has a comma after at least one
                                    // character. Example: "Surname,,First,NULL" gives heading
                                    // "Surname" because an empty heading falls back to the name,
                                    // title1 "First", and title2 "" because NULL in any case is
                                    // blanked. "Surname,Hdg,First" leaves both titles empty, and
                                    // title2 keeps any further commas.
                                    if (foundposn > 0)
                                    {
                                        colTitle1 = act2.Substring(0, foundposn);
                                        if (colTitle1.Trim().ToUpper() == "NULL")
                                            colTitle1 = "";
                                        colTitle2 = act2.Substring(foundposn + 1);
                                        if (colTitle2.Trim().ToUpper() == "NULL")
                                            colTitle2 = "";
                                    }

                                    if (!string.IsNullOrEmpty(colName))
                                    {
                                        var colTitles = new BrileDor.Models.ColTitles();
                                        colTitles.ColName = colName.Trim();
                                        colTitles.ColHdg = colHdg.Trim();
                                        colTitles.ColTitle1 = colTitle1.Trim();
                                        colTitles.ColTitle2 = colTitle2.Trim();

                                        // The key is the trimmed name, so "Surname" and " Surname
                                        // " collide and Add throws on the second one.
                                        Dict.Add(colName.Trim(), colTitles);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return Dict;
        }


        /// <summary>
        /// Returns false both when the directory is absent and when DirectoryInfo rejects the path,
        /// for example a null path, because every exception is caught.
        /// </summary>
        public static bool DoesFolderExists(string folderPath)
        {
            try
            {
                DirectoryInfo info = new System.IO.DirectoryInfo(folderPath);
                if (info.Exists)
                    return true;
                else
                    return false;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
