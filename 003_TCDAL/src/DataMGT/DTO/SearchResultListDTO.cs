/*
 * Pairs the value that was searched for with its list of hits, and the list starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SearchResultListDTO : BaseDTO
    {
        public string SearchValue;
        public List<SearchResultDTO> DTOlist = new List<SearchResultDTO>();
    }
}
