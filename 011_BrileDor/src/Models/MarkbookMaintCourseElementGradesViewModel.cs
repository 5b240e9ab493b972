/*
 * Carries one grade of a course element together with its display order.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class MarkbookMaintCourseElementGradesViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		/// <summary>
		/// Grade must hold 1 to 12 characters; Required rejects null and empty before the length
		/// matters.
		/// </summary>
		[DataType(DataType.Text)]
		[Required(ErrorMessage = "'Grade' is a required field")]
		[Editable(true)]
		[StringLength(12, MinimumLength = 1, ErrorMessage = "'Grade' Maximum length is 12 characters")]
		public string Grade { get; set; }

		/// <summary>
		/// Negative orders fail Range.
		/// </summary>
		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }
	}
}
