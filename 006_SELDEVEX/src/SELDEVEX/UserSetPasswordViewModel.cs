/*
 * Gives users chosen by permission group type new random passwords and can email them.
 * SavePassword builds a user query from the ticked types and restriction switches, joining each
 * user's count of linked students in the viewed academic year. Every matching user gets a new
 * encrypted password, and the plain one is emailed when EmailPassword is set and the user has an
 * address. The passwords and email dates are then saved and the outcome is reported through a
 * MessageViewer.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace SELDEVEX {
    public class UserSetPasswordViewModel {
        public Dictionary<string, bool> PermissionGroupType { get; set; }
        public bool Restriction_EnabledUser { get; set; }
        public bool Restriction_UserWithNoPassword { get; set; }
        public bool Restriction_UserWithStudentRecords { get; set; }
        public bool EmailPassword { get; set; }

        public void Initialise() {
            // All three restrictions start on. EmailPassword stays false, so passwords are set
            // without emailing unless the form asks for it.
            Restriction_EnabledUser = true;
            Restriction_UserWithNoPassword = true;
            Restriction_UserWithStudentRecords = true;
            PermissionGroupType = new Dictionary<string, bool>();
            foreach (Permission.PermissionGroupType pgt in Enum.GetValues(typeof(Permission.PermissionGroupType))) {
                PermissionGroupType.Add(pgt.ToString(), false);
            }
        }

        /// <summary>
        /// Saves the random password against the selected user types
        /// </summary>
        /// <returns></returns>
        public MessageViewer SavePassword() {
            MessageViewer mv = new MessageViewer();

            //Check that at least one User Type has been selected
            if (PermissionGroupType.Where(a => a.Value).Count() == 0) {
                // Reached when nothing is ticked, since no IN list can be built from an empty
                // selection.
                mv.MessageType = MessageViewer.messageType.danger;
                mv.MessageText = "No User Types were selected so no passwords have been generated.";
                return mv;
            }

            try {
                // The subquery counts each user's linked students for one academic year. The LEFT
                // JOIN keeps users who have none, with a NULL count, and the Administrator account
                // is always excluded.
                DataHelper dh = new DataHelper {
                    SQLQuery = "SELECT U.* " +
                               "FROM [User] U " +
                               "LEFT JOIN (SELECT UserID, COUNT(UserID) AS CountOfStudents " +
                               "FROM vStudentUser " +
                               "WHERE AcademicYearCode = @AcademicYearCode " +
                               "GROUP BY UserID) SU " +
                               "ON U.UserID = SU.UserID " +
                               "WHERE U.PermissionGroupTypeID IN ({0}) " +
                               "AND U.UserName <> 'Administrator'"
                };

                string PermissionGroupTypeID = string.Empty;

                foreach (KeyValuePair<string, bool> kvp in PermissionGroupType.Where(a => a.Value)) {
                    // Builds the same number list as the email model, so ticked values 2 and 5
                    // give IN (2,5).
                    PermissionGroupTypeID += (int)Enum.Parse(typeof(Permission.PermissionGroupType), kvp.Key) + ",";
                }

                dh.SQLQuery = string.Format(dh.SQLQuery, PermissionGroupTypeID.TrimEnd(','));

                if (Restriction_EnabledUser) {
                    dh.SQLQuery += " AND U.Enabled = 1";
                }

                if (Restriction_UserWithNoPassword) {
                    // Only users with no password yet are included, so turning this off replaces
                    // existing passwords.
                    dh.SQLQuery += " AND U.Password IS NULL";
                }

                if (Restriction_UserWithStudentRecords) {
                    // Missing counts become 0. Users of type 1 pass with any count because 0 > -1,
                    // while other users need at least one linked student: a count of 0 excludes
                    // them and a count of 2 keeps them.
                    dh.SQLQuery += " AND COALESCE(SU.CountOfStudents,0) > " +
                                            "(CASE WHEN U.PermissionGroupTypeID = 1 THEN -1 " +
                                                "ELSE 0 " +
                                            "END" +
                                        ")";
                }

                // Added whatever the restrictions are, because the subquery always uses
                // @AcademicYearCode.
                dh.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.VarChar);

                List<UserView> userList = dh.CreateList<UserView>();

                if (userList.Count > 0) {
                    //Generate the Passwords

                    foreach (UserView row in userList) {
                        // The plain password exists only in this loop. It is stored encrypted and
                        // emailed only when asked.
                        string password = Security.CreateRandomPassword();
                        row.Password = Security.EncrytPassword(password);
                        // Users without an address still get a password but no email date.
                        if (EmailPassword && !string.IsNullOrEmpty(row.EmailAddress)) {
                            Security.EmailPassword(row, password);
                            row.PasswordEmailDate = DateTime.Now;
                        }
                    }

                    //Save Passwords
                    dh.SQLQuery = "SELECT U.UserID, U.PasswordEmailDate, U.Password, U.LastModifiedBy, U.LastModifiedDate " +
                                  "FROM [User] U";

                    // The query has just been switched to the saved columns, which now include
                    // Password as well as the email date, keyed on UserID.
                    dh.UpdateTable(userList, "UserID");
                    mv.MessageType = MessageViewer.messageType.success;
                    // The count covers every user given a password, whether emailed or not.
                    mv.MessageText = "The Passwords have been successfully set for " + userList.Count + " Users";
                }
                else {
                    mv.MessageType = MessageViewer.messageType.danger;
                    mv.MessageText = "There are no users who meet the restrictions so no passwords were set";
                }
            }
            catch (Exception excp) {
                mv.MessageType = MessageViewer.messageType.danger;
                mv.MessageText = "The Passwords have not been successfully set: " + excp.Message;
            }

            return mv;
        }
    }
}
