/*
 * Holds element types with images and colours, and gives the name to show for the unit, assessment
 * and criteria types by level number or by name. Both lookups scan DTOlist for the first row whose
 * Description matches ignoring case, and return its AltName, or its Description when AltName is
 * null or empty.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintElementTypeDTO
    {
        public int      ID;
        public string   Description;
        public string   AltName;
        /// <summary>
        /// Image and ImageUploaded are separate byte arrays; nothing here chooses between them.
        /// </summary>
        public byte[]   Image;
        public byte[]   ImageUploaded;
        public string   BackgroundColour;
    }

    public class MarkBookMaintElementTypeListDTO : BaseDTO
    {
        public List<MarkbookMaintElementTypeDTO> DTOlist = new List<MarkbookMaintElementTypeDTO>();

        /// <summary>
        /// Level 1 looks for UNIT, 2 for ASSESSMENT and 3 for CRITERIA; any other level, or no
        /// matching row, returns an empty string. Example: level 2 with a row Description
        /// "Assessment" and AltName "Task" gives "Task"; with AltName empty it gives "Assessment"
        /// in the row's own casing. Every row visited needs a non-null Description.
        /// </summary>
        public string GetTypeDisplayName(int levelID)
        {
            string  returnName = "";

            foreach (MarkbookMaintElementTypeDTO row in DTOlist)
            {
                // do the level 1 (unit) first
                if (levelID == 1 && row.Description.ToUpper() == "UNIT")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
                if (levelID == 2 && row.Description.ToUpper() == "ASSESSMENT")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
                if (levelID == 3 && row.Description.ToUpper() == "CRITERIA")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
            }

            return returnName;
        }
        
        /// <summary>
        /// findName must be non-null and is compared ignoring case, so "unit" finds a row described
        /// "Unit"; names other than the three types return an empty string.
        /// </summary>
        public string GetTypeDisplayName(string findName)
        {
            string  returnName = "";

            foreach (MarkbookMaintElementTypeDTO row in DTOlist)
            {
                // do the level 1 (unit) first
                if (findName.ToUpper() == "UNIT" && row.Description.ToUpper() == "UNIT")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
                if (findName.ToUpper() == "ASSESSMENT" && row.Description.ToUpper() == "ASSESSMENT")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
                if (findName.ToUpper() == "CRITERIA" && row.Description.ToUpper() == "CRITERIA")
                {
                    if (String.IsNullOrEmpty(row.AltName))
                    {
                        returnName = row.Description;
                        break;
                    }

                    returnName = row.AltName;
                    break;
                }
            }

            return returnName;
        }

    }
}
