/*
 * Holds one comment type's settings as public fields: who gets notified and whether that is
 * required, defaults for visibility and delta values, flags for bulk creation and one meeting type
 * per student, a colour, a sort order and an active flag.
 */
namespace TC.DAL.DataMGT.DTO
{
    //==========================================================
    public class ILPMaintCommentTypeDTO
    {
        public int ID;
        public string Description;
        public string NotifyEmails;
        public int NotifyStaffID;
        public string NotifyStaffName;
        public bool RequireNotification;
        public bool DefaultVisibleToAllUsers;
        /// <summary>
        /// Nullable, so null can stand for no default expiry, separate from an expiry of 0 days.
        /// </summary>
        public int? DeltaDefaultExpiryDays;
        public int DeltaDefaultValue;
        public bool DeltaDefaultIncludeInDelta;
        public bool UDFCheckbox1;
        public bool CanBulkCreateInWeb;
        public bool OneMeetingTypePerStudent;
        public string Colour;
        public int OrderBy;
        public bool IsActive;

        //=====================================================================================
        public ILPMaintCommentTypeDTO()
        {
        }
    }
}
