/*
 * Holds one set of chart values: a student name, year and info label, a decimal Size, up to three
 * nullable X/Y pairs, and X and Y means that DisplayMean switches on.
 */
namespace BrileDor.Models
{
    public  class GraphDataViewModel
    {
        public GraphDataViewModel()
        {
            
        }

        public string? StudentName { get; set; }
        public string? Year { get; set; }
        public string? Info { get; set; }
        public decimal Size { get; set; }
        public decimal? XValue { get; set; }
        public decimal? YValue { get; set; }
        public decimal? XValue2 { get; set; }
        public decimal? YValue2 { get; set; }
        public decimal? XValue3 { get; set; }
        public decimal? YValue3 { get; set; }
        public decimal XMean { get; set; }
        public decimal YMean { get; set; }
        public bool DisplayMean { get; set; }
        


    }
}
