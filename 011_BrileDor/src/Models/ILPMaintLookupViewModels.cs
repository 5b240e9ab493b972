/*
 * Plain data rows for three ILP lookup grids: categories, comment types and comment reasons. Each
 * row class inherits BaseViewModel's outcome fields, so one object can carry both a row and the
 * result of saving it. Setting and reading properties is all these classes do.
 */
namespace BrileDor.Models
{
    /// <summary>Row of the ILP category grid.</summary>
    public class ILPMaintCategoryViewModel : BaseViewModel
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string HeadingColour { get; set; }
        public int OrderBy { get; set; }
        public bool IsActive { get; set; }
        public int FlexiblePageCount { get; set; }
        public int FixedPageCount { get; set; }
    }

    /// <summary>Row of the ILP comment type grid.</summary>
    public class ILPMaintCommentTypeViewModel : BaseViewModel
    {
        public int ID { get; set; }
        public string Description { get; set; }
        public string NotifyEmails { get; set; }
        public int NotifyStaffID { get; set; }
        public string NotifyStaffName { get; set; }
        public bool RequireNotification { get; set; }
        public bool DefaultVisibleToAllUsers { get; set; }
        /// <summary>
        /// Nullable, unlike DeltaDefaultValue, so an unset expiry can be told apart from zero days.
        /// </summary>
        public int? DeltaDefaultExpiryDays { get; set; }
        public int DeltaDefaultValue { get; set; }
        public bool IncludeInDelta { get; set; }
        public bool UDFCheckbox1 { get; set; }
        public int OrderBy { get; set; }
        public bool IsActive { get; set; }
    }

    /// <summary>Row of the ILP comment reason grid.</summary>
    public class ILPMaintCommentReasonViewModel : BaseViewModel
    {
        public int ID { get; set; }
        public string Description { get; set; }
        public string Colour { get; set; }
        public int OrderBy { get; set; }
        public bool IsActive { get; set; }
    }
}
