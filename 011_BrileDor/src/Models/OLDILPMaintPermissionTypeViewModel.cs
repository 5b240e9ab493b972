/*
 * Carries one permission type, derived from BaseViewModel, with a hidden ID and a text name.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class OLDILPMaintPermissionTypeViewModel : BaseViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		[DataType(DataType.Text)]
		public string PermissionTypeName { get; set; }
	}
}
