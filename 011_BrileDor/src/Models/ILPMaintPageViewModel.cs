/*
 * Carries one page with separate live and draft keys plus update details for each of the two; the
 * class derives from BaseViewModel. Title, description, sign-off flag and order are editable.
 * Type, category, frequency and system title are marked read-only.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class ILPMaintPageViewModel : BaseViewModel
	{
		/// <summary>
		/// LiveID and DraftID are hidden from scaffolded views but still bind from a request.
		/// </summary>
		[ScaffoldColumn(false)]
		public int LiveID { get; set; }

		[ScaffoldColumn(false)]
		public int DraftID { get; set; }

		public int CategoryID { get; set; }
		public int FrequencyID { get; set; }

		[DataType(DataType.Text)]
		[Editable(false)]
		public string PageType { get; set; }

		[DataType(DataType.Text)]
		[Editable(false)]
		public string PageTypeDisplay { get; set; }

		[Display(Name = "Category Name")]
		[Editable(false)]
		public string CategoryName { get; set; }

		[Display(Name = "Frequency Name")]
		[Editable(false)]
		public string FrequencyName { get; set; }

		[DataType(DataType.Text)]
		[Editable(false)]
		public string SystemTitle { get; set; }

		/// <summary>
		/// Title and Description have no Required attribute, so null or empty passes. Only length
		/// is checked: 201 characters fails Title and 1001 fails Description.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(true)]
		[StringLength(200, MinimumLength = 0, ErrorMessage = "'Title' Maximum length is 200 characters")]
		public string Title { get; set; }

		[DataType(DataType.Text)]
		[Editable(true)]
		[StringLength(1000, MinimumLength = 0, ErrorMessage = "'Description' Maximum length is 1000 characters")]
		public string Description { get; set; }

		/// <summary>
		/// Version and IsActive carry no annotations, so metadata treats them as ordinary editable
		/// values.
		/// </summary>
		public int Version { get; set; }

		[Editable(true)]
		public bool IsSignOffReqd { get; set; }

		public bool IsActive { get; set; }

		[Editable(true)]
		[Range(0, int.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
		public int OrderBy { get; set; }

		public string LastNameLive { get; set; }

		public string LastNameDraft { get; set; }

		[Editable(false)]
		public string DraftUpdatedUserDetails { get; set; }

		[Editable(false)]
		public string LiveUpdatedUserDetails { get; set; }

		/// <summary>
		/// The user IDs are plain ints, while the update dates are nullable, so a side with no
		/// recorded update date holds null.
		/// </summary>
		public int DraftUpdatedUserId { get; set; }
		public int LiveUpdatedUserId { get; set; }
		public DateTime? DraftUpdatedDateUtc { get; set; }
		public DateTime? LiveUpdatedDateUtc { get; set; }
	}
}
