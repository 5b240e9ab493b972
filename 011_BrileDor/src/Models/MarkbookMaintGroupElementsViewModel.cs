/*
 * Carries one element as assigned to a group, without a base class, with its type, level, optional
 * staff member and six optional dates. Each date appears three times: as a nullable DateTime with
 * display rules, as a plain string, and as a DateTime with an Original suffix. IsActive is the
 * only property marked editable; most others are marked read-only.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
	public class MarkbookMaintGroupElementsViewModel
	{
		[Editable(false)]
		public int ID { get; set; }

		/// <summary>
		/// IsSelected is read-only; its string companions for checked and disabled text follow.
		/// </summary>
		[Editable(false)]
		public bool IsSelected { get; set; }

		public string IsSelectedChecked { get; set; }
		public string DisabledText { get; set; }

		[Editable(false)]
		public int GroupElementID { get; set; }

		[Editable(false)]
		public int ParentID { get; set; }

		public int ElementTypeID { get; set; }
		public int? ElementLevelID { get; set; }
		/// <summary>
		/// StaffID is nullable, so it can hold no value, unlike ElementTypeID.
		/// </summary>
		public int? StaffID { get; set; }
		public string StaffFullName { get; set; }

		/// <summary>
		/// UIHint picks the DateOptional template. The format shows a two-digit day, two-digit
		/// month and four-digit year separated by slashes, also in edit mode. A null date shows as
		/// an empty string.
		/// </summary>
		[UIHint("DateOptional")]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? DateSet { get; set; }

		/// <summary>
		/// DateExpected alone also carries DataType.Date, which the other five dates lack.
		/// </summary>
		[UIHint("DateOptional")]
		[DataType(DataType.Date)]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? DateExpected { get; set; }

		/// <summary>
		/// Resubmission and retake dates use the same template and format as DateSet.
		/// </summary>
		[UIHint("DateOptional")]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? ResubmissionLaunch { get; set; }

		[UIHint("DateOptional")]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? ResubmissionHandIn { get; set; }

		[UIHint("DateOptional")]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? RetakeLaunch { get; set; }

		[UIHint("DateOptional")]
		[DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true, NullDisplayText = "")]
		public DateTime? RetakeHandIn { get; set; }

		/// <summary>
		/// String counterparts of the six dates, with no format or validation attributes.
		/// </summary>
		public string DateSetString { get; set; }
		public string DateExpectedString { get; set; }
		public string ResubmissionLaunchString { get; set; }
		public string ResubmissionHandInString { get; set; }
		public string RetakeLaunchString { get; set; }
		public string RetakeHandInString { get; set; }

		/// <summary>
		/// Nullable DateTime copies with an Original suffix, carrying no attributes.
		/// </summary>
		public DateTime? DateSetOriginal { get; set; }
		public DateTime? DateExpectedOriginal { get; set; }
		public DateTime? ResubmissionLaunchOriginal { get; set; }
		public DateTime? ResubmissionHandInOriginal { get; set; }
		public DateTime? RetakeLaunchOriginal { get; set; }
		public DateTime? RetakeHandInOriginal { get; set; }

		/// <summary>
		/// DisplayInStudentView is a bool with two string companions, for checked and disabled
		/// text, in the same pattern as IsSelected.
		/// </summary>
		public bool DisplayInStudentView { get; set; }
		public string DisplayInStudentViewChecked { get; set; }
		public string DisplayInStudentViewDisabledText { get; set; }
		public int CourseID { get; set; }
		public string CourseCode { get; set; }

		/// <summary>
		/// ElementImage is read-only text.
		/// </summary>
		[Editable(false)]
		public string ElementImage { get; set; }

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

		/// <summary>
		/// Unlike the course element model, ElementCode and Description are marked non-editable
		/// here.
		/// </summary>
		[Display(Name = "Element Code")]
		[Editable(false)]
		public string ElementCode { get; set; }

		[Display(Name = "Description")]
		[Editable(false)]
		public string Description { get; set; }

		public string RecordStatus { get; set; }
		public int DirectParentID { get; set; }
		public int TopLevelParentID { get; set; }
		public int OrderBy { get; set; }

		[Editable(false)]
		public bool HasChildren { get; set; }

		/// <summary>
		/// HasActiveChildren is read-only beside HasChildren.
		/// </summary>
		[Editable(false)]
		public bool HasActiveChildren { get; set; }

		/// <summary>
		/// The only property marked editable.
		/// </summary>
		[Editable(true)]
		public bool IsActive { get; set; }
	}
}
