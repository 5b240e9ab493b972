/*
 * Describes one effort-grade option: an int ID, a Description of at most 100 characters that
 * Required rejects when null or empty, and an Obsolete flag, with both column flags overridden to
 * false.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class InYearEffortGradeView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[StringLength(100), Required()]
	public string Description { get; set; } 
	[Required()]
	public bool Obsolete { get; set; } 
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
