/*
 * Holds one user's account, staff and permission details together with login state and the state
 * of several licences, as plain public fields with no logic.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class UserDetsDTO : BaseDTO
    {
        public int UserId;
        public string UserName;
        public string OAuthUserName;
        public string UserNameLegacy;
        public string UserTitle;
        public string UserForename;
        public string UserSurname;
        public string UserEmail;
        public string UserMobile;
        public bool UserEnabled;
        public bool IsAssigned;
        public bool IsStaff;
        public bool IsAdmin;
        public bool IsStudent;
        public bool IsMarkbookAdministrator;
        public string PermissionGroupName;
        public string PermissionGroupTypeName;

        /// <summary>
        /// The staff ID is held both as a string here and as an int in StaffIDInt; nothing here
        /// keeps the two in step.
        /// </summary>
        public string StaffID;
        public int StaffIDInt;
        public string StaffCode;
        public string StaffEmail;
        public string StaffMobile;
        public bool StaffEnabled;

        public bool IsPasswordOk;
        public bool IsEnabled;
        public bool IsLoggedInOk;
        public DateTime WhenLoggedIn;
        public bool IntegratedAuthentication;
        public bool OAuth;
        /// <summary>
        /// Each licence uses the same trio of fields, a key flag, an expired flag and an expiry
        /// date; an unset expiry date holds DateTime.MinValue.
        /// </summary>
        public bool WebPlusLicenceKeyOk;
        public bool WebPlusLicenceIsDateExpired;
        public DateTime WebPlusLicenceDateOfExpiry;

        public bool DLLicenceKeyOk;
        public bool DLLicenceIsDateExpired;
        public DateTime DLLicenceDateOfExpiry;

        public bool MBLicenceKeyOk;
        public bool MBLicenceIsDateExpired;
        public DateTime MBLicenceDateOfExpiry;

        public bool ILPLicenceKeyOk;
        public bool ILPLicenceIsDateExpired;
        public DateTime ILPLicenceDateOfExpiry;

        public bool EMLicenceKeyOk;
        public bool EMLicenceIsDateExpired;
        public DateTime EMLicenceDateOfExpiry;

        public bool VALicenceKeyOk;
        public bool VALicenceIsDateExpired;
        public DateTime VALicenceDateOfExpiry;

        /// <summary>
        /// Messages exist for only four of the six licence trios above.
        /// </summary>
        public string WebPlusLicenceMsg;
        public string DeltaLicenceMsg;
        public string MarkbookLicenceMsg;
        public string ILPLicenceMsg;

        /// <summary>
        /// This is a plain counter with no increment logic here; it starts at zero.
        /// </summary>
        public int ErrorAttemptCount;

    } // end of public class UserDetsDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
