/*
 * Maps a Grade of up to 10 characters to a decimal Points value and an optional GradeNo; Required
 * on the decimal never fails, since it cannot be null.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class vQualificationGradePointsView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[StringLength(10)]
	public string Grade { get; set; } 
	[Required()]
	public decimal Points { get; set; } 
	public int? GradeNo { get; set; } 
    }
}
