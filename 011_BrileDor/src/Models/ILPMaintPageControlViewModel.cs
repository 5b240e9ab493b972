/*
 * Carries one control on a page, derived from BaseViewModel, mixing editable settings with values
 * marked read-only for display.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class ILPMaintPageControlViewModel : BaseViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		[ScaffoldColumn(false)]
		public int PageId { get; set; }

		/// <summary>
		/// All three keys are hidden from scaffolded views but can still bind from a request.
		/// </summary>
		[ScaffoldColumn(false)]
		public int ControlKindId { get; set; }

		/// <summary>
		/// ControlKindName and SystemName are marked non-editable and appear only for reference
		/// beside the editable Label.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(false)]
		public string ControlKindName { get; set; }

		[DataType(DataType.Text)]
		[Editable(false)]
		public string SystemName { get; set; }

		/// <summary>
		/// Label must hold 1 to 400 characters and is required.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(true)]
		[Required(ErrorMessage = "'Label' is a required field")]
		[StringLength(400, MinimumLength = 1, ErrorMessage = "'Label' Maximum length is 400 characters")]
		public string Label { get; set; }

		[Editable(true)]
		public bool IsRequired { get; set; }

		[Editable(true)]
		public bool IsVisible { get; set; }

		/// <summary>
		/// Marked non-editable, unlike IsVisible beside it, so templates show this lock flag
		/// read-only.
		/// </summary>
		[Editable(false)]
		public bool IsSystemVisibleLock { get; set; }

		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }
	}
}
