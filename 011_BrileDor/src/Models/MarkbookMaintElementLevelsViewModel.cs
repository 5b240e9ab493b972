/*
 * Carries one element level for maintenance, derived from BaseViewModel, with its name,
 * description, order and in-use flag.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class MarkbookMaintElementLevelsViewModel : BaseViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		/// <summary>
		/// ElementLevel must hold 1 to 12 characters, and Required rejects null or empty.
		/// </summary>
		[DataType(DataType.Text)]
		[Required(ErrorMessage = "'ElementLevel' is a required field")]
		[Editable(true)]
		[StringLength(12, MinimumLength = 1, ErrorMessage = "'ElementLevel' Maximum length is 12 characters")]
		public string ElementLevel { get; set; }

		/// <summary>
		/// The description has no length or Required rule, so any text or null passes.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(true)]
		public string ElementNameDescription { get; set; }

		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }

		/// <summary>
		/// InUse is read-only in the metadata.
		/// </summary>
		[Editable(false)]
		public bool InUse { get; set; }
	}
}
