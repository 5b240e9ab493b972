/*
 * Holds one chart point as decimal X and Y fields on top of BaseDTO.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class ChartDataDTO : BaseDTO
    {
        public decimal XValue;
        public decimal YValue;

        public ChartDataDTO()
        {
        }
    }
}
