/*
 * Backs the learning aim detail page. It loads one learning aim with its enrolment counts, picks
 * the page panel and the active tab from the request, and builds the record selector and the
 * reporting tab view models. Initialise runs LoadLearningAimDetail first because it sets
 * CoreEngMat, which LoadPagePanel and LoadTab both depend on. The static tab builders each resolve
 * the record ID in the URL to a LearningAimRef and pass it as the filter of a reporting view model
 * before initialising it; ID -1 resolves to the ZPROG pseudo aim.
 */
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using static OneGradeWeb.SearchController;

namespace OneGradeWeb
{
    /// <summary>
    /// Per-request state: the loaded aim, its English, Maths or Core type, the page panel, and the
    /// name of the tab to show.
    /// </summary>
    public class LearningAimDetailViewModel
    {
        public LearningAimView LearningAimView { get; set; }
        /// <summary>
        /// Set from the CoreEngMat request value in LoadLearningAimDetail, not from the CoreEngMat
        /// column the query returns.
        /// </summary>
        public OneGradeEnum.CoreEngMat CoreEngMat { get; set; }
        public PagePanel PagePanel { get; set; }
        public string Tab { get; set; }

        /// <summary>
        /// The order matters: the detail load sets CoreEngMat before the panel and tab logic read
        /// it.
        /// </summary>
        public void Initialise()
        {
            LoadLearningAimDetail();
            LoadPagePanel();
        }

        public void LoadPagePanel()
        {
            PagePanel = new PagePanel();
            var LearningAimSelectionTab = SELDEVEX.URLHelper.GetRequestValue("LearningAimSelectionTab");
            // The panel comes from HomeViewModel.LoadPagePanel for the current type and replaces
            // the one created just above.
            PagePanel = HomeViewModel.LoadPagePanel(CoreEngMat);


            // Tab selection runs last, after the panel is in place.
            LoadTab();
        }

        /// <summary>
        /// Picks the tab in three steps. A Report side panel icon forces the type's reporting tab,
        /// and an Edit icon forces its progress detail tab. Otherwise the requested Tab is kept
        /// only if it appears in the type's list, else progress detail is used. For example, a Core
        /// aim with no icon and Tab InYearVsFinalGrade keeps it, while Tab ReportingStudentEnglish
        /// becomes InYearProgressDetailCore.
        /// </summary>
        public void LoadTab()
        {
            Tab = SELDEVEX.URLHelper.GetRequestValue("Tab");
            String SidePanelIcon = SELDEVEX.URLHelper.GetRequestValue("SidePanelIcon");

            // The tabs a Core aim may show when requested directly; English and Maths have their
            // own lists below.
            String[] ReportingTabs =  {
                                        "ReportingValueAddedGrouped",
                                        "InYearVsTargetGrade",
                                        "InYearVsFinalGrade",
                                        "InYearProgressDetailCore",
                                        "LearningAimDetail"
                                    };

            String[] EnglishTabs =  {
                                        "ReportingStudentEnglish",
                                        "InYearProgressDetailEnglish",
                                    };

            String[] MathsTabs =  {
                                        "ReportingStudentMaths",
                                        "InYearProgressDetailMaths"
                                    };

            // Any CoreEngMat value other than these three cases leaves Tab exactly as requested.
            switch (CoreEngMat)
            {
                case OneGradeEnum.CoreEngMat.Core:
                    {
                        if (SidePanelIcon == "Report")
                        {
                            Tab = "ReportingValueAddedGrouped";
                            return;
                        }
                        else if (SidePanelIcon == "Edit")
                        {
                            Tab = "InYearProgressDetailCore";
                            return;
                        }
                        else if (!ReportingTabs.Where(a => a == Tab).Any())
                        {
                            Tab = "InYearProgressDetailCore";
                            return;
                        }
                        break;
                    }
                case OneGradeEnum.CoreEngMat.English:
                    {
                        if (SidePanelIcon == "Report")
                        {
                            Tab = "ReportingStudentEnglish";
                            return;
                        }
                        else if (SidePanelIcon == "Edit")
                        {
                            Tab = "InYearProgressDetailEnglish";
                            return;
                        }
                        else if (!EnglishTabs.Where(a => a == Tab).Any())
                        {
                            Tab = "InYearProgressDetailEnglish";
                            return;
                        }

                        break;
                    }
                case OneGradeEnum.CoreEngMat.Maths:
                    {
                        if (SidePanelIcon == "Report")
                        {
                            Tab = "ReportingStudentMaths";
                            return;
                        }
                        else if (SidePanelIcon == "Edit")
                        {
                            Tab = "InYearProgressDetailMaths";
                            return;
                        }
                        else if (!MathsTabs.Where(a => a == Tab).Any())
                        {
                            Tab = "InYearProgressDetailMaths";
                            return;
                        }
                        break;
                    }
            }

        }

        /// <summary>
        /// Reads the aim named by the URL record ID, with counts for the viewed academic year, into
        /// LearningAimView, then reads the type from the request.
        /// </summary>
        public void LoadLearningAimDetail()
        {
            DataHelper DataHelper = new DataHelper();
            // A ZPROG row with ID -1 is appended to LearningAim so that ID -1 still returns a
            // record. Counts are grouped per aim from Enrolment and from EngMatEnrolment:
            // CompletionID 1 is a continuer, 2 is complete, 3 or 6 is withdrawn, and 4 is a
            // transfer, while starters count every row. When an English or Maths aggregate exists
            // it wins for both the counts and the type, which is Maths if the title contains Math
            // and English otherwise. An aim with only Enrolment rows is Core, and one with neither
            // gets a null type.
            DataHelper.SQLQuery = "SELECT CASE WHEN EM.LearningAimRef IS NOT NULL THEN CASE WHEN LA.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END WHEN E.LearningAimRef IS NOT NULL THEN 'Core' END AS CoreEngMat, CASE WHEN EM.LearningAimRef IS NOT NULL THEN EM.CountOfStarter ELSE E.CountOfStarter END AS CountOfStarter, CASE WHEN EM.LearningAimRef IS NOT NULL THEN EM.CountOfContinuer ELSE E.CountOfContinuer END AS CountOfContinuer, CASE WHEN EM.LearningAimRef IS NOT NULL THEN EM.CountOfComplete ELSE E.CountOfComplete END AS CountOfComplete, CASE WHEN EM.LearningAimRef IS NOT NULL THEN EM.CountOfWithdrawn ELSE E.CountOfWithdrawn END AS CountOfWithdrawn, CASE WHEN EM.LearningAimRef IS NOT NULL THEN EM.CountOfTransfer ELSE E.CountOfTransfer END AS CountOfTransfer, LA.LearningAimRef, LA.LearningAimRefTitle, LA.LearningAimRefType, LA.NotionalNVQLevel, LA.AwardBodyCode, LA.ID, O.QualificationLevel, O.MinimumGuidedLearningHours, O.MaximumGuidedLearningHours, O.TotalQualificationTime, O.GuidedLearningHours, O.OverallGradingType, O.GCESizeEquivalence, O.GCSESizeEquivalence, O.GradingScale, Q.AB, Q.Map, Q.DC, QA.ABName, QA.ABAcronym, QD.DCName, QD.SSFT1, QD.SSFT2 FROM (SELECT LearningAimRef, LearningAimRefTitle, LearningAimRefType, NotionalNVQLevel, AwardBodyCode, ID FROM LearningAim UNION ALL SELECT 'ZPROG','ZPROG','','','',-1) LA LEFT JOIN OfQual O ON LA.LearningAimRef = O.QualificationNumber LEFT JOIN (SELECT LearningAimRef, COUNT(ID) AS CountOfStarter, SUM(CASE WHEN CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, SUM(CASE WHEN CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, SUM(CASE WHEN CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, SUM(CASE WHEN CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer FROM Enrolment WHERE AcademicYearID = @AcademicYearCode GROUP BY LearningAimRef) E ON LA.LearningAimRef = E.LearningAimRef LEFT JOIN (SELECT LearningAimRef, COUNT(ID) AS CountOfStarter, SUM(CASE WHEN CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, SUM(CASE WHEN CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, SUM(CASE WHEN CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, SUM(CASE WHEN CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer FROM EngMatEnrolment WHERE AcademicYearID = @AcademicYearCode GROUP BY LearningAimRef) EM ON LA.LearningAimRef = EM.LearningAimRef LEFT JOIN QAN Q ON LA.LearningAimRef = Q.LearningAimRef LEFT JOIN QAN_AB QA ON Q.AB = QA.AB LEFT JOIN QAN_DC QD ON Q.DC = QD.DC WHERE LA.ID = @LearningAimID";
            // The record ID is bound as an int and the year as a varchar here; the tab builders
            // below bind the ID differently.
            DataHelper.AddParameter("LearningAimID", SELDEVEX.URLHelper.RecordID(), SqlDbType.Int);
            DataHelper.AddParameter("AcademicYearCode", SELDEVEX.URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            LearningAimView = DataHelper.CreateRecord<LearningAimView>();

            // Enum.Parse is case-sensitive here. It throws if the CoreEngMat request value is
            // missing or names no enum member.
            CoreEngMat = (OneGradeEnum.CoreEngMat)Enum.Parse(typeof(OneGradeEnum.CoreEngMat), SELDEVEX.URLHelper.GetRequestValue("CoreEngMat"));
        }

        /// <summary>
        /// Builds the panel grid for jumping between aims the current staff member teaches in the
        /// viewed year. Each entry is labelled as ref - title and links back to
        /// Search/LearningAimDetail by ID.
        /// </summary>
        public static SELDEVEX.Grid LearningAimDetailRecordSelector()
        {
            var CacheUserPermission = new SELDEVEX.CacheUserPermission();
            var SubjectOverviewRecordSelector= new SELDEVEX.PagePanelRecordSelector();
            var LearningAimSelectionTab = SELDEVEX.URLHelper.GetRequestValue("LearningAimSelectionTab");

            Boolean VAIncluded = SELDEVEX.LicenceKey.IsValid(SELDEVEX.LicenceKey.LicenceType.VA);
            Boolean EMIncluded = SELDEVEX.LicenceKey.IsValid(SELDEVEX.LicenceKey.LicenceType.EM);

            if (VAIncluded)
            {
                // The first part reads from Enrolment and the second from EngMatEnrolment, each
                // restricted by its own staff group function.
                SubjectOverviewRecordSelector.SQLQuery = "SELECT LA.ID, LA.LearningAimRef + ' - ' + LA.LearningAimRefTitle AS LearningAimRefTitle FROM LearningAim LA WHERE LA.LearningAimRef IN (SELECT E.LearningAimRef FROM Enrolment E WHERE E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) AND E.AcademicYearID = @AcademicYearCode)";
            }
            // Like the group grid, the two licensed parts are joined with UNION only when both
            // licences are valid, which also removes aims listed by both.
            if (VAIncluded && EMIncluded)
            {
                SubjectOverviewRecordSelector.SQLQuery += "UNION ";
            }
            if (EMIncluded)
            {
                SubjectOverviewRecordSelector.SQLQuery += "SELECT LA.ID, LA.LearningAimRef + ' - ' + LA.LearningAimRefTitle AS LearningAimRefTitle FROM LearningAim LA WHERE LA.LearningAimRef IN (SELECT E.LearningAimRef FROM EngMatEnrolment E WHERE E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) AND E.AcademicYearID = @AcademicYearCode)";
            }


            // Carries the current LearningAimSelectionTab into every selector link so the
            // selection tab survives navigation between aims.
            var LinkParameters = new Dictionary<String, String>();
            {
                LinkParameters.Add("LearningAimSelectionTab", LearningAimSelectionTab);
            }

            // Both queries reference @AcademicYearCode and @StaffID, so both parameters are always
            // supplied.
            var SQLQueryParameters = new List<SELDEVEX.QueryParameter>()
            {
                new SELDEVEX.QueryParameter {Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType=SqlDbType.Char},
                new SELDEVEX.QueryParameter {Tag = "StaffID", ReplaceValue = SELDEVEX.SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID), DataType = System.Data.SqlDbType.Char },

            };

            SubjectOverviewRecordSelector.ExtraLinkParameters = LinkParameters;

            SubjectOverviewRecordSelector.SQLQueryParameters = SQLQueryParameters;

            // A single column showing the combined ref and title text built in the query.
            SubjectOverviewRecordSelector.GridColumn = new SELDEVEX.GridColumn
            {
                ColumnName = "LearningAimRefTitle",
                ColumnID = "LearningAimRefTitle",
                Width = 9
            };


            SubjectOverviewRecordSelector.URL = "Search/LearningAimDetail";
            SubjectOverviewRecordSelector.DataListName = "LearningAimView";
            SubjectOverviewRecordSelector.PrimaryKeyColumn = "ID";

            // GenerateGrid runs only after the query, parameters, column and link settings above
            // are assigned; the caller receives the resulting RecordSelectorGrid.
            SubjectOverviewRecordSelector.GenerateGrid<LearningAimView>();

            return SubjectOverviewRecordSelector.RecordSelectorGrid;
        }


        /// <summary>
        /// Builds the Value Added reporting tab grouped and filtered by LearningAimRef, limited to
        /// the current aim.
        /// </summary>
        public static ReportingValueAddedGroupedCtlViewModel TabReportingValueAddedGrouped()
        {
            var ViewModel = new ReportingValueAddedGroupedCtlViewModel
            {
                Grouping1 = "LearningAimRef",
                Grouping1Name = "Learning Aim Ref",
                FilterColumn = "LearningAimRef"

            };

            var DataHelper = new DataHelper();
            // Maps the record ID to its LearningAimRef, with ID -1 giving ZPROG. An ID with no
            // match yields no value from ExecuteScalar.
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @LearningAimID";
            DataHelper.AddParameter("LearningAimID", SELDEVEX.URLHelper.RecordID(), SqlDbType.Int);
            ViewModel.Filter = DataHelper.ExecuteScalar();

            // Initialise is called only after Filter is set, so the reporting view model loads for
            // this aim's ref.
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the in-year versus final grade tab filtered on this aim's LearningAimRef.
        /// </summary>
        public static ReportingInYearVsFinalGradeViewModel TabInYearVsFinalGrade()
        {
            var DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @ID";
            // Unlike TabReportingValueAddedGrouped, the ID here is bound as a varchar; the ID -1
            // lookup is otherwise identical.
            DataHelper.AddParameter("ID", SELDEVEX.URLHelper.RecordID(), SqlDbType.VarChar);
            var ViewModel = new ReportingInYearVsFinalGradeViewModel
            {
                FilterColumn = "LearningAimRef",
                FilterValue = DataHelper.ExecuteScalar()
            };
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the in-year versus target grade tab filtered on this aim's LearningAimRef.
        /// </summary>
        public static ReportingInYearVsTargetGradeViewModel TabInYearVsTargetGrade()
        {
            var DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @ID";
            DataHelper.AddParameter("ID", SELDEVEX.URLHelper.RecordID(), SqlDbType.VarChar);
            var ViewModel = new ReportingInYearVsTargetGradeViewModel
            {
                FilterColumn = "LearningAimRef",
                FilterValue = DataHelper.ExecuteScalar()
            };
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the English and Maths student reporting tab for this aim. The caller chooses
        /// which grade type it reports.
        /// </summary>
        public static ReportingEMStudentCtlViewModel CreateEMStudentReporting(OneGradeEnum.GradeType GradeType)
        {
            var DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @ID";
            DataHelper.AddParameter("ID", SELDEVEX.URLHelper.RecordID(), SqlDbType.VarChar);
            var ViewModel = new ReportingEMStudentCtlViewModel
            {
                FilterColumn = "LearningAimRef",
                Filter = DataHelper.ExecuteScalar(),
                GradeType = GradeType
            };
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the capped in-year English and Maths report filtered on this aim's
        /// LearningAimRef.
        /// </summary>
        public static ReportingEMCappedInYearViewModel TabLearningAimCappedInYear()
        {
            var DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @ID";
            DataHelper.AddParameter("ID", SELDEVEX.URLHelper.RecordID(), SqlDbType.VarChar);
            var ViewModel = new ReportingEMCappedInYearViewModel
            {
                FilterColumn = "LearningAimRef",
                FilterValue = DataHelper.ExecuteScalar()
            };
            ViewModel.Initialise();
            return ViewModel;
        }

        /// <summary>
        /// Builds the capped in-year versus final English and Maths report filtered on this aim's
        /// LearningAimRef.
        /// </summary>
        public static ReportingEMCappedInYearVsFinalViewModel TabLearningAimCappedInYearVsFinal()
        {
            var DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT LearningAimRef FROM (SELECT ID, LearningAimRef FROM LearningAim UNION ALL SELECT -1, 'ZPROG') A WHERE ID = @ID";
            DataHelper.AddParameter("ID", SELDEVEX.URLHelper.RecordID(), SqlDbType.VarChar);
            var ViewModel = new ReportingEMCappedInYearVsFinalViewModel
            {
                FilterColumn = "LearningAimRef",
                FilterValue = DataHelper.ExecuteScalar()
            };
            ViewModel.Initialise();
            return ViewModel;
        }
    }
}
