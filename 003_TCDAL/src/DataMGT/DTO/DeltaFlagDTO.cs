/*
 * Describes weighted student flags and a list class that finds a flag by building its system name
 * from a sequence number.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System;
    using System.Collections.Generic;

    public class DeltaFlagDTO
    {
        public int    ID;
        public string SystemName;
        public string DisplayName;
        public string ShortDisplayName;
        public decimal Weighting;
        public int     TaperDays;
        public bool    IsActive;
        public bool    IsFixed;
        public bool    IsExternalDataSource;
    }

    public class DeltaFlagListDTO : BaseDTO
    {
        /// <summary>
        /// Looks for the first row whose SystemName exactly equals "StudentFlagValue" followed by
        /// seqID, e.g. seqID 3 looks for "StudentFlagValue3"; the match is case-sensitive, and
        /// "StudentFlagValue03" would not match. Returns null when nothing matches or the list is
        /// null.
        /// </summary>
        public DeltaFlagDTO GetDeltaFlag(int seqID)
        {
            DeltaFlagDTO returnDTO = null;
            string findSystemName = String.Format("StudentFlagValue{0}", seqID);

            if (DTOlist != null)
            {
                int idx = 0;
                foreach (DeltaFlagDTO row in DTOlist)
                {
                    idx++;
                    if (row.SystemName == findSystemName)
                    {
                        returnDTO = row;
                        break;
                    }
                }
            }
            return returnDTO;
        }
        /// <summary>
        /// Uses the same name pattern and first-match rule as GetDeltaFlag, so both return the same
        /// row for the same seqID.
        /// </summary>
        public DeltaFlagDTO GetDeltaTextFlag(int seqID)
        {
            DeltaFlagDTO returnDTO = null;
            string findSystemName = String.Format("StudentFlagValue{0}", seqID);

            if (DTOlist != null)
            {
                foreach (DeltaFlagDTO row in DTOlist)
                {
                    if (row.SystemName == findSystemName)
                    {
                        returnDTO = row;
                        break;
                    }
                }
            }
            return returnDTO;
        }
        public List<DeltaFlagDTO> DTOlist = new List<DeltaFlagDTO>();
    }
}
