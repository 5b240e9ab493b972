/*
 * Carries one editable meeting type, derived from BaseViewModel, with its validation rules
 * declared as data annotations.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class ILPMaintMeetingTypeViewModel : BaseViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		/// <summary>
		/// Null or empty fails Required, and 51 characters fails the 50-character StringLength
		/// limit.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(true)]
		[Required(ErrorMessage = "'Description' is a required field")]
		[StringLength(50, ErrorMessage = "'Description' Maximum length is 50 characters")]
		public string Description { get; set; }

		[Editable(true)]
		public bool CanBulkCreateInWeb { get; set; }

		[Editable(true)]
		public bool OneMeetingTypePerStudent { get; set; }

		[Editable(true)]
		public bool IsActive { get; set; }

		/// <summary>
		/// Range accepts 0 up to int.MaxValue, so -1 is rejected with the Order message.
		/// </summary>
		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }
	}
}
