/*
 * Builds the college structure detail page. It reads the record ID, tab and subject choice from
 * the request, checks whether the signed-in staff member has saved this structure to their own
 * list, and decides which tabs and page actions to show. Initialise runs its four steps in an
 * order they depend on. The association lookup feeds the page panel's add/remove action.
 * SetVisibility parses CoreEngMat from the URL before SetPagePanel may default it from the
 * licences. LoadTab then picks the tab from that final CoreEngMat. The static methods serve the
 * grouped value-added tab and the add/remove toggle, both keyed on the URL record ID and the
 * viewed academic year.
 */
using System.Linq;
using OneGradeEnum;
using SELDEVEX;

namespace OneGradeWeb
{
    public class CollegeStructureDetailViewModel
    {
        /// <summary>
        /// Manual when a StaffMyGrouping row links this staff member to this structure for the
        /// viewed year, otherwise None; it decides the wording of the page action built in
        /// SetPagePanel.
        /// </summary>
        public StaffGroupingAssociation StaffGroupingAssociation { get; set; }
        public string CollegeStructureLabel { get; set; }
        public string CollegeStructureName { get; set; }
        public PagePanel PagePanel { get; set; }
        public string Tab { get; set; }
        /// <summary>
        /// Stays null when the URL gives no subject and SetPagePanel finds neither the VA nor the
        /// EM licence valid.
        /// </summary>
        public CoreEngMat? CoreEngMat { get; set; }
        public bool ShowTabCore { get; set; }
        public bool ShowTabEM { get; set; }

        public void Initialise()
        {
            this.LoadCollegeStructureDetail();
            // Runs before SetPagePanel, so the Show flags are computed while CoreEngMat can still
            // be null; with both licences and no subject in the URL, both the Core and the EM tabs
            // are shown.
            this.SetVisibility();
            this.SetPagePanel();
            this.LoadTab();
        }

        /// <summary>
        /// Starts from the Tab request value, which SidePanelIcon overrides: Report jumps to the
        /// subject's reporting tab and Edit to its in-year progress tab. The same six-name list is
        /// checked for every subject, so any of those names is kept as given, and anything else
        /// falls back to the subject's in-year progress tab.
        /// </summary>
        public void LoadTab()
        {
            Tab = URLHelper.GetRequestValue("Tab");
            string sidePanelIcon = URLHelper.GetRequestValue("SidePanelIcon");
            string[] tabsReportingAll = { "ReportingValueAddedGrouped", "InYearProgressDetailCore", "ReportingStudentEnglish", "InYearProgressDetailEnglish", "ReportingStudentMaths", "InYearProgressDetailMaths" };

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                if (sidePanelIcon == "Report")
                {
                    Tab = "ReportingValueAddedGrouped";
                }
                else if (sidePanelIcon == "Edit")
                {
                    Tab = "InYearProgressDetailCore";
                }
                else if (!tabsReportingAll.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailCore"; //Restore to default tab if a fudged Tab is in url
                }

            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English)
            {
                if(sidePanelIcon == "Report")
                {
                    Tab = "ReportingStudentEnglish";
                }
                else if (sidePanelIcon == "Edit")
                {
                    Tab = "InYearProgressDetailEnglish";
                }else if (!tabsReportingAll.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailEnglish"; //Restore to default tab if a fudged Tab is in url
                }
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                if (sidePanelIcon == "Report")
                {
                    Tab = "ReportingStudentMaths";
                }
                else if (sidePanelIcon == "Edit")
                {
                    Tab = "InYearProgressDetailMaths";
                }
                else if (!tabsReportingAll.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailMaths"; //Restore to default tab if a fudged Tab is in url
                }
            }else if (CoreEngMat == null)
            {
                if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
                {
                    Tab = "InYearProgressDetailCore";
                }
                else
                {
                    Tab = "InYearProgressDetailEnglish";
                }
            }
        }

        /// <summary>
        /// Counts the StaffMyGrouping rows for the URL record, the viewed year and the session
        /// staff ID. The scalar is compared as the string "0", so any other count, including more
        /// than one, gives Manual.
        /// </summary>
        public void LoadCollegeStructureDetail()
        {
            this.CollegeStructureLabel = CollegeStructureHelper.CollegeStructureLabel();
            this.CollegeStructureName = URLHelper.RecordID();

            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT COUNT(*) FROM StaffMyGrouping WHERE MyGrouping = 'CollegeStructure' AND AcademicYearID = @AcademicYearID AND GroupingCode = @CollegeStructureName AND StaffID = @StaffID";
            dataHelper.AddParameter("AcademicYearID", URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.Char);
            dataHelper.AddParameter("CollegeStructureName", CollegeStructureName, System.Data.SqlDbType.VarChar);
            dataHelper.AddParameter("StaffID", SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID), System.Data.SqlDbType.Int);
            this.StaffGroupingAssociation = dataHelper.ExecuteScalar() == "0" ? StaffGroupingAssociation.None : StaffGroupingAssociation.Manual;
        }

        public void SetPagePanel()
        {
            // Replaced below by the panel from HomeViewModel.LoadPagePanel, once CoreEngMat is
            // final.
            this.PagePanel = new PagePanel();
            string CollegeStructureSelectionTab = URLHelper.GetRequestValue("CollegeStructureSelectionTab");

            // VA takes precedence, so with both licences and no subject in the URL the page opens
            // on Core.
            if (!CoreEngMat.HasValue)
            {
                if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
                {
                    CoreEngMat = OneGradeEnum.CoreEngMat.Core;
                }
                else if (LicenceKey.IsValid(LicenceKey.LicenceType.EM))
                {
                    CoreEngMat = OneGradeEnum.CoreEngMat.English;
                }
            }
            this.PagePanel = HomeViewModel.LoadPagePanel(CoreEngMat);

            // A session StaffID of "0" gets no action list. Otherwise, any actions from
            // LoadPagePanel are replaced by a single toggle whose wording follows the association
            // found in LoadCollegeStructureDetail.
            if (SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID) != "0")
            {
                this.PagePanel.PanelPageActions = new System.Collections.Generic.List<PagePanelAction>();
                if (this.StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.Manual)
                {
                    // Both the add and the remove options share one element ID and the same
                    // client-side handler; only the label differs.
                    this.PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Remove From My " + this.CollegeStructureLabel, ID = "ActionStaffGroupingAssociation", OnClickJQuery = "ChangeStaffCollegeStructureAssociation();" });
                }
                else if (this.StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.None)
                {
                    this.PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Add Into My " + this.CollegeStructureLabel, ID = "ActionStaffGroupingAssociation", OnClickJQuery = "ChangeStaffCollegeStructureAssociation();" });
                }
            }
        }

        public void SetVisibility()
        {
            //By default we hide the whole CollegeStructure Detail section if none of the licences are enabled
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
            {
                // Enum.Parse throws on a name that is not a CoreEngMat member, so a bad CoreEngMat
                // value in the URL makes the page fail rather than fall back.
                this.CoreEngMat = (CoreEngMat)System.Enum.Parse(typeof(OneGradeEnum.CoreEngMat), URLHelper.GetRequestValue("CoreEngMat"));
            }

            // Each flag needs its own licence and a matching or absent subject; English and Maths
            // both show the EM tab.
            this.ShowTabCore = LicenceKey.IsValid(LicenceKey.LicenceType.VA) && (CoreEngMat == null || CoreEngMat == OneGradeEnum.CoreEngMat.Core);
            this.ShowTabEM = LicenceKey.IsValid(LicenceKey.LicenceType.EM) && (CoreEngMat == null || CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths);
        }

        /// <summary>
        /// Sets the college structure column as both the only grouping and the filter column, with
        /// the URL record ID as the filter value, so the grouped grid covers just this structure.
        /// </summary>
        public static ReportingValueAddedGroupedCtlViewModel TabReportingValueAddedGrouped()
        {
            ReportingValueAddedGroupedCtlViewModel vm = new ReportingValueAddedGroupedCtlViewModel();
            vm.Grouping1 = CollegeStructureHelper.CollegeStructureColumnName();
            vm.Grouping1Name = CollegeStructureHelper.CollegeStructureLabel();
            vm.FilterColumn = CollegeStructureHelper.CollegeStructureColumnName();
            vm.Filter = URLHelper.RecordID();
            vm.Initialise();
            return vm;
        }

        /// <summary>
        /// Adds or removes the StaffMyGrouping row for the URL record, viewed year and session
        /// staff. The query and its parameters are set first, before either branch reads from
        /// dataHelper.
        /// </summary>
        public static SELDEVEX.MessageViewer ChangeStaffCollegeStructureAssociation(OneGradeEnum.StaffGroupingAssociation StaffGroupingAssociation)
        {
            SELDEVEX.MessageViewer message = new SELDEVEX.MessageViewer();
            message.MessageType = SELDEVEX.MessageViewer.messageType.success;
            SELDEVEX.DataHelper dataHelper = new SELDEVEX.DataHelper();
            dataHelper.AddParameter("CollegeStructureCode", SELDEVEX.URLHelper.RecordID(), System.Data.SqlDbType.VarChar);
            dataHelper.AddParameter("AcademicYearID", SELDEVEX.URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.VarChar);
            dataHelper.AddParameter("StaffID", SELDEVEX.SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID), System.Data.SqlDbType.Int);
            dataHelper.SQLQuery = "SELECT * FROM StaffMyGrouping WHERE GroupingCode = @CollegeStructureCode AND StaffID = @StaffID AND AcademicYearID = @AcademicYearID AND MyGrouping = 'CollegeStructure'";

            if (StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.Manual)
            {
                StaffMyGroupingView staffMyGroupingView = dataHelper.CreateRecord<StaffMyGroupingView>();
                // An ID of 0 is treated as no existing row. Only then is the record filled and
                // written with ID as the key, so adding twice creates no second row; the success
                // text is returned in both cases.
                if (staffMyGroupingView.ID == 0)
                {
                    staffMyGroupingView.AcademicYearID = SELDEVEX.URLHelper.GetViewedAcademicYearCode();
                    staffMyGroupingView.StaffID = int.Parse(SELDEVEX.SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID));
                    staffMyGroupingView.MyGrouping = "CollegeStructure";
                    staffMyGroupingView.GroupingCode = SELDEVEX.URLHelper.RecordID();
                    dataHelper.UpdateTable(staffMyGroupingView, "ID");
                }
                message.MessageText = "The " + CollegeStructureHelper.CollegeStructureLabel() + " has been added to your list of " + CollegeStructureHelper.CollegeStructureLabel();
            }
            else
            {
                // Every value other than Manual, None included, takes this branch. The message
                // type stays success whatever the delete does.
                dataHelper.DeleteRecords<StaffMyGroupingView>("ID");
                message.MessageText = "The " + CollegeStructureHelper.CollegeStructureLabel() + " has been removed from your list of " + CollegeStructureHelper.CollegeStructureLabel();
            }
            return message;
        }
    }
}
