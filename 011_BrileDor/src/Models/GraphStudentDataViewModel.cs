/*
 * Holds one student's chart row: in-year value added and its average, a Y value, a group field and
 * colour string, and X and Y means shown when DisplayMean is true.
 */
namespace BrileDor.Models
{
    public class GraphStudentDataViewModel
    {
        public GraphStudentDataViewModel()
        {
            
        }

        public decimal InYearValueAdded { get; set; }
        public decimal InYearValueAddedAvg { get; set; }
        public decimal YValue { get; set; }
        public string? StudentName { get; set; }
        public string? GroupField { get; set; }
        public string? ValueColor { get; set; }
        public decimal XMean { get; set; }
        public decimal YMean { get; set; }
        public bool DisplayMean { get; set; }
        
    }
}
