/*
 * Holds one name and value pair that the URLHelper appending methods join into a query string.
 */
using System.Web;

namespace SELDEVEX
{
    public class URLParameter
    {
        public string ParameterName { get; set; }
        public string ParameterValue { get; set; }
    }
}
