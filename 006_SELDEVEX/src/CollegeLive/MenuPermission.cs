/*
 * Works out which menu entries the logged-in user may see and groups them into section-level
 * tests. The constructor checks the session first. With no user logged in, every flag keeps its
 * default of false, so every Main method also returns false. Otherwise each flag comes from a
 * cached permission lookup on a named page with Open or Edit rights, and three flags also need a
 * licence or feature check. The Main methods only OR flags that the constructor set, so they
 * reflect the session as it was when the instance was built.
 */
using System;
using System.Web;
using SELDEVEX;

namespace CollegeLive
{
    public class MenuPermission 
    {
        public Boolean AcademicYear { get; set; }
        public Boolean CollegeStructure { get; set; }
        public Boolean LearningAim { get; set; }
        public Boolean Course { get; set; }
        public Boolean Group { get; set; }
        public Boolean Student { get; set; }
        public Boolean VAMainDetail { get; set; }
        public Boolean ReportValueAddedGrouped { get; set; }
        public Boolean EMMainDetail { get; set; }
        public Boolean ReportEMStudent { get; set; }
        public Boolean ReportEMEnrolment { get; set; }
        public Boolean Dashboard { get; set; }
        public Boolean ManageUser { get; set; }
        public Boolean PermissionGroup { get; set; }
        public Boolean SystemSetting { get; set; }
        public Boolean Theme { get; set; }
        public Boolean AdminTools { get; set; }
        public Boolean ImpersonateAllUsers { get; set; }

        public MenuPermission()
        {
            if (SessionHelper.IsLoggedIn())
            {
                CacheUserPermission cacheUserPermission = new CacheUserPermission();

                // The page permission is tested first, and && short-circuits, so
                // CollegeStructureEnabled is only called for users who already hold that
                // permission.
                CollegeStructure = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "College Structure Selection") && OneGradeWeb.CollegeStructureHelper.CollegeStructureEnabled();
                LearningAim = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Learning Aim Selection");
                Course = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Course Selection");
                Group = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Group Selection");
                Student = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Student Selection");
                // Academic Year needs Edit rather than Open rights on its page, as do the Manage
                // Users, Permission Group, System Settings and Themes checks below.
                AcademicYear = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Academic Year");
                // VA and EM detail test the same In Year Progress Edit permission and differ only
                // in the licence type. A user with that permission sees each entry only where its
                // own licence is valid.
                VAMainDetail = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress") && LicenceKey.IsValid(LicenceKey.LicenceType.VA);
                ReportValueAddedGrouped = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Reporting Estimated vs Actual Grouped");
                EMMainDetail = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress") && LicenceKey.IsValid(LicenceKey.LicenceType.EM);
                ReportEMStudent = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Reporting English Maths Student");
                ReportEMEnrolment = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Reporting English Maths Enrolment");
                Dashboard = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Reporting Home");
                ManageUser = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Manage Users");
                PermissionGroup = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Permission Group");
                SystemSetting = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "System Settings");
                Theme = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Themes");
                AdminTools = cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools");

                // This flag comes from the session's permission group type rather than from a page
                // permission, and it is true only for the Staff group type.
                ImpersonateAllUsers = (SessionHelper.GetPermissionGroupType() == Permission.PermissionGroupType.Staff);
            }
        }

        public Boolean MainSearch()
        {
            // Any one of the five selection pages is enough, e.g. a user allowed only Course
            // Selection still gets the search section.
            return CollegeStructure || LearningAim || Course || Group || Student;
        }

        public Boolean MainValueAdded()
        {
            // Either the licensed VA detail page or the grouped estimated-versus-actual report
            // shows the value-added section.
            return VAMainDetail || ReportValueAddedGrouped;
        }

        public Boolean MainEM()
        {
            // The licensed EM detail page or either English and Maths report shows this section.
            return EMMainDetail || ReportEMStudent || ReportEMEnrolment;
        }

        public Boolean MainDashboard()
        {
            return Dashboard;
        }

        public Boolean MainSystem()
        {
            // AdminTools is an Open permission, while the other five are Edit permissions. Any one
            // of the six shows the system section.
            return AcademicYear || ManageUser || PermissionGroup || SystemSetting || Theme || AdminTools;
        }
    }
}
