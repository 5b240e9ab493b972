/*
 * Holds one filter Expression string that belongs to a saved view through SavedViewID.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class System_SavedView_FilterView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	public int SavedViewID { get; set; } 
	public string Expression { get; set; } 
    }
}
