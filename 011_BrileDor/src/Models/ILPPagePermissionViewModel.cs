/*
 * Holds one row of permission settings for a single live page and permission group as flat
 * properties rather than a collection; the class derives from BaseViewModel. Ten numbered slots
 * each carry four values: a permission ID, a boolean value, a type ID and a type name. Properties
 * that share a numeric suffix belong to the same slot, so a slot is handled as a set.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class ILPPagePermissionViewModel : BaseViewModel
	{
		/// <summary>
		/// ScaffoldColumn(false) keeps ID and LivePageID out of scaffolded displays and editors,
		/// but it does not stop either value from binding from a request.
		/// </summary>
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		[ScaffoldColumn(false)]
		public int LivePageID { get; set; }

		public int PermissionTypeID { get; set; }
		public int PermissionGroupID { get; set; }

		/// <summary>
		/// Marked non-editable, so metadata-driven templates render the group name as read-only
		/// text.
		/// </summary>
		[DataType(DataType.Text)]
		[Editable(false)]
		public string PermissionGroupName { get; set; }

		/// <summary>
		/// Slot 1 of 10: PermissionTypeValue1 is the boolean for the type given by
		/// PermissionTypeID1 and named by PermissionTypeName1, under PermissionID1. Slots 2 to 10
		/// repeat this pattern with their own suffix.
		/// </summary>
		public int PermissionID1 { get; set; }
		public bool PermissionTypeValue1 { get; set; }
		public int PermissionTypeID1 { get; set; }
		public string PermissionTypeName1 { get; set; }
		public int PermissionID2 { get; set; }
		public bool PermissionTypeValue2 { get; set; }
		public int PermissionTypeID2 { get; set; }
		public string PermissionTypeName2 { get; set; }
		public int PermissionID3 { get; set; }
		public bool PermissionTypeValue3 { get; set; }
		public int PermissionTypeID3 { get; set; }
		public string PermissionTypeName3 { get; set; }
		public int PermissionID4 { get; set; }
		public bool PermissionTypeValue4 { get; set; }
		public int PermissionTypeID4 { get; set; }
		public string PermissionTypeName4 { get; set; }
		public int PermissionID5 { get; set; }
		public bool PermissionTypeValue5 { get; set; }
		public int PermissionTypeID5 { get; set; }
		public string PermissionTypeName5 { get; set; }
		public int PermissionID6 { get; set; }
		public bool PermissionTypeValue6 { get; set; }
		public int PermissionTypeID6 { get; set; }
		public string PermissionTypeName6 { get; set; }
		public int PermissionID7 { get; set; }
		public bool PermissionTypeValue7 { get; set; }
		public int PermissionTypeID7 { get; set; }
		public string PermissionTypeName7 { get; set; }
		public int PermissionID8 { get; set; }
		public bool PermissionTypeValue8 { get; set; }
		public int PermissionTypeID8 { get; set; }
		public string PermissionTypeName8 { get; set; }
		public int PermissionID9 { get; set; }
		public bool PermissionTypeValue9 { get; set; }
		public int PermissionTypeID9 { get; set; }
		public string PermissionTypeName9 { get; set; }
		public int PermissionID10 { get; set; }
		public bool PermissionTypeValue10 { get; set; }
		public int PermissionTypeID10 { get; set; }
		public string PermissionTypeName10 { get; set; }
	}
}
