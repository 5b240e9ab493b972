/*
 * Holds one copy-to-group row: an ID, a group code, an editable flag and a text reason.
 */
namespace BrileDor.Models
{
	public class MarkbookMaintCopyToGroupViewModel
	{
		public int ID { get; set; }
		public string GroupCode { get; set; }
		public bool IsGroupEditable { get; set; }
		public string ReasonNotEditable { get; set; }
	}
}
