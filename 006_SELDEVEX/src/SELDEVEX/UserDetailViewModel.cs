/*
 * Loads and saves the user detail page. Initialise reads the user, their stats and their enabled
 * staff record by the URL record ID. It then builds the student, EngMat student and
 * permission-group grids, a record selector and an impersonate action. The save methods write back
 * a limited set of User columns, keep the Staff row in step with IsStaff, and either change or
 * email the password. Each save reports its outcome through MessageViewer. Static factories build
 * grids and drop-down lists that filter by the URL record ID or, for non-staff sessions, by the
 * session user; EditStaff is also called from the user list's save handler.
 */
using System;
using System.Collections.Generic;

namespace SELDEVEX
{
    /// <summary>
    /// View model for the user detail page. UserView also carries the new password that
    /// SaveUserPassword reads, and IsStaff decides what EditStaff does to the Staff row when
    /// SaveUserDetail runs.
    /// </summary>
    public class UserDetailViewModel
    {
        public UserView UserView { get; set; }
        public StaffView StaffView { get; set; }
        /// <summary>
        /// Initialise never sets this flag. It must hold the wanted staff state before
        /// SaveUserDetail runs, because false disables an existing Staff row.
        /// </summary>
        public bool IsStaff { get; set; }
        public vUserStatsView vUserStats { get; set; }
        public MessageViewer MessageViewer { get; set; }
        public Grid GridPermissionGroupUser { get; set; }
        public Grid GridStudent { get; set; }
        public Grid GridEngMatStudent { get; set; }

        /// <summary>
        /// Created in the constructor so it is never null. Initialise then fills its record
        /// selectors and actions.
        /// </summary>
        public PagePanel PagePanel { get; set; }

        public UserDetailViewModel()
        {
            PagePanel = new PagePanel();
        }

        public void Initialise()
        {
            DataHelper Database = new DataHelper();
            Database.SQLQuery = "SELECT * FROM [User] WHERE UserID = @UserID";
            // The single @UserID parameter added here is reused by the next two queries, which
            // change only SQLQuery. RecordID supplies a string that is bound as an Int.
            Database.AddParameter("UserID", URLHelper.RecordID(), System.Data.SqlDbType.Int);
            UserView = Database.CreateRecord<UserView>();

            Database.SQLQuery = "SELECT * FROM vUserStats WHERE UserID = @UserID";
            vUserStats = Database.CreateRecord<vUserStatsView>();

            // Only an enabled Staff row is read here. EditStaff uses a wider lookup that also
            // ignores the Enabled flag.
            Database.SQLQuery = "SELECT * FROM Staff WHERE UserID = @UserID AND [Enabled] = 1";
            StaffView = Database.CreateRecord<StaffView>();

            GridStudent = CreateGridStudent();
            GridEngMatStudent = CreateGridEngMatStudent();
            GridPermissionGroupUser = CreateGridPermissionGroupUser();

            // CreateUserDetailRecordSelector reads UserView.PermissionGroupTypeID, so it must run
            // after UserView is loaded above. If it ran before, it would throw on a null UserView.
            PagePanelRecordSelector RS = new PagePanelRecordSelector();
            RS.RecordSelectorGrid = CreateUserDetailRecordSelector();
            // The lists are replaced rather than appended to, so calling Initialise again still
            // leaves one selector and one action.
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(RS);

            PagePanel.PanelPageActions = new List<PagePanelAction>();
            // The button runs the client-side ImpersonateUser() function by name.
            PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Impersonate User", OnClickJQuery = "ImpersonateUser();", ID = "ImpersonateUser" });
        }

        /// <summary>
        /// Builds the editable list of permission groups for the user in the URL. Each row can be
        /// deleted or opened in a popup, and new memberships are added through the same popup view.
        /// The Width 0 columns keep UserID and PermissionGroupID in the row data without showing
        /// them.
        /// </summary>
        public static Grid CreateGridPermissionGroupUser()
        {
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn { ColumnID = "UserID", ColumnName = "UserID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "PermissionGroupID", ColumnName = "PermissionGroupID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "PermissionGroupName", ColumnName = "Permission Group", Tooltip = "The permission group which the user belongs to", Width = 7 });

            List<GridButton> Buttons = new List<GridButton>();
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Account/PermissionGroupUserDetail.cshtml" });

            Grid InitGrid = new Grid
            {
                HasAddNewButton = true,
                AddNewPopUpFile = "~/Views/Account/PermissionGroupUserDetail.cshtml",
                HasFilter = false,
                HasPager = false,
                HasExportPDFButton = false,
                HasExportExcelButton = false,
                IsEditable = true,
                GridButtonWidth = "1",

                Title = "Permission Groups",
                ID = "GridPermissionGroupUser",
                DataListName = "vPermissionGroupUser",
                PrimaryKeyColumn = "PermissionGroupUserID",
                MethodController = "Account",
                MethodLoad = "GridPermissionGroupUser",
                SQLQueryLoad = "SELECT * FROM vPermissionGroupUser WHERE UserID = @UserID",
            };
            // int.Parse throws unless the request carries a numeric record ID, so this grid can
            // only be built for a page opened on a specific user.
            InitGrid.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "UserID", ReplaceValue = int.Parse(URLHelper.GetRequestValue(URLHelper.RequestParameter.RecordID)), DataType = System.Data.SqlDbType.Int } };
            // Saves go through PermissionGroupUser rows for the same @UserID, keyed on
            // PermissionGroupUserID, while loads read the vPermissionGroupUser view.
            InitGrid.SQLQuerySave = "SELECT * FROM PermissionGroupUser WHERE UserID = @UserID";

            InitGrid.GridColumns = Columns;
            InitGrid.GridButtons = Buttons;

            // Called only after the columns, buttons and queries have all been assigned.
            InitGrid.InitialiseGrid<vPermissionGroupUser>();

            return InitGrid;
        }

        /// <summary>
        /// Builds the record selector listing every user who has the same permission group type as
        /// the loaded user, labelled as forenames and surname joined by one space. UserView must
        /// already be loaded, or reading PermissionGroupTypeID throws. Each entry is keyed on
        /// UserID.
        /// </summary>
        public Grid CreateUserDetailRecordSelector()
        {
            PagePanelRecordSelector RS = new PagePanelRecordSelector
            {
                SQLQuery = "SELECT UserID,Forenames + ' ' +  Surname AS RecordSelectorDescription FROM [User] WHERE PermissionGroupTypeID = @PermissionGroupTypeID",
            };
            RS.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "PermissionGroupTypeID", ReplaceValue = UserView.PermissionGroupTypeID, DataType = System.Data.SqlDbType.Int } };
            // The label column is the RecordSelectorDescription alias built in the query, shown
            // under the heading Name.
            RS.GridColumn = new GridColumn() { ColumnName = "Name", ColumnID = "RecordSelectorDescription" , Width = 9};
            RS.URL = "Account/ManageUserDetail";
            RS.DataListName = "UserView";
            RS.PrimaryKeyColumn = "UserID";
            RS.MethodController = "Account";
            RS.MethodLoad = "UserDetailRecordSelector";

            RS.GenerateGrid<UserView>();

            return RS.RecordSelectorGrid;
        }

        /// <summary>
        /// Writes the posted UserView back to the User row, then brings the Staff row in line with
        /// IsStaff. An exception from either step is caught and shown as a danger message instead
        /// of propagating. If EditStaff fails, the User update already issued is not undone here.
        /// </summary>
        public void SaveUserDetail()
        {
            MessageViewer = new MessageViewer();
            try
            {
                DataHelper Database = new DataHelper();
                // The select list names the columns used for the update, keyed on UserID. Password
                // and PermissionGroupTypeID are not in it, so this save does not touch them.
                Database.SQLQuery = "SELECT UserID, UserName, Title, Forenames, Surname, EmailAddress, MobileTelephone, [Enabled],LastModifiedBy,LastModifiedDate FROM [User]";
                Database.UpdateTable(UserView, "UserID");

                EditStaff(UserView, IsStaff);

                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The User Details have saved successfully";
            }
            catch (System.Exception Exception)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = Exception.Message;
            }
        }

        /// <summary>
        /// Finds the Staff row linked by UserID, or the one whose StaffCode equals the user name.
        /// Ordering by UserID descending puts the highest-linked row first. One of three cases then
        /// applies. With IsStaff set and no row (StaffID 0), a new enabled Staff row is copied from
        /// the user. With IsStaff set and a row found, that row is re-enabled and refreshed. With
        /// IsStaff clear and a row found, the row is disabled. With IsStaff clear and no row,
        /// nothing happens.
        /// </summary>
        public static void EditStaff(UserView UserView, bool IsStaff)
        {
            DataHelper Database = new DataHelper();
            Database.SQLQuery = "SELECT * FROM Staff WHERE (UserID = @UserID OR StaffCode = @UserName) ORDER BY UserID DESC";
            Database.AddParameter("UserID", UserView.UserID, System.Data.SqlDbType.Int);
            Database.AddParameter("UserName", UserView.UserName, System.Data.SqlDbType.VarChar);
            StaffView StaffView = Database.CreateRecord<StaffView>();

            // Example: user 'jsmith' with UserID 12 and a Staff row whose StaffCode is 'jsmith'
            // and UserID is unset. The lookup matches that row, StaffID is above 0, and with
            // IsStaff true the second branch enables it and links it to UserID 12.
            if (IsStaff && StaffView.StaffID == 0)
            {
                StaffView = new StaffView();
                // StaffCode takes the user name, which is the same key the lookup above matches
                // on, so a later call finds this row again.
                StaffView.StaffCode = UserView.UserName;
                StaffView.Title = UserView.Title;
                StaffView.Forenames = UserView.Forenames;
                StaffView.Surname = UserView.Surname;
                StaffView.EmailAddress = UserView.EmailAddress;
                StaffView.MobileTelephone = UserView.MobileTelephone;
                StaffView.UserID = UserView.UserID;
                StaffView.Enabled = true;
                Database.UpdateTable(StaffView, "StaffID");
            }
            else if (IsStaff && StaffView.StaffID > 0)
            {
                StaffView.Enabled = true;
                StaffView.Title = UserView.Title;
                StaffView.Forenames = UserView.Forenames;
                StaffView.Surname = UserView.Surname;
                StaffView.EmailAddress = UserView.EmailAddress;
                StaffView.MobileTelephone = UserView.MobileTelephone;
                StaffView.UserID = UserView.UserID;
                Database.UpdateTable(StaffView, "StaffID");
            }
            else if (!IsStaff && StaffView.StaffID > 0)
            {
                StaffView.Enabled = false;
                Database.UpdateTable(StaffView, "StaffID");
            }
        }

        /// <summary>
        /// Reloads the user named by the URL record ID; this load runs outside any try, so its
        /// exceptions propagate. When submitButton is 'ChangePassword', the new password is
        /// encrypted and stored. Any other value, including null, emails the current decrypted
        /// password and records when it was sent.
        /// </summary>
        public void SaveUserPassword(string submitButton)
        {
            MessageViewer = new MessageViewer();

            DataHelper Database = new DataHelper();
            Database.SQLQuery = "SELECT * FROM [User] WHERE UserID = @UserID";
            Database.AddParameter("UserID", URLHelper.RecordID(), System.Data.SqlDbType.Int);
            UserView UserView = Database.CreateRecord<UserView>();

            if (submitButton == "ChangePassword")
            {
                try
                {
                    // Narrowing the columns limits the write to Password and the LastModified
                    // columns. The @UserID parameter from the load above is reused.
                    Database.SQLQuery = "SELECT UserID, Password, LastModifiedBy, LastModifiedDate FROM [User] WHERE UserID = @UserID";
                    // this.UserView is the model's posted user holding NewPasswordEdit; the
                    // unqualified UserView is the local row just loaded, which shadows the
                    // property.
                    UserView.Password = Security.EncrytPassword(this.UserView.NewPasswordEdit);
                    Database.UpdateTable(UserView, "UserID");

                    MessageViewer.MessageType = MessageViewer.messageType.success;
                    MessageViewer.MessageText = "The Password has been changed successfully";
                }
                catch (System.Exception Exception)
                {
                    MessageViewer.MessageType = MessageViewer.messageType.danger;
                    MessageViewer.MessageText = Exception.Message;
                }
            }
            else
            {
                try
                {
                    Security.EmailPassword(UserView, Security.DecrytPassword(UserView.Password));
                    UserView.PasswordEmailDate = DateTime.Now;
                    // SQLQuery is still the full SELECT * from the load, so the whole reloaded row
                    // is written back with the new PasswordEmailDate.
                    Database.UpdateTable(UserView, "UserID");

                    MessageViewer.MessageText = "The Password has been queued to be emailed.";
                }
                catch (System.Exception Exception)
                {
                    MessageViewer.MessageType = MessageViewer.messageType.danger;
                    MessageViewer.MessageText = Exception.Message;
                }
            }
        }

        public static DropDownList LoadDDLPermissionGroupID()
        {
            return new DropDownList
            {
                LoadController = "Account",
                LoadAction = "LoadDDLPermissionGroupID",
                DataValueField = "vPermissionGroupUser_PermissionGroupID",
                DataTextField = "vPermissionGroupUser_PermissionGroupName",
                SQLQuery = "SELECT PermissionGroupID AS DataValue, PermissionGroupName AS DataText FROM PermissionGroup WHERE PermissionGroupTypeID = (SELECT PermissionGroupTypeID FROM [User] WHERE UserID = @UserID) AND PermissionGroupID NOT IN (SELECT PermissionGroupID FROM PermissionGroupUser WHERE UserID = @UserID)",
                SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "UserID", ReplaceValue = URLHelper.RecordID(), DataType = System.Data.SqlDbType.Int } }
            };
        }

        public static DropDownList LoadDDLManageUserGridPermissionGroupID()
        {
            return new DropDownList
            {
                SQLQuery = "SELECT PermissionGroupID AS DataValue, PermissionGroupName AS DataText FROM PermissionGroup WHERE PermissionGroupTypeID = @ControlValueField1"
            };
        }

        /// <summary>
        /// Builds the grid of students linked to a user. In a staff session it adds delete, add-new
        /// and editing, and loads the links of the user in the URL. In any other session the grid
        /// is read-only, has no button column, and shows the session user's own links. The popup
        /// button is present in both cases.
        /// </summary>
        public static Grid CreateGridStudent()
        {
            // Create Columns
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 3 });
            Columns.Add(new GridColumn { ColumnID = "StudentFullName", ColumnName = "Student Name", Width = 5 });
            Columns.Add(new GridColumn { ColumnID = "AcademicYearID", ColumnName = "Academic Year", Width = 3 });
            Columns.Add(new GridColumn { ColumnID = "UserID", ColumnName = "UserID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "StudentID", ColumnName = "StudentID", Width = 0 });

            // Create Buttons
            List<GridButton> Buttons = new List<GridButton>();
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Account/ManageUserDetailStudentGridDetail.cshtml" });

            Grid InitGrid = new Grid();
            if (SessionHelper.GetPermissionGroupType() == Permission.PermissionGroupType.Staff)
            {
                Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
                InitGrid.HasAddNewButton = true;
                InitGrid.AddNewPopUpFile = "~/Views/Account/ManageUserDetailStudentGridDetail.cshtml";
                InitGrid.IsEditable = true;
                InitGrid.GridButtonWidth = "1";
            }
            else
            {
                InitGrid.HasAddNewButton = false;
                InitGrid.IsEditable = false;
                InitGrid.GridButtonWidth = "0";
            }
            InitGrid.HasFilter = false;
            InitGrid.HasPager = false;
            InitGrid.HasExportPDFButton = false;
            InitGrid.HasExportExcelButton = false;
            InitGrid.Title = "Students";
            InitGrid.ID = "GridManageUserDetailStudent";
            InitGrid.DataListName = "vStudentUserView";
            InitGrid.PrimaryKeyColumn = "StudentUserID";
            InitGrid.MethodController = "Account";
            InitGrid.MethodLoad = "GridManageUserDetailStudent";
            InitGrid.SQLQueryLoad = "SELECT * FROM vStudentUser WHERE UserID = @UserID";
            // The session type is checked again here. For a non-staff session the URL record ID is
            // ignored and the signed-in user's ID is used instead.
            string UserID = SessionHelper.GetPermissionGroupType() == Permission.PermissionGroupType.Staff ? URLHelper.RecordID() : SessionHelper.GetUserID();
            InitGrid.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "UserID", ReplaceValue = UserID, DataType = System.Data.SqlDbType.Int } };
            // New links are written to StudentUser through these columns. ReloadSavedRow is set so
            // the grid re-reads the saved row, which the vStudentUser view can show with student
            // details.
            InitGrid.SQLQuerySave = "SELECT StudentUserID, StudentID, UserID, CreatedBy, CreatedDate FROM StudentUser";
            InitGrid.ReloadSavedRow = true;
            InitGrid.PreSave += GridStudent_PreSave;

            InitGrid.GridColumns = Columns;
            InitGrid.GridButtons = Buttons;

            // The generic type matches the cast in GridStudent_PreSave; a different row type would
            // make that cast throw.
            InitGrid.InitialiseGrid<PlanningLive.vStudentUserView>();

            return InitGrid;
        }

        /// <summary>
        /// Same layout and permission rules as CreateGridStudent, but it links users to EngMat
        /// students through EngMatStudentUser and the vEngMatStudentUser view, using the
        /// OneGradeWeb row type. It has its own grid ID and popup view, and the same title,
        /// Students.
        /// </summary>
        public static Grid CreateGridEngMatStudent()
        {
            // Create Columns
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 3 });
            Columns.Add(new GridColumn { ColumnID = "StudentFullName", ColumnName = "Student Name", Width = 5 });
            Columns.Add(new GridColumn { ColumnID = "AcademicYearID", ColumnName = "Academic Year", Width = 3 });
            Columns.Add(new GridColumn { ColumnID = "UserID", ColumnName = "UserID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "EngMatStudentID", ColumnName = "EngMatStudentID", Width = 0 });

            // Create Buttons
            List<GridButton> Buttons = new List<GridButton>();
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Account/ManageUserDetailEngMatStudentGridDetail.cshtml" });

            Grid InitGrid = new Grid();
            if (SessionHelper.GetPermissionGroupType() == Permission.PermissionGroupType.Staff)
            {
                Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
                InitGrid.HasAddNewButton = true;
                InitGrid.AddNewPopUpFile = "~/Views/Account/ManageUserDetailEngMatStudentGridDetail.cshtml";
                InitGrid.IsEditable = true;
                InitGrid.GridButtonWidth = "1";
            }
            else
            {
                InitGrid.HasAddNewButton = false;
                InitGrid.IsEditable = false;
                InitGrid.GridButtonWidth = "0";
            }
            InitGrid.HasFilter = false;
            InitGrid.HasPager = false;
            InitGrid.HasExportPDFButton = false;
            InitGrid.HasExportExcelButton = false;
            InitGrid.Title = "Students";
            InitGrid.ID = "GridManageUserDetailEngMatStudent";
            InitGrid.DataListName = "vEngMatStudentUserView";
            InitGrid.PrimaryKeyColumn = "EngMatStudentUserID";
            InitGrid.MethodController = "Account";
            InitGrid.MethodLoad = "GridManageUserDetailEngMatStudent";
            InitGrid.SQLQueryLoad = "SELECT * FROM vEngMatStudentUser WHERE UserID = @UserID";
            // As in the student grid, a non-staff session sees its own links rather than those of
            // the URL record.
            string UserID = SessionHelper.GetPermissionGroupType() == Permission.PermissionGroupType.Staff ? URLHelper.RecordID() : SessionHelper.GetUserID();
            InitGrid.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "UserID", ReplaceValue = UserID, DataType = System.Data.SqlDbType.Int } };
            InitGrid.SQLQuerySave = "SELECT EngMatStudentUserID, EngMatStudentID, UserID, CreatedBy, CreatedDate FROM EngMatStudentUser";
            InitGrid.ReloadSavedRow = true;
            InitGrid.PreSave += GridEngMatStudent_PreSave;

            InitGrid.GridColumns = Columns;
            InitGrid.GridButtons = Buttons;

            InitGrid.InitialiseGrid<OneGradeWeb.vEngMatStudentUserView>();

            return InitGrid;
        }

        /// <summary>
        /// Runs before each student-link save. It forces the row's UserID to the URL record ID,
        /// whatever the row held, then expires the academic-year student cache. ContinueSave is not
        /// changed. int.Parse throws if the URL has no numeric record ID.
        /// </summary>
        private static void GridStudent_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            PlanningLive.vStudentUserView vStudentUserView = (PlanningLive.vStudentUserView)row;
            vStudentUserView.UserID = int.Parse(URLHelper.RecordID());

            CacheAcademicYearStudent CacheAcademicYearStudent = new CacheAcademicYearStudent();
            CacheAcademicYearStudent.SetCacheExpired();
        }

        /// <summary>
        /// EngMat counterpart of GridStudent_PreSave; it expires the same academic-year student
        /// cache.
        /// </summary>
        private static void GridEngMatStudent_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            OneGradeWeb.vEngMatStudentUserView vEngMatStudentUserView = (OneGradeWeb.vEngMatStudentUserView)row;
            vEngMatStudentUserView.UserID = int.Parse(URLHelper.RecordID());

            CacheAcademicYearStudent CacheAcademicYearStudent = new CacheAcademicYearStudent();
            CacheAcademicYearStudent.SetCacheExpired();
        }

        /// <summary>
        /// Builds the student picker for the link popup. Each label joins forenames, surname,
        /// reference and year; for example, Ann, Lee, S1 and 2024 give 'Ann - Lee (S1) - 2024'.
        /// Because the parts are joined with +, a NULL in any part makes the whole label NULL.
        /// </summary>
        public static DropDownList LoadDDLManageUserDetailStudent()
        {
            DropDownList DDL = new DropDownList();
            DDL.LoadController = "Account";
            DDL.LoadAction = "LoadDDLManageUserDetailStudent";
            DDL.DataValueField = "vStudentView_StudentID";
            DDL.DataTextField = "vStudentView_StudentFullName";
            DDL.SQLQuery = "SELECT ID AS DataValue, Forenames + ' - ' + Surname + ' (' + StudentRef + ')' + ' - ' + AcademicYearID AS DataText FROM Student";
            // Without a record ID every student is listed. With one, students already linked to
            // that user are excluded, so the same link cannot be picked twice.
            if (URLHelper.RecordID() != null)
            {
                DDL.SQLQuery += " WHERE ID NOT IN (SELECT StudentID FROM StudentUser WHERE UserID = @UserID)";
                DDL.SQLQueryParameters = new List<QueryParameter>();
                DDL.SQLQueryParameters.Add(new QueryParameter { Tag = "UserID", ReplaceValue = URLHelper.RecordID(), DataType = System.Data.SqlDbType.Int });
            }

            return DDL;
        }

        /// <summary>
        /// EngMat version of the student picker. Only the query and its filter are set here, with
        /// no load controller, action or field names.
        /// </summary>
        public static DropDownList LoadDDLManageUserDetailEngMatStudent()
        {
            DropDownList DDL = new DropDownList();
            DDL.SQLQuery = "SELECT ID AS DataValue, Forenames + ' - ' + Surname + ' (' + StudentRef + ')' + ' - ' + AcademicYearID AS DataText FROM EngMatStudent";
            if (URLHelper.RecordID() != null)
            {
                DDL.SQLQuery += " WHERE ID NOT IN (SELECT EngMatStudentID FROM EngMatStudentUser WHERE UserID = @UserID)";
                DDL.SQLQueryParameters = new List<QueryParameter>();
                DDL.SQLQueryParameters.Add(new QueryParameter { Tag = "UserID", ReplaceValue = URLHelper.RecordID(), DataType = System.Data.SqlDbType.Int });
            }

            return DDL;
        }
    }
}
