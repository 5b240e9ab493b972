/*
 * Carries one course element for maintenance as a single flat row, without a base class, combining
 * its type, level, course, parent links and status. Codes, description, size, points and the
 * active and report flags are marked editable. Keys, type and level names, and usage flags are
 * marked read-only.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace BrileDor.Models
{
	public class MarkbookMaintCourseElementsViewModel
	{
		[Editable(false)]
		public int ID { get; set; }

		[Editable(false)]
		public int ParentID { get; set; }

		/// <summary>
		/// IsCreatingNew and the two text fields below it carry no annotations.
		/// </summary>
		public bool IsCreatingNew { get; set; }

		[Editable(false)]
		public bool IsSelected { get; set; }

		public string IsSelectedChecked { get; set; }
		public string DisabledText { get; set; }
		public int ElementTypeID { get; set; }
		/// <summary>
		/// ElementLevelID is nullable, so an element can have no level while ElementTypeID always
		/// holds an int.
		/// </summary>
		public int? ElementLevelID { get; set; }
		public int CourseID { get; set; }
		public string CourseCode { get; set; }

		[Display(Name = "Element Type Name")]
		[Editable(false)]
		public string ElementTypeName { get; set; }

		public string ElementTypeDisplayName { get; set; }

		[Display(Name = "Parent Element Type Name")]
		[Editable(false)]
		public string ParentElementTypeName { get; set; }

		[Display(Name = "Element Level Name")]
		[Editable(false)]
		public string ElementLevelName { get; set; }

		[Display(Name = "Element Code")]
		[Editable(true)]
		public string ElementCode { get; set; }

		[Display(Name = "External Code")]
		[Editable(true)]
		public string ExternalCode { get; set; }

		[Display(Name = "Description")]
		[Editable(true)]
		public string Description { get; set; }

		public string RecordStatus { get; set; }

		/// <summary>
		/// Size maps to decimal(18, 2) and must match digits with at most two decimal places, so
		/// 12.5 passes while 12.345 and -1 fail. A null Size passes both the pattern and the range.
		/// </summary>
		[Editable(true)]
		[Column(TypeName = "decimal(18, 2)")]
		[RegularExpression(@"^\d+(\.\d{1,2})?$", ErrorMessage = "'Size' is a decimal value")]
		[Range(0, int.MaxValue, ErrorMessage = "'Size' cannot be less than zero")]
		public decimal? Size { get; set; }

		/// <summary>
		/// OutOfPoints follows the same storage, pattern and non-negative rules as Size.
		/// </summary>
		[Editable(true)]
		[Column(TypeName = "decimal(18, 2)")]
		[RegularExpression(@"^\d+(\.\d{1,2})?$", ErrorMessage = "'Out of Points' is a decimal value")]
		[Range(0, int.MaxValue, ErrorMessage = "'OutOfPoints' cannot be less than zero")]
		public decimal? OutOfPoints { get; set; }

		/// <summary>
		/// DirectParentID, TopLevelParentID and OrderBy carry no annotations, unlike ParentID,
		/// which is marked non-editable.
		/// </summary>
		public int DirectParentID { get; set; }
		public int TopLevelParentID { get; set; }
		public int OrderBy { get; set; }

		[Editable(false)]
		public bool InUse { get; set; }

		[Editable(false)]
		public bool IsAllocated { get; set; }

		[Editable(false)]
		public bool HasChildren { get; set; }

		[Editable(true)]
		public bool IsActive { get; set; }

		[Editable(true)]
		public bool ReportToParents { get; set; }

		/// <summary>
		/// AutoCompleteStatus is text marked read-only.
		/// </summary>
		[Editable(false)]
		public string AutoCompleteStatus { get; set; }
	}
}
