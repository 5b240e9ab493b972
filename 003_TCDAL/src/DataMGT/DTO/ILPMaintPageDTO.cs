/*
 * Describes a maintained page that has both a live and a draft ID, each with its own last name,
 * updating user and update time, plus category, frequency, version and sign-off flag.
 */
using System;
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ILPMaintPageDTO
    {
        public int      LiveID;
        public int      DraftID;
        public string   PageType;
        public int      CategoryID;
        public string   CategoryName;
        public int      FrequencyID;
        public string   FrequencyName;
        public string   SystemTitle;
        public string   Title;
        public string   Description;
        public bool     IsActive;
        public bool     IsSignOffReqd;
        public int      Version;
        public int      OrderBy;
        public string   LastNameLive;
        public string   LastNameDraft;
        public int      DraftUpdatedUserId;
        public string   DraftUpdatedUserDetails;
        /// <summary>
        /// Update times are nullable, so null means no update is recorded for that copy.
        /// </summary>
        public DateTime? DraftUpdatedDateUtc;
        public int      LiveUpdatedUserId;
        public string   LiveUpdatedUserDetails;
        public DateTime? LiveUpdatedDateUtc;
    }

    public class ILPMaintPageListDTO : BaseDTO
    {
        public List<ILPMaintPageDTO> DTOlist = new List<ILPMaintPageDTO>();
    }
}
