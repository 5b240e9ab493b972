/*
 * Data-annotated view models describe grouping fields and grouped filter entries, plus a container
 * carrying a list of those entries.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class GroupingDataViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps the key out of scaffolded forms, while Editable(false) below
        /// marks fields read-only.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        [Display(Name = "DisplayName")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DisplayName { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public string FieldName { get; set; }

        [Display(Name = "IsUserDefinedField")]
        [Editable(false)]
        public bool IsUserDefinedField { get; set; }
    }

	public class GroupedFilterDataViewModel
	{
		[ScaffoldColumn(false)]
		public int ID { get; set; }

		[Display(Name = "DisplayName")]
		[DataType(DataType.Text)]
		[Editable(false)]
		public string DisplayName { get; set; }
	}

	public class GroupedFilterItemsViewModel : BaseViewModel
    {
        /// <summary>
        /// Initialized empty, so a new instance starts with an empty list, not null.
        /// </summary>
        public List<GroupedFilterDataViewModel> ItemList = new List<GroupedFilterDataViewModel>();
	}
}
