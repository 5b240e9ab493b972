/*
 * Turns a value into a percentage of OutOf and picks a bar colour from that percentage.
 */
using System.Web;

namespace SELDEVEX
{
    public class CompletionBar
    {
        public object DisplayValue { get; set; }
        public decimal OutOf { get; set; } = new decimal(100);
        public string DisplayText { get; set; }

        /// <summary>
        /// Parses the value's text as a decimal and scales it by 100/OutOf, e.g. 45 out of 60 gives
        /// 75; a null value gives 0. OutOf must be non-zero and the text must parse.
        /// </summary>
        public decimal BarWidth()
        {
            if (this.DisplayValue != null)
            {
                return decimal.Parse(this.DisplayValue.ToString()) * 100 / this.OutOf;
            }
            else
                return 0;
        }

        /// <summary>
        /// Thresholds are checked from high to low: 90 and above, then 75, then 50, else red. So 75
        /// gives "Yellow" and 49.9 gives "#ff6961".
        /// </summary>
        public string BackgroundColour()
        {
            decimal percentage = this.BarWidth();

            if (percentage >= 90)
                return "#c8ffbb";

            if (percentage >= 75)
                return "Yellow";

            if (percentage >= 50)
                return "Orange";

            return "#ff6961";
        }
    }
}
