/*
 * Builds the model behind a teaching-group detail page. Initialise runs three steps in a fixed
 * order. LoadGroupDetail loads one summary row for the group and parses its CoreEngMat and
 * StaffGroupingAssociation text into the enum properties. SetPagePanel reads those properties to
 * build the side panel and its single add/remove action, and LoadTab turns the request's Tab and
 * SidePanelIcon into a tab that suits the subject. The static Tab and Create methods each build
 * one report view model filtered to the group code in the URL, and
 * ChangeStaffTeachingGroupAssociation inserts or deletes the staff member's own grouping row for
 * this group.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using SELDEVEX;



namespace OneGradeWeb
{
    public class GroupDetailViewModel
    {
        /// <summary>
        /// Holds the single summary row from LoadGroupDetail. Its TeachingGroupCode is null when
        /// the query matched nothing, and the enum properties are then left as they were.
        /// </summary>
        public vEnrolmentView GroupView { get; set; }
        /// <summary>
        /// Null means the request named no subject. LoadGroupDetail then queries both the Core and
        /// English/Maths sources, and replaces this value with the subject of the row it finds.
        /// </summary>
        public OneGradeEnum.CoreEngMat? CoreEngMat { get; set; }
        /// <summary>
        /// Not nullable, so if no row is found it keeps the enum's default value, and SetPagePanel
        /// compares that value like any other.
        /// </summary>
        public OneGradeEnum.StaffGroupingAssociation StaffGroupingAssociation { get; set; }

        public CacheUserDefinedFields CacheUserDefinedFields { get; set; }

        public PagePanel PagePanel { get; set; }
        public String Tab
        { get; set; }


        /// <summary>
        /// The order matters. LoadGroupDetail sets CoreEngMat and StaffGroupingAssociation, and
        /// SetPagePanel and LoadTab both read them, so either one run earlier would see only the
        /// request value or the default.
        /// </summary>
        public void Initialise()
        {
            this.CacheUserDefinedFields = new CacheUserDefinedFields();
            this.LoadGroupDetail();
            this.SetPagePanel();
            LoadTab();
        }

        /// <summary>
        /// For Core, English and Maths the rules apply in this order: SidePanelIcon "Report" picks
        /// the subject's report tab, "Edit" picks its in-year progress tab, and otherwise the
        /// requested Tab is kept only if it is in the subject's list. For example, with English and
        /// Tab=ReportingStudentMaths and no icon, the tab becomes InYearProgressDetailEnglish. When
        /// CoreEngMat is null, Tab stays exactly as requested.
        /// </summary>
        public void LoadTab()
        {
            this.Tab = URLHelper.GetRequestValue("Tab");
            String SidePanelIcon = URLHelper.GetRequestValue("SidePanelIcon");
            // These arrays list the tabs allowed for each subject. The lookups below use exact,
            // case-sensitive string equality, so a name that differs only in case is replaced by
            // the default tab.
            string[] InYearVAScreeenList = { "ReportingValueAddedGrouped", "InYearVsTargetGrade", "InYearVsFinalGrade","InYearProgressDetailCore" };
            string[] InYearEngScreeenList = { "ReportingStudentEnglish", "InYearProgressDetailEnglish" };
            string[] InYearMathScreeenList = { "ReportingStudentMaths", "InYearProgressDetailMaths" };
                       

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                if (SidePanelIcon == "Report")
                {
                    this.Tab = "ReportingValueAddedGrouped";
                }
                else if (SidePanelIcon == "Edit")
                {
                    this.Tab = "InYearProgressDetailCore";
                }
                else if (!(from a in InYearVAScreeenList where a == this.Tab select a).Any())
                {
                    this.Tab = "InYearProgressDetailCore";
                }
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English)
            {
                if (SidePanelIcon == "Report")
                {
                    this.Tab = "ReportingStudentEnglish";
                }
                else if (SidePanelIcon == "Edit")
                {
                    this.Tab = "InYearProgressDetailEnglish";
                }
                else if (!(from a in InYearEngScreeenList where a == this.Tab select a).Any())
                {
                    this.Tab = "InYearProgressDetailEnglish";
                }
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                if (SidePanelIcon == "Report")
                {
                    this.Tab = "ReportingStudentMaths";
                }
                else if (SidePanelIcon == "Edit")
                {
                    this.Tab = "InYearProgressDetailMaths";
                }
                else if (!(from a in InYearMathScreeenList where a == this.Tab select a).Any())
                {
                    this.Tab = "InYearProgressDetailMaths";
                }

            }
        }

        /// <summary>
        /// Reads CoreEngMat from the request when present and uses it to choose the SQL. It then
        /// binds the group code, the viewed academic year and the session StaffID, and loads one
        /// row.
        /// </summary>
        public void LoadGroupDetail()
        {

            DataHelper DH = new DataHelper();

            // Builds the Core summary. Enrolments for one group and year are grouped by code,
            // title, aim, GLH, size, cohort and association; COUNT(E.ID) gives the starters and
            // each SUM counts the rows with the listed CompletionID values.
            String CoreSQL = "SELECT ";
            CoreSQL += "     'Core' AS CoreEngMat, ";
            // The text values 'Imported', 'Manual' and 'None' must match the names of the
            // StaffGroupingAssociation enum, because they are parsed with Enum.Parse further down.
            // A StaffTeachingGroup match takes precedence over a StaffMyGrouping match.
            CoreSQL += "     CASE WHEN STG.ID IS NOT NULL THEN 'Imported' WHEN SMG.ID IS NOT NULL THEN 'Manual' ELSE 'None' END AS StaffGroupingAssociation, ";
            CoreSQL += "	    E.TeachingGroupCode, ";
            CoreSQL += "	    E.TeachingGroupTitle, ";
            CoreSQL += "	    E.LearningAimRef, ";
            CoreSQL += "	    LA.LearningAimRefTitle, ";
            CoreSQL += "	    E.OfqualGLH, ";
            CoreSQL += "	    E.OfqualSize, ";
            // COALESCE turns a missing cohort into the text 'None', so the column is never null
            // for the Core source.
            CoreSQL += "	    COALESCE(C.CohortName, 'None') AS CohortName, ";
            CoreSQL += "	    COUNT(E.ID) AS CountOfStarter, ";
            CoreSQL += "	    SUM(CASE WHEN E.CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, ";
            CoreSQL += "	    SUM(CASE WHEN E.CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, ";
            CoreSQL += "	    SUM(CASE WHEN E.CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, ";
            CoreSQL += "	    SUM(CASE WHEN E.CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer ";
            CoreSQL += "FROM vEnrolment E ";
            CoreSQL += "     LEFT JOIN LearningAim LA ON E.LearningAimRef = LA.LearningAimRef ";
            CoreSQL += "     LEFT JOIN QualificationLookup Q ON E.WholeQualID = Q.WholeQualID ";
            CoreSQL += "     LEFT JOIN CohortLookup C ON Q.CohortID = C.ID ";
            // The StaffID test sits in the join condition, not in WHERE. That way a group the
            // staff member has no link to still returns a row, with association 'None'.
            CoreSQL += "     LEFT JOIN StaffTeachingGroup STG ON E.TeachingGroupCode = STG.TeachingGroupCode AND E.AcademicYearID = STG.AcademicYearID AND STG.StaffID = @StaffID ";
            CoreSQL += "     LEFT JOIN StaffMyGrouping SMG ON E.TeachingGroupCode = SMG.GroupingCode AND E.AcademicYearID = SMG.AcademicYearID AND SMG.StaffID = @StaffID ";
            CoreSQL += "WHERE E.TeachingGroupCode = @TeachingGroupCode AND E.AcademicYearID = @AcademicYearCode ";
            // The CASE is repeated here because GROUP BY cannot use the select alias, so it must
            // stay identical to the expression in the select list.
            CoreSQL += "GROUP BY E.TeachingGroupCode, E.TeachingGroupTitle, E.LearningAimRef, LA.LearningAimRefTitle, E.OfqualGLH, E.OfqualSize, C.CohortName, CASE WHEN STG.ID IS NOT NULL THEN 'Imported' WHEN SMG.ID IS NOT NULL THEN 'Manual' ELSE 'None' END ";



            // This query returns the same number and order of columns as the Core query, so the
            // two can be joined with UNION. The English/Maths source has no GLH, size or cohort,
            // so NULL fills those three positions.
            String EngMatSQL = "SELECT ";
            // The subject is inferred from the aim title: any title containing "Math" becomes
            // 'Maths', and every other title becomes 'English'. The text is later parsed into the
            // CoreEngMat enum.
            EngMatSQL += "     CASE WHEN LA.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END AS CoreEngMat, ";
            EngMatSQL += "     CASE WHEN STG.ID IS NOT NULL THEN 'Imported' WHEN SMG.ID IS NOT NULL THEN 'Manual' ELSE 'None' END AS StaffGroupingAssociation,  ";
            EngMatSQL += "	    E.TeachingGroupCode, ";
            EngMatSQL += "	    E.TeachingGroupTitle, ";
            EngMatSQL += "	    E.LearningAimRef, ";
            EngMatSQL += "	    LA.LearningAimRefTitle, ";
            EngMatSQL += "	    NULL, ";
            EngMatSQL += "	    NULL, ";
            EngMatSQL += "	    NULL, ";
            EngMatSQL += "	    COUNT(E.ID) AS CountOfStarter, ";
            EngMatSQL += "	    SUM(CASE WHEN E.CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, ";
            EngMatSQL += "	    SUM(CASE WHEN E.CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, ";
            EngMatSQL += "	    SUM(CASE WHEN E.CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, ";
            EngMatSQL += "	    SUM(CASE WHEN E.CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer ";
            EngMatSQL += "FROM EngMatEnrolment E ";
            // This is an INNER JOIN, unlike the LEFT JOIN in the Core query, so English/Maths
            // enrolments whose aim is missing from LearningAim are not counted.
            EngMatSQL += "     INNER JOIN LearningAim LA ON E.LearningAimRef = LA.LearningAimRef ";
            EngMatSQL += "     LEFT JOIN EngMatStaffTeachingGroup STG ON E.TeachingGroupCode = STG.TeachingGroupCode AND E.AcademicYearID = STG.AcademicYearID AND STG.StaffID = @StaffID ";
            EngMatSQL += "     LEFT JOIN EngMatStaffMyGrouping SMG ON E.TeachingGroupCode = SMG.GroupingCode AND E.AcademicYearID = SMG.AcademicYearID  AND SMG.StaffID = @StaffID ";
            EngMatSQL += "WHERE E.TeachingGroupCode = @TeachingGroupCode AND E.AcademicYearID = @AcademicYearCode ";
            EngMatSQL += "GROUP BY E.TeachingGroupCode, E.TeachingGroupTitle, E.LearningAimRef, LA.LearningAimRefTitle, CASE WHEN STG.ID IS NOT NULL THEN 'Imported' WHEN SMG.ID IS NOT NULL THEN 'Manual' ELSE 'None' END ";
            
            // Enum.Parse throws ArgumentException when the text does not name a CoreEngMat member,
            // and it is case-sensitive in this overload.
            if (String.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")) == false)
            {
                  this.CoreEngMat = (OneGradeEnum.CoreEngMat)Enum.Parse(typeof(OneGradeEnum.CoreEngMat), URLHelper.GetRequestValue("CoreEngMat"));
            }
            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                DH.SQLQuery = CoreSQL;
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                DH.SQLQuery = EngMatSQL;
            }
            else if (CoreEngMat == null)
            {
                // With no subject given, both sources are queried. UNION drops identical rows, but
                // a group code present in both sources can still return one row from each.
                DH.SQLQuery = CoreSQL + " UNION " + EngMatSQL;
            }

            DH.AddParameter("TeachingGroupCode", URLHelper.RecordID(), SqlDbType.VarChar);
            // The parameter is named AcademicYearCode but is compared against the AcademicYearID
            // column in both queries.
            DH.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.Char);
            DH.AddParameter("StaffID", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), SqlDbType.Int);
            this.GroupView = DH.CreateRecord<vEnrolmentView>();
            // A null TeachingGroupCode is treated as "no row found". Only when a row exists are
            // both enums overwritten from the row's text columns.
            if (this.GroupView.TeachingGroupCode != null)
            {
                this.CoreEngMat = (OneGradeEnum.CoreEngMat)Enum.Parse(typeof(OneGradeEnum.CoreEngMat), this.GroupView.CoreEngMat);
                this.StaffGroupingAssociation = (OneGradeEnum.StaffGroupingAssociation)Enum.Parse(typeof(OneGradeEnum.StaffGroupingAssociation), this.GroupView.StaffGroupingAssociation);
            }

        }

        /// <summary>
        /// Reads CoreEngMat and StaffGroupingAssociation, so it must run after LoadGroupDetail.
        /// When a staff id is present, it replaces the action list of the panel returned by
        /// LoadPagePanel with exactly one action for this group.
        /// </summary>
        public void SetPagePanel()
        {
            this.PagePanel = new PagePanel();
            URLHelper.GetRequestValue("GroupSelectionTab");
               
            this.PagePanel = HomeViewModel.LoadPagePanel(this.CoreEngMat);

            // The session value is compared as a string. A StaffID of "0" leaves the actions from
            // LoadPagePanel untouched.
            if (SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID) != "0")
            {
                this.PagePanel.PanelPageActions = new List<PagePanelAction>();

                if (this.StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.Imported)
                {
                    // Imported groups get a label with no click script. Manual and None both call
                    // the same client script, and only the caption differs.
                    this.PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Imported so cannot Add/Remove Group", ID = "StaffGroupingAssociation" });
                }
                else if (this.StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.Manual)
                {
                    this.PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Remove From My Groups", ID = "StaffGroupingAssociation", OnClickJQuery = "ChangeStaffTeachingGroupAssociation();" });
                }
                else if (this.StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.None)
                {
                    this.PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Add Into My Groups", ID = "StaffGroupingAssociation", OnClickJQuery = "ChangeStaffTeachingGroupAssociation();" });
                }
            }
        }

        /// <summary>
        /// This and the other static builders below follow one pattern: set the filter column to
        /// TeachingGroupCode and the filter to the URL record id, then call Initialise last.
        /// </summary>
        public static ReportingValueAddedGroupedCtlViewModel TabReportingValueAddedGrouped()
        {
            ReportingValueAddedGroupedCtlViewModel ReportCtlValueAddedGroupedView = new ReportingValueAddedGroupedCtlViewModel();
            // The report is grouped and filtered on the same column, so it shows only the current
            // teaching group.
            ReportCtlValueAddedGroupedView.Grouping1 = "TeachingGroupCode";
            ReportCtlValueAddedGroupedView.Grouping1Name = "Teaching Group Code";
            ReportCtlValueAddedGroupedView.FilterColumn = "TeachingGroupCode";
            ReportCtlValueAddedGroupedView.Filter = URLHelper.RecordID();
            ReportCtlValueAddedGroupedView.Initialise();
            return ReportCtlValueAddedGroupedView;
        }

        public static ReportingInYearVsFinalGradeViewModel TabInYearVsFinalGrade()
        {
            ReportingInYearVsFinalGradeViewModel ReportingVaInYearVsFinalCapped = new ReportingInYearVsFinalGradeViewModel();
            ReportingVaInYearVsFinalCapped.FilterColumn = "TeachingGroupCode";
            ReportingVaInYearVsFinalCapped.FilterValue = URLHelper.RecordID();
            ReportingVaInYearVsFinalCapped.Initialise();
            return ReportingVaInYearVsFinalCapped;
        }


        public static ReportingInYearVsTargetGradeViewModel TabInYearVsTargetGrade()
        {
            ReportingInYearVsTargetGradeViewModel ReportingInYearVsTarget = new ReportingInYearVsTargetGradeViewModel();
            ReportingInYearVsTarget.FilterColumn = "TeachingGroupCode";
            ReportingInYearVsTarget.FilterValue = URLHelper.RecordID();
            ReportingInYearVsTarget.Initialise();
            return ReportingInYearVsTarget;
        }

        /// <summary>
        /// Unlike the tab builders, this takes a GradeType from the caller and sets it before
        /// Initialise, so one method serves several grade variants.
        /// </summary>
        public static ReportingEMStudentCtlViewModel CreateEMStudentReporting(OneGradeEnum.GradeType GradeType)
        {
            ReportingEMStudentCtlViewModel ReportingEMStudentCtlView = new ReportingEMStudentCtlViewModel();
            ReportingEMStudentCtlView.FilterColumn = "TeachingGroupCode";
            ReportingEMStudentCtlView.Filter = URLHelper.RecordID();
            ReportingEMStudentCtlView.GradeType = GradeType;
            ReportingEMStudentCtlView.Initialise();
            return ReportingEMStudentCtlView;

        } 

        /// <summary>
        /// Core works against StaffMyGrouping, and any other subject works against
        /// EngMatStaffMyGrouping. An association of Manual inserts a row when none exists, and
        /// every other value deletes. The message type is always success, and only the text varies.
        /// </summary>
        public static MessageViewer ChangeStaffTeachingGroupAssociation(OneGradeEnum.CoreEngMat CoreEngMat, OneGradeEnum.StaffGroupingAssociation StaffGroupingAssociation)
        {
            MessageViewer MessageViewer = new MessageViewer();
            MessageViewer.MessageType = MessageViewer.messageType.success;

            DataHelper DH = new DataHelper();
            DH.AddParameter("TeachingGroupCode", URLHelper.RecordID(), SqlDbType.VarChar);
            DH.AddParameter("AcademicYearID", URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            DH.AddParameter("StaffID", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), SqlDbType.Int);
            // The SELECT is set before branching, so the lookup via CreateRecord and the
            // DeleteRecords call both use the same filter and parameters on this DataHelper.
            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                DH.SQLQuery = "SELECT * FROM StaffMyGrouping WHERE GroupingCode = @TeachingGroupCode AND StaffID = @StaffID AND AcademicYearID = @AcademicYearID AND MyGrouping = 'TeachingGroupCode'";
            }
            else
            {
                DH.SQLQuery = "SELECT * FROM EngMatStaffMyGrouping WHERE GroupingCode = @TeachingGroupCode AND StaffID = @StaffID AND AcademicYearID = @AcademicYearID AND MyGrouping = 'TeachingGroupCode'";
            }

            if (StaffGroupingAssociation == OneGradeEnum.StaffGroupingAssociation.Manual)
            {          
                if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
                {
                    StaffMyGroupingView StaffMyGroupingView = DH.CreateRecord<StaffMyGroupingView>();
                    // An ID of 0 means no existing row was loaded. Only then are the fields filled
                    // and UpdateTable is called with "ID" as the key, so a repeated request does
                    // not add a second row.
                    if (StaffMyGroupingView.ID == 0)
                    {
                        StaffMyGroupingView.AcademicYearID = URLHelper.GetViewedAcademicYearCode();
                        // int.Parse throws FormatException if the session StaffID is not numeric.
                        StaffMyGroupingView.StaffID = int.Parse(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID));
                        StaffMyGroupingView.MyGrouping = "TeachingGroupCode";
                        StaffMyGroupingView.GroupingCode = URLHelper.RecordID();
                        DH.UpdateTable(StaffMyGroupingView, "ID");
                    }
                }
                else
                {
                    EngMatStaffMyGroupingView EngMatStaffMyGroupingView = DH.CreateRecord<EngMatStaffMyGroupingView>();
                    if (EngMatStaffMyGroupingView.ID == 0)
                    {
                        EngMatStaffMyGroupingView.AcademicYearID = URLHelper.GetViewedAcademicYearCode();
                        EngMatStaffMyGroupingView.StaffID = int.Parse(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID));
                        EngMatStaffMyGroupingView.MyGrouping = "TeachingGroupCode";
                        EngMatStaffMyGroupingView.GroupingCode = URLHelper.RecordID();
                        DH.UpdateTable(EngMatStaffMyGroupingView, "ID");
                    }
                }
                // This text is set whether a row was inserted or one already existed.
                MessageViewer.MessageText = "The Group has been added to your list of Groups";
            }
            else
            {
                if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
                {
                    // Removal reuses the DataHelper whose SQLQuery and parameters were set above,
                    // passing "ID" as the key column.
                    DH.DeleteRecords<StaffMyGroupingView>("ID");
                }
                else
                {
                    DH.DeleteRecords<EngMatStaffMyGroupingView>("ID");
                }
                MessageViewer.MessageText = "The Group has been removed from your list of Groups";
            }
           
            
            return MessageViewer;
        }

        /// <summary>
        /// Builds the English/Maths capped in-year report for this group using the same filter
        /// pattern.
        /// </summary>
        public static ReportingEMCappedInYearViewModel TabGroupCappedInYear()
        {
            ReportingEMCappedInYearViewModel ViewModel = new ReportingEMCappedInYearViewModel();
            ViewModel.FilterColumn = "TeachingGroupCode";
            ViewModel.FilterValue = URLHelper.RecordID();
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the English/Maths capped in-year-versus-final report for this group using the
        /// same filter pattern.
        /// </summary>
        public static ReportingEMCappedInYearVsFinalViewModel TabGroupCappedInYearVsFinal()
        {
            ReportingEMCappedInYearVsFinalViewModel ViewModel = new ReportingEMCappedInYearVsFinalViewModel();
            ViewModel.FilterColumn = "TeachingGroupCode";
            ViewModel.FilterValue = URLHelper.RecordID();
            ViewModel.Initialise();
            return ViewModel;
        }

    }
}
