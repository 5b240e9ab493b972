/*
 * Holds one element tree node. ParentID is nullable, so a node can carry no parent value.
 */
namespace BrileDor.Models
{
	public class MarkbookMaintElementTreeViewModel
	{
		public int ID { get; set; }
		public int? ParentID { get; set; }
		public bool HasChildren { get; set; }
		public string Name { get; set; }
		public bool Expanded { get; set; }
		public string ImageUrl { get; set; }
		public string ElementTypeName { get; set; }
		/// <summary>
		/// ElementLevel here is an int, not a name.
		/// </summary>
		public int ElementLevel { get; set; }
		public string ParentElementTypeName { get; set; }
	}
}
