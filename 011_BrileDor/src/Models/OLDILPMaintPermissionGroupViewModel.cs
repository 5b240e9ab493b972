/*
 * Carries one permission group, derived from BaseViewModel, with its type, name, type name and
 * display name.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class OLDILPMaintPermissionGroupViewModel : BaseViewModel
	{
		/// <summary>
		/// Both IDs are hidden from scaffolded views, and the three names are plain text with no
		/// validation.
		/// </summary>
		[ScaffoldColumn(false)]
		public int PermissionGroupID { get; set; }

		[ScaffoldColumn(false)]
		public int PermissionGroupTypeID { get; set; }

		[DataType(DataType.Text)]
		public string PermissionGroupName { get; set; }

		[DataType(DataType.Text)]
		public string PermissionGroupTypeName { get; set; }

		[DataType(DataType.Text)]
		public string PermissionGroupDisplayName { get; set; }
	}
}
