/*
 * Carries one item for summarising: its code and description, who ran it and when, both as text,
 * and whether summarising is allowed, with a reason.
 */
using System.Web;

namespace BrileDor.Models
{ 
    public class SummariseDataItemViewModel
    { 
        public string ShortCode { get; set; }
        public string Description { get; set; }
        public string ExecutedBy { get; set; }
        public string ExecutedWhen { get; set; }
        public bool IsSummariseAllowed { get; set; }
        public string ReasonDescription { get; set; }
    }
}
