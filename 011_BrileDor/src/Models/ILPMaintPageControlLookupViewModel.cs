/*
 * Carries one lookup entry of a page control, derived from BaseViewModel, with its name,
 * visibility and display order.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class ILPMaintPageControlLookupViewModel : BaseViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		[ScaffoldColumn(false)]
		public int PageControlId { get; set; }

		/// <summary>
		/// A missing or empty Name fails Required first; MinimumLength 1 repeats that rule, and 101
		/// characters exceeds the limit.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(true)]
		[Required(ErrorMessage = "'Name' is a required field")]
		[StringLength(100, MinimumLength = 1, ErrorMessage = "'Name' Maximum length is 100 characters")]
		public string Name { get; set; }

		[Editable(true)]
		public bool IsVisible { get; set; }

		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }
	}
}
