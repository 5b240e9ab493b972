/*
 * Builds the user list page. Initialise reads every permission group type as a tab, makes the
 * first one current and builds the user grid for it. CreateGridUser varies the extra column and
 * the load query for Staff, Student or Parent, and carries the type as a string in
 * HiddenVariables, which the save handlers parse back. On save, PreSave encrypts any new password
 * and forces the type. PostSave then finds the user's ID by name, creates the linked Staff,
 * student or EngMat student rows, and adds a first permission-group membership.
 */
using System.Collections.Generic;
using System.Linq;

namespace SELDEVEX
{
    public class UserViewModel
    {
        public Grid GridUser { get; set; }
        public PagePanel PagePanel { get; set; }
        public List<PermissionGroupTypeView> TabPermissionGroupType { get; set; }
        /// <summary>
        /// Overwritten by CreateTabs during Initialise with the first tab's type, so any earlier
        /// value is lost.
        /// </summary>
        public Permission.PermissionGroupType PermissionGroupType { get; set; }

        public UserViewModel()
        {
            PagePanel = new PagePanel();
        }

        public void Initialise()
        {
            // Order matters: CreateTabs sets PermissionGroupType, which CreateGridUser reads on
            // the next line.
            CreatePagePanel();
            CreateTabs();
            GridUser = CreateGridUser(PermissionGroupType);
        }

        /// <summary>
        /// Builds the user grid for one permission group type. The type adds one identifying
        /// column: staff code, student reference or student name. For any type other than Staff,
        /// Student or Parent, only the shared columns appear and SQLQueryLoad stays unset.
        /// </summary>
        public static Grid CreateGridUser(Permission.PermissionGroupType PermissionGroupType)
        {
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn { ColumnID = "UserName", ColumnName = "User Name", Tooltip = "This is the name which the user logs into the system with", Width = 2 });

            if (PermissionGroupType == Permission.PermissionGroupType.Staff)
            {
                Columns.Add(new GridColumn { ColumnID = "StaffCode", ColumnName = "Staff Code", Width = 2 });
            }
            else if (PermissionGroupType == Permission.PermissionGroupType.Student)
            {
                Columns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 2 });
            }
            else if (PermissionGroupType == Permission.PermissionGroupType.Parent)
            {
                Columns.Add(new GridColumn { ColumnID = "StudentFullName", ColumnName = "Students", Width = 2 });
            }

            // Hide Title if Parent
            if (PermissionGroupType == Permission.PermissionGroupType.Staff || PermissionGroupType == Permission.PermissionGroupType.Student)
            {
                Columns.Add(new GridColumn { ColumnID = "Title", ColumnName = "Title", Tooltip = "The title of the user", Width = 1 });
            }
            else
            {
                Columns.Add(new GridColumn { ColumnID = "Title", ColumnName = "Title", Tooltip = "The title of the user", Width = 0 });
            }

            Columns.Add(new GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Tooltip = "The forenames of the user", Width = 2 });
            Columns.Add(new GridColumn { ColumnID = "Surname", ColumnName = "Surname", Tooltip = "The surname of the user", Width = 1 });
            Columns.Add(new GridColumn { ColumnID = "EmailAddress", ColumnName = "Email Address", Tooltip = "The email address of the user", Width = 2 });
            
            // only relevant to the parents
            if (PermissionGroupType == Permission.PermissionGroupType.Parent)
            {
                Columns.Add(new GridColumn { ColumnID = "PasswordEmailDate", ColumnName = "Password Last Emailed", Width = 1 });
            }

            Columns.Add(new GridColumn { ColumnID = "Enabled", ColumnName = "Enabled", Tooltip = "A flag to say whether the user can login to the system", Width = 1 });
            Columns.Add(new GridColumn { ColumnID = "CountOfLogins", ColumnName = "Number of Logins", Tooltip = "The number of times the user has logged in", Width = 1 });
            Columns.Add(new GridColumn { ColumnID = "LastLogin", ColumnName = "Last Login", Tooltip = "The last time the user has logged in", Width = 1, Format = "{0:dd/MM/yyyy}" });
            // These hidden columns carry fields the add popup and save handlers use:
            // NewPasswordAdd feeds PreSave, and IsStaff, StudentID, EngMatStudentID,
            // PermissionGroupID and MobileTelephone feed PostSave.
            Columns.Add(new GridColumn { ColumnID = "NewPasswordAdd", ColumnName = "NewPasswordAdd", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "ConfirmPasswordAdd", ColumnName = "ConfirmPasswordAdd", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "IsStaff", ColumnName = "IsStaff", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "StudentID", ColumnName = "StudentID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "EngMatStudentID", ColumnName = "EngMatStudentID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "PermissionGroupTypeID", ColumnName = "PermissionGroupTypeID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "PermissionGroupID", ColumnName = "PermissionGroupTypeID", Width = 0 });
            Columns.Add(new GridColumn { ColumnID = "MobileTelephone", ColumnName = "MobileTelephone", Width = 0 });

            List<GridButton> Buttons = new List<GridButton>();
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            // Besides deleting, each row links to the user detail page, which is also where new
            // users are sent after adding.
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Link, CommandName = "Link", URL = "Account/ManageUserDetail", ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to see more details of user" });

            Grid InitGrid = new Grid
            {
                HasAddNewButton = true,
                AddNewPopUpFile = "~/Views/Account/ManageUserGridDetail.cshtml",
                AddNewDetailsURL = "Account/ManageUserDetail",
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                HasScrollHeader = true,
                IsEditable = true,
                GridButtonWidth = "1",
                Title = PermissionGroupType.ToString() + " Users",
                ID = "GridUser",
                DataListName = "vUserView",
                PrimaryKeyColumn = "UserID",
                MethodController = "Account",
                MethodLoad = "GridUser",
                HiddenVariables = ((int)PermissionGroupType).ToString()
            };
            // Each type has its own load query that supplies the extra column above. IsStaff is 1
            // on every Staff row and 0 otherwise. Student and Parent take the MAX per user, so a
            // user linked to several students appears once; for example, a parent of Ann Lee and
            // Tom Lee shows 'Tom Lee'.
            if (PermissionGroupType == Permission.PermissionGroupType.Staff)
            {
                InitGrid.SQLQueryLoad = "SELECT US.*, CAST(1 AS Bit) AS IsStaff, S.StaffCode FROM vUserStats US LEFT JOIN Staff S ON US.UserID = S.UserID WHERE US.PermissionGroupTypeID = @PermissionGroupTypeID ORDER BY US.UserName";
            }
            else if (PermissionGroupType == Permission.PermissionGroupType.Student)
            {
                InitGrid.SQLQueryLoad = "SELECT U.*, CAST(0 AS Bit) AS IsStaff, SU.StudentRef FROM vUserStats U LEFT JOIN (SELECT UserID, MAX(StudentRef) AS StudentRef FROM vStudentUser GROUP BY UserID) SU ON U.UserID = SU.UserID WHERE U.PermissionGroupTypeID = @PermissionGroupTypeID ORDER BY U.UserName";
            }
            else if (PermissionGroupType == Permission.PermissionGroupType.Parent)
            {
                InitGrid.SQLQueryLoad = "SELECT U.*, CAST(0 AS Bit) AS IsStaff, SU.StudentFullName FROM vUserStats U LEFT JOIN (SELECT UserID, MAX(StudentFullName) AS StudentFullName FROM vStudentUser GROUP BY UserID) SU ON U.UserID = SU.UserID WHERE U.PermissionGroupTypeID = @PermissionGroupTypeID ORDER BY U.UserName";
            }
            // HiddenVariables holds the type's integer as a string, and it is bound as an Int for
            // @PermissionGroupTypeID.
            InitGrid.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "PermissionGroupTypeID", ReplaceValue = InitGrid.HiddenVariables, DataType = System.Data.SqlDbType.Int } };

            // Saves go through every column of User, so the hidden columns above only matter to
            // the handlers.
            InitGrid.SQLQuerySave = "SELECT * FROM [User]";

            InitGrid.GridColumns = Columns;
            InitGrid.GridButtons = Buttons;

            // PreSave adjusts the row before it is written, PostSave adds the related rows
            // afterwards, and RowCreating runs as each row is built.
            InitGrid.PreSave += GridUser_PreSave;
            InitGrid.PostSave += GridUser_PostSave;
            InitGrid.RowCreating += GridUser_RowCreating;

            InitGrid.InitialiseGrid<vUserView>();

            return InitGrid;
        }

        /// <summary>
        /// Hides the Delete buttons on the row for user name 'admin' and shows them on every other
        /// row. The buttons live in the grid's shared GridButtons list, so each row must set
        /// visibility both ways. Otherwise the rows that follow 'admin' would stay hidden.
        /// </summary>
        private static void GridUser_RowCreating(ref Grid grid, ref baseView Row)
        {
            vUserView vUserView = (vUserView)Row;

            if (vUserView.UserName == "admin")
            {
                var DeleteButtons = from a in grid.GridButtons where a.ButtonType == GridButton.buttonType.Delete select a;

                foreach (GridButton Button in DeleteButtons)
                {
                    Button.IsVisible = false;
                }
            }
            else
            {
                var DeleteButtons = from a in grid.GridButtons where a.ButtonType == GridButton.buttonType.Delete select a;

                foreach (GridButton Button in DeleteButtons)
                {
                    Button.IsVisible = true;
                }                  
            }
        }

        /// <summary>
        /// Encrypts NewPasswordAdd into Password only when it is non-empty, so saving without a new
        /// password leaves the row's Password as it was. It then sets PermissionGroupTypeID from
        /// HiddenVariables, so a saved user always belongs to the grid's type.
        /// </summary>
        private static void GridUser_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            vUserView vUserView = (vUserView)row;

            if (!string.IsNullOrEmpty(vUserView.NewPasswordAdd))
            {
                vUserView.Password = Security.EncrytPassword(vUserView.NewPasswordAdd);
            }

            vUserView.PermissionGroupTypeID = int.Parse(grid.HiddenVariables);
        }

        /// <summary>
        /// Runs after a row is saved and creates the records that depend on the user. Staff-type
        /// users get a Staff row through EditStaff. Other types get student or EngMat student
        /// links, each only when its licence is valid and an ID was chosen. Any type gets a
        /// permission-group membership when a group was chosen.
        /// </summary>
        private static void GridUser_PostSave(ref Grid grid, baseView row)
        {
            // Get PermissionGroupType from HiddenVariables
            Permission.PermissionGroupType PermissionGroupType = Permission.GetPermissionGroupType(int.Parse(grid.HiddenVariables));

            vUserView vUserView = (vUserView)row;

            // Create the Staff/Student User               
            DataHelper Database = new DataHelper();
            // Finds the saved user's ID by user name; if several users share the name, MAX takes
            // the highest ID.
            Database.SQLQuery = "SELECT MAX(UserID) FROM [User] WHERE UserName = @UserName";
            Database.AddParameter("@UserName", vUserView.UserName, System.Data.SqlDbType.VarChar);
            int UserID = int.Parse(Database.ExecuteScalar());

            if (PermissionGroupType == Permission.PermissionGroupType.Staff)
            {
                vUserView.UserID = UserID;
                UserView UserView = new UserView();
                UserView.UserID = vUserView.UserID;
                UserView.UserName = vUserView.UserName;
                UserView.Title = vUserView.Title;
                UserView.Forenames = vUserView.Forenames;
                UserView.Surname = vUserView.Surname;
                UserView.EmailAddress = vUserView.EmailAddress;
                UserView.MobileTelephone = vUserView.MobileTelephone;
                
                // This only sets StaffCode on the grid row. EditStaff takes StaffCode from
                // UserView.UserName whenever it creates a Staff row.
                if (vUserView.IsStaff)
                {
                    vUserView.StaffCode = vUserView.UserName;
                }

                // With IsStaff clear and no matching Staff row, EditStaff changes nothing.
                UserDetailViewModel.EditStaff(UserView, vUserView.IsStaff);
            }
            else
            {
                // Create Student User
                if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
                {
                    if (vUserView.StudentID != null)
                    {
                        // WHERE 1 = 0 returns no rows, so CreateRecord gives an empty record with
                        // the table's shape. UpdateTable then writes it keyed on StudentUserID as
                        // a new link.
                        Database.SQLQuery = "SELECT * FROM StudentUser WHERE 1 = 0";
                        PlanningLive.vStudentUserView vStudentUserView = new PlanningLive.vStudentUserView();
                        vStudentUserView = Database.CreateRecord<PlanningLive.vStudentUserView>();
                        vStudentUserView.UserID = vUserView.UserID;
                        vStudentUserView.StudentID = (int)vUserView.StudentID;
                        Database.UpdateTable(vStudentUserView, "StudentUserID");
                    }
                }

                // Create EngMat Student User
                if (LicenceKey.IsValid(LicenceKey.LicenceType.EM))
                {
                    if (vUserView.EngMatStudentID != null)
                    {
                        // Same empty-record pattern as the student link, this time for
                        // EngMatStudentUser.
                        Database.SQLQuery = "SELECT * FROM EngMatStudentUser WHERE 1 = 0";
                        OneGradeWeb.EngMatStudentUserView vEngMatStudentUserView = new OneGradeWeb.EngMatStudentUserView();
                        vEngMatStudentUserView = Database.CreateRecord<OneGradeWeb.EngMatStudentUserView>();
                        vEngMatStudentUserView.UserID = vUserView.UserID;
                        vEngMatStudentUserView.EngMatStudentID = (int)vUserView.EngMatStudentID;
                        Database.UpdateTable(vEngMatStudentUserView, "EngMatStudentUserID");
                    }
                }
            }

            // Create the Default PermissionGroup
            if (vUserView.PermissionGroupID != null)
            {
                // The membership row uses the UserID found by the name lookup above, not the ID
                // held on the grid row.
                Database.SQLQuery = "SELECT * FROM PermissionGroupUser WHERE 1=0";
                vPermissionGroupUser vPermissionGroupUser = new vPermissionGroupUser();
                vPermissionGroupUser.PermissionGroupID = (int)vUserView.PermissionGroupID;
                vPermissionGroupUser.UserID = UserID;
                Database.UpdateTable(vPermissionGroupUser, "PermissionGroupUserID");
            }
        }

        /// <summary>
        /// Loads every permission group type ordered by ID for the tabs, and makes the first one
        /// the current type. First() throws InvalidOperationException if the table is empty.
        /// </summary>
        private void CreateTabs()
        {
            DataHelper Database = new DataHelper();
            Database.SQLQuery = "SELECT * FROM PermissionGroupType ORDER BY PermissionGroupTypeID";
            TabPermissionGroupType = Database.CreateList<PermissionGroupTypeView>();

            PermissionGroupType = TabPermissionGroupType.First().GetPermissionGroupType();
        }

        /// <summary>
        /// Replaces the panel made in the constructor with a new, empty one.
        /// </summary>
        private void CreatePagePanel()
        {
            PagePanel = new PagePanel();
        }
    }
}
