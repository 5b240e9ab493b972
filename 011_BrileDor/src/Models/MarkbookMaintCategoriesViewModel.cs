/*
 * Carries one markbook category for maintenance, without a base class, with a required short name,
 * an order, an active flag and an in-use flag.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class MarkbookMaintCategoriesViewModel
	{
		public int ID { get; set; }

		/// <summary>
		/// Category must hold 1 to 20 characters, so 21 characters fails with the maximum-length
		/// message.
		/// </summary>
		[DataType(DataType.Text)]
		[Required(ErrorMessage = "'Category' is a required field")]
		[Editable(true)]
		[StringLength(20, MinimumLength = 1, ErrorMessage = "'Category' Maximum length is 20 characters")]
		public string Category { get; set; }

		/// <summary>
		/// Description has no annotations, so any length or null passes.
		/// </summary>
		public string Description { get; set; }

		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }

		[Editable(true)]
		public bool IsActive { get; set; }

		/// <summary>
		/// InUse is marked non-editable, so templates show it read-only.
		/// </summary>
		[Editable(false)]
		public bool InUse { get; set; }
	}
}
