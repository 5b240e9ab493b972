/*
 * Emails existing passwords to users chosen by permission group type. The form fills
 * PermissionGroupType with one true/false flag per type name and sets two restriction switches.
 * EmailPassword turns the ticked types into an IN list, loads the matching users and emails each
 * one that has both an address and a stored password. It then stamps PasswordEmailDate, saves
 * those dates and reports the outcome as a MessageViewer.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace SELDEVEX {
    public class UserEmailPasswordViewModel {
        public Dictionary<string, bool> PermissionGroupType { get; set; }
        public bool Restriction_EnabledUser { get; set; }
        public bool Restriction_PasswordNotEmailed { get; set; }

        public void Initialise() {
            // Both restrictions start on: enabled users only, and only users whose password was
            // never emailed.
            Restriction_EnabledUser = true;
            Restriction_PasswordNotEmailed = true;

            PermissionGroupType = new Dictionary<string, bool>();
            // One entry per enum member, keyed by its name and unticked. EmailPassword turns the
            // names back into numbers with Enum.Parse.
            foreach (Permission.PermissionGroupType pgt in Enum.GetValues(typeof(Permission.PermissionGroupType))) {
                PermissionGroupType.Add(pgt.ToString(), false);
            }
        }

        /// <summary>
        /// Emails passwords to the selected user types
        /// </summary>
        /// <returns></returns>
        public MessageViewer EmailPassword() {
            MessageViewer mv = new MessageViewer();

            //Check that at least one User Type has been selected
            if (PermissionGroupType.Where(a => a.Value).Count() == 0) {
                // Reached when nothing is ticked, since no IN list can be built from an empty
                // selection.
                mv.MessageType = MessageViewer.messageType.danger;
                mv.MessageText = "No User Types were selected so no emails have been generated.";
                return mv;
            }

            try {
                DataHelper dh = new DataHelper {
                    SQLQuery = "SELECT U.* " +
                               "FROM [User] U " +
                               "WHERE PermissionGroupTypeID IN ({0})"
                };

                string PermissionGroupTypeID = string.Empty;

                foreach (KeyValuePair<string, bool> kvp in PermissionGroupType.Where(a => a.Value)) {
                    // Ticking two types whose values are 2 and 5 gives 2,5, with a trailing comma
                    // that is trimmed below, producing IN (2,5).
                    PermissionGroupTypeID += (int)Enum.Parse(typeof(Permission.PermissionGroupType), kvp.Key) + ",";
                }

                dh.SQLQuery = string.Format(dh.SQLQuery, PermissionGroupTypeID.TrimEnd(','));

                // Each restriction is appended to the WHERE clause with AND.
                if (Restriction_EnabledUser) {
                    dh.SQLQuery += " AND U.Enabled = 1";
                }

                if (Restriction_PasswordNotEmailed) {
                    dh.SQLQuery += " AND U.PasswordEmailDate IS NULL";
                }

                List<UserView> userList = dh.CreateList<UserView>();

                if (userList.Count > 0) {

                    foreach (UserView row in userList) {
                        //Email the passwords
                        if (!string.IsNullOrEmpty(row.EmailAddress) && !string.IsNullOrEmpty(row.Password)) {
                            // Users without an address or without a stored password are skipped
                            // and keep their PasswordEmailDate. The stored password is decrypted
                            // so the email carries it in readable form.
                            Security.EmailPassword(row, Security.DecrytPassword(row.Password));
                            row.PasswordEmailDate = DateTime.Now;
                        }
                    }

                    //Save Passwords
                    dh.SQLQuery = "SELECT U.UserID, U.PasswordEmailDate, U.LastModifiedBy, U.LastModifiedDate " +
                                  "FROM [User] U";

                    // The query has just been switched to the columns being saved, and UpdateTable
                    // writes the list back keyed on UserID.
                    dh.UpdateTable(userList, "UserID");
                    mv.MessageType = MessageViewer.messageType.success;
                    // Recounts with the same test as the loop, so skipped users are not counted.
                    int emailCount = userList.Where(a => !string.IsNullOrEmpty(a.EmailAddress) && !string.IsNullOrEmpty(a.Password)).Count();
                    mv.MessageText = "The Passwords have been successfully emailed for " + emailCount + " Users";
                }
                else {
                    mv.MessageType = MessageViewer.messageType.danger;
                    mv.MessageText = "There are no users who meet the restrictions so no passwords were emailed";
                }
            }
            catch (Exception excp) {
                mv.MessageType = MessageViewer.messageType.danger;
                mv.MessageText = "The Passwords have not been successfully emailed: " + excp.Message;
            }

            return mv;
        }
    }
}
