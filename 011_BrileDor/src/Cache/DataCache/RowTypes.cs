/*
 * Builds a fixed list of row types in code, with no database or cache lookup: VA (ID 1), English
 * (ID 2) and Maths (ID 3), in that order.
 */
using BrileDor.Models;
using System.Collections.Generic;
using System.Web;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Cache.DataCache
{
    public class RowTypes
    {
        public static List<RowTypeDTO> LoadRowTypes(HttpContext context, bool addPleaseSelect)
        {
            var rowtypes = new List<RowTypeDTO>();
            var pleaseSelect = new RowTypeDTO { ID = -1, RowTypeCode = "Please Select...", RowTypeDesc = "" };
            var va = new RowTypeDTO { ID = 1, RowTypeCode = "VA", RowTypeDesc = "Value Added Group" };
            var english = new RowTypeDTO { ID = 2, RowTypeCode = "English", RowTypeDesc = "English Group" };
            var maths = new RowTypeDTO { ID = 3, RowTypeCode = "Maths", RowTypeDesc = "Maths Group" };
            var pastoral = new RowTypeDTO { ID = 4, RowTypeCode = "Pastoral", RowTypeDesc = "Pastoral Group" };
            // When requested, the placeholder with ID -1 goes first, so with addPleaseSelect set
            // the list holds four entries.
            if (addPleaseSelect)
            {
                rowtypes.Add(pleaseSelect);
            }
            rowtypes.Add(va);
            rowtypes.Add(english);
            rowtypes.Add(maths);
            return rowtypes;
        }
    }
}
