/*
 * Describes weighted score categories and bands, each band tying a DeltaScore to a Min and Max
 * range within a category, with a list class that can fetch a category by its position.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class DeltaCategoryDTO
    {
        public int    ID;
        public string SystemName;
        public string DisplayName;
        public string ShortDisplayName;
        public decimal Weighting;
        public int     TaperDays;
        public int     OrderBy;
        public bool    IsActive;
        public bool    IsFixed;
        public bool    IsExternalDataSource;
        public bool    ContributeToStudentScore;
    }

    public class DeltaCategoryListDTO : BaseDTO
    {
        /// <summary>
        /// Returns the row at 1-based position seqID in DTOlist, not the row whose ID equals seqID;
        /// e.g. seqID 2 gives the second row. Zero, negative or past-the-end values give null.
        /// </summary>
        public DeltaCategoryDTO GetDeltaCategory(int seqID)
        {
            DeltaCategoryDTO returnDTO = null;

            if (DTOlist != null)
            {
                int idx = 0;
                foreach (DeltaCategoryDTO row in DTOlist)
                {
                    idx++;
                    if (idx == seqID)
                    {
                        returnDTO = row;
                        break;
                    }
                }
            }
            return returnDTO;
        }
        public List<DeltaCategoryDTO> DTOlist = new List<DeltaCategoryDTO>();
    }

    public class DeltaCategoryBandingDTO
    {
        public int          ID;
        public int          DeltaScore;
        public int          CategoryID;
        public string       CategoryName;
        public string       DeltaScoreName;
        /// <summary>
        /// MinValue and MaxValue hold the bounds as text beside the decimal Min and Max.
        /// </summary>
        public string       MinValue;
        public string       MaxValue;
        public decimal      Min;
        public decimal      Max;
    }

    public class DeltaCategoryBandingListDTO : BaseDTO
    {
        public List<DeltaCategoryBandingDTO> DTOlist = new List<DeltaCategoryBandingDTO>();
    }
}
