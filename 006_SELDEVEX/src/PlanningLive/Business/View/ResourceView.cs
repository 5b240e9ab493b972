using System;

namespace PlanningLive.Business.View
{
    /// this class is as generated and will be overwritten if the tables in the database change
    /// use the corresponding partial class to make alterations to this view

    /// <summary>
    /// generated class for resource
    /// this class is as generated and will be overwritten if the tables in the database change
    /// use the corresponding partial class to make alterations to this view
    /// </summary>
    public class ResourceView : SELDEVEX.baseView
    {
        #region Constructors
    
        #endregion
        #region Fields
        public int ResourceID { get; set; }
		[System.ComponentModel.DataAnnotations.StringLength(24)]
		[System.ComponentModel.DataAnnotations.Required]
        public string ResourceCode { get; set; }
		[System.ComponentModel.DataAnnotations.StringLength(150)]
		[System.ComponentModel.DataAnnotations.Required]
        public string ResourceDescription { get; set; }
		/// <summary>
		/// Nullable so that a missing date gets reported by Required rather than defaulting.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Required]
        public DateTime? StartDate { get; set; }
        public int Cost { get; set; }
        public bool Available { get; set; }
		/// <summary>
		/// Zero means no room was chosen, so the Range minimum of 1 rejects an unselected dropdown.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Range(1, Int32.MaxValue, ErrorMessage = "You must select a valid Room")]
        public int RoomID { get; set; }
        public string RoomDescription { get; set; }
		/// <summary>
		/// Holds the room dropdown for editing; RoomID stores the chosen value.
		/// </summary>
		public SELDEVEX.DropDownList ddlRoom { get; set; }
        /// <summary>
        /// False tells baseView the resource table has no last-modified columns to fill.
        /// </summary>
        public override Boolean HasLastModifiedColumns { get { return false; } }
        #endregion
    }
}
