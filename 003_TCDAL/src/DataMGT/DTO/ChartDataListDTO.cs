/*
 * Returns a list of chart points, created empty, as a BaseDTO-derived result.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ChartDataListDTO : BaseDTO
    {
        public List<ChartDataDTO> DTOlist = new List<ChartDataDTO>();

        public ChartDataListDTO()
        {
        }
    }
}
