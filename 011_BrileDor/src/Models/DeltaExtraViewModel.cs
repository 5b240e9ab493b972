/*
 * Carries a mode, a view type and a latest date to a view, all as strings that stay null until
 * set.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;


namespace BrileDor.Models
{    
    public class DeltaExtraViewModel
    {
        public string Mode { get; set; }
        public string ViewType { get; set; }
        public string LatestDate { get; set; }        

    }
}
