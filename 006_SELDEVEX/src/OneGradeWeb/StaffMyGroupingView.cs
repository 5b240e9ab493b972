/*
 * Records that a staff member, in an academic year, has a named MyGrouping mapped to a
 * GroupingCode. Both column flags are overridden to false.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class StaffMyGroupingView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[StringLength(5), Required()]
	public string AcademicYearID { get; set; } 
	[Required()]
	public int StaffID { get; set; } 
	/// <summary>
	/// Required rejects null or empty values for both strings, and StringLength caps them at 50 and
	/// 255 characters.
	/// </summary>
	[StringLength(50), Required()]
	public string MyGrouping { get; set; } 
	[StringLength(255), Required()]
	public string GroupingCode { get; set; } 
        public override bool HasCreatedColumns
        {
            get
            {
                return false;
            }
        }
        public override bool HasLastModifiedColumns
        {
            get
            {
                return false;
            }
        }
    }
}
