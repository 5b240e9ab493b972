using System.Web;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Helpers
{
    /// <summary>Saves that the pages make outside a manager of their own.</summary>
    public static class SaveData
    {
        /// <summary>
        /// Checks the current password against the user's record, then stores the new one. The form has already
        /// checked that the two new passwords match.
        /// </summary>
        public static BaseDTO SaveUserPassword(HttpContext context, bool intAuth, int userID, string userName, string currentPassword, string newPassword1, string newPassword2)
        {
            var umgr = new UserMGR(SessionHelper.GetSessionId(context), ConfigHelper.GetConnectionString());
            var check = umgr.ValidateUserIDpassword(new UserDetsDTO(), intAuth, userName, currentPassword);
            if (!check.IsLoggedInOk)
            {
                return new BaseDTO { Success = false, ErrMsg = check.ErrMsg, FriendlyMsg = check.FriendlyMsg ?? "Current Password is incorrect" };
            }
            return umgr.SaveUserPassword(userID, userName, newPassword1);
        }
    }
}
