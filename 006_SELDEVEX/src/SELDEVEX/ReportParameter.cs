using System;
using System.Linq;
using System.Text;

namespace SELDEVEX
{
    /// <summary>
    /// Builds the RDL ReportParameter element that ReportGenerator inserts into a report's
    /// ReportParameters section.
    /// </summary>
    public class ReportParameter
    {
        public String Name { get; set; }
        public String DataType { get; set; }
        public String DefaultValue { get; set; }

        /// <summary>
        /// Values are appended without escaping, so all three must already be valid XML text.
        /// DataType must be an RDL parameter type such as String or Integer.
        /// </summary>
        public String GenerateXML()
        {
            StringBuilder Result = new StringBuilder();
            Result.Append(@"<ReportParameter Name=""");
            Result.Append(this.Name);
            Result.Append(@""">");

            Result.Append("<DataType>");
            Result.Append(this.DataType);
            Result.Append("</DataType>");

            Result.Append("<DefaultValue><Values><Value>");
            Result.Append(this.DefaultValue);
            Result.Append("</Value></Values></DefaultValue>");
            Result.Append("</ReportParameter>");

            return Result.ToString();
        }
    }
}
