/*
 * Serves markbook data to web requests. Most public methods build a fresh manager from session
 * parameters taken from the current HttpContext, use a Normal timeout for reads and an
 * InsertUpdate timeout for writes, and await a single data call. GetTree loads the flat element
 * list and picks the elements with no parent as roots. BuildTreeNodes then recurses through a
 * parent-ID lookup to build nested NewTreeViewItemModel nodes, whose HTML data attributes carry
 * element metadata. The static text helpers format display codes and tooltip HTML for those nodes,
 * and the class holds no instance fields.
 */
using Newtonsoft.Json;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Web;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DTO;
using TC.DALHelpers;
using static TC.DAL.DataMGT.MarkBookMGR;
using static TC.DAL.DataMGT.MarkbookVisibleFieldsMGR;

namespace BrileDor.BL
{
    public class MarkbookData
    {
        /// <summary>
        /// Passes getRelatedGroups through to the manager, so the flat list GetTree receives may
        /// hold elements from related groups as well as the group's own.
        /// </summary>
        private async Task<List<MarkBookTree>> GetMarkbookTreeData(int groupId, bool getRelatedGroups)
        {
            var markBookMgr = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.Normal));
            return await markBookMgr.GetMarkbookTree(groupId, getRelatedGroups);
        }

        /// <summary>
        /// The result is nullable, so callers must handle a group that yields no course ID.
        /// </summary>
        public async Task<int?> GetMarkbookCourseOnGroup(int groupId)
        {
            MarkBookMGR markBookMgr = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true, "", ""), MGRHelper.TimeoutTypes.Normal));
            return await markBookMgr.GetCourseIdAsync(groupId);
        }

        public async Task<bool> GetIsMarkbookLocked(int groupId)
		{
            MarkBookMGR markBookMgr = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true, "", ""), MGRHelper.TimeoutTypes.Normal));
            return await markBookMgr.GetIsMarkbookLockedAsync(groupId);
        }

		/// <summary>
		/// Uses the InsertUpdate timeout because this call writes, and hands userName to the
		/// manager unchanged.
		/// </summary>
		public async Task<bool> SetIsMarkbookLocked(int groupId, bool isLocked, string userName)
		{
			MarkBookMGR locked = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.InsertUpdate));
			return await locked.SetIsMarkbookLockedAsync(groupId, isLocked, userName);
		}

		public async Task<List<MarkbookVisibleFieldOptionDto>> GetMarkbookVisibleFieldsViewData()
		{
			return await new MarkbookVisibleFieldsMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.Normal)).GetAllVisibleFieldOptions();
		}

		/// <summary>
		/// Overwrites any CreatedByUserID the caller set with the logged-in user's ID before
		/// creating the option, and returns the int produced by CreateVisibleFieldOption.
		/// </summary>
		public async Task<int> InsertMarkbookVisibleFieldsViewData(MarkbookVisibleFieldOptionDto o)
		{
			var task = SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true);
			var VisibleFieldsMGR = new MarkbookVisibleFieldsMGR(SessionHelper.GetSessionParams(task,MGRHelper.TimeoutTypes.InsertUpdate));
			var user = SecurityHelper.GetUserLoginDetails(task);
			o.CreatedByUserID = user.UserId;
			return await VisibleFieldsMGR.CreateVisibleFieldOption(o);
		}

		public async Task<bool> SaveMarkbookVisibleFieldsViewData(MarkbookVisibleFieldOptionDto o)
		{
			var task = SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true);
			var VisibleFieldsMGR = new MarkbookVisibleFieldsMGR(SessionHelper.GetSessionParams(task,MGRHelper.TimeoutTypes.InsertUpdate));
			var user = SecurityHelper.GetUserLoginDetails(task);
			// Only negative IDs throw here, so an ID of 0 passes, whereas the delete method
			// rejects anything below 1.
			if(o.ID < 0)
			{
				throw new Exception("No ID supplied");
			}
			if (string.IsNullOrWhiteSpace(o.Value))
			{
				throw new Exception("No value supplied");
			}
			// The update also stamps CreatedByUserID with the current user, replacing whatever
			// value arrived in the DTO.
			o.CreatedByUserID = user.UserId;
			return await VisibleFieldsMGR.UpdateVisibleFieldOption(o);
		}

		public async Task<bool> DeleteMarkbookVisibleFieldsView(int id)
		{
			// The manager and session initialisation are created before the ID check runs, so that
			// work still happens when an ID below 1 throws.
			var VisibleFieldsMGR = new MarkbookVisibleFieldsMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.InsertUpdate));
			if (id < 1)
			{
				throw new Exception("No ID supplied");
			}
			return await VisibleFieldsMGR.DeleteVisibleFieldOption(id);
		}

		public async Task<List<NewTreeViewItemModel>> GetTree(int groupID, bool getRelatedGroups)
		{
			var overallNodes = await GetMarkbookTreeData(groupID, getRelatedGroups);

			// Roots are elements whose ParentElementID is null. Ordering by the bool
			// IsRelatedGroup puts false before true, so the group's own elements come before
			// related-group elements, and each block is then sorted by OrderBy.
			return await BuildTreeNodes(overallNodes.Where(x => x.ParentElementID == null).OrderBy(x => x.IsRelatedGroup).ThenBy(x => x.OrderBy).ToList(), overallNodes);
		}

		/// <summary>
		/// Maps element type IDs 1 to 3 to CSS classes. BuildTreeNodes indexes this map directly,
		/// so any other ElementTypeID throws KeyNotFoundException.
		/// </summary>
		private static readonly Dictionary<int, string> ElementTypeClassArray = new Dictionary<int, string>
		{
			{ 1, "treeview-elementype-unit" },
			{ 2, "treeview-elementype-assessment" },
			{ 3, "treeview-elementype-criteria"},
		};

		/// <summary>
		/// Turns one level of nodes into tree items and recurses into each node's children, using
		/// allNodes as the source for every level. The result keeps the order of the nodes
		/// argument.
		/// </summary>
		private async Task<List<NewTreeViewItemModel>> BuildTreeNodes(List<MarkBookTree> nodes, List<MarkBookTree> allNodes)
		{
			var treeViewItems = new List<NewTreeViewItemModel>();
			// Rebuilt on every recursive call from the full list. Looking up an ID with no
			// children returns an empty sequence rather than throwing, which ends the recursion
			// for that branch.
			var childNodeLookup = allNodes.ToLookup(x => x.ParentElementID);
			// A single dictionary instance is shared by every item built at this level, including
			// the synthetic criteria items.
			var defaultImageAttributes = new Dictionary<string, string> { { "class", "first-item-image" } };

			// All node lambdas start before anything is awaited. Task.WhenAll returns results in
			// the order of the input tasks, so the sibling order set by the caller is preserved.
			var treeViewItemTasks = nodes.Select(async node =>
			{
				// data-description holds a one-element JSON array, for example
				// [{"Value":5,"Code":"U1","Description":"Intro"}] for element 5.
				var json = JsonConvert.SerializeObject(new List<object>
			{
				new { Value = node.ElementID, Code = node.ElementCode, Description = node.ElementDescription }
			});
                // Title is set only for element types 1 and 2 and stays null for criteria. The
                // tooltip passes isCriteria as false, so for a non-related node it includes the
                // description.
                var treeViewItem = new NewTreeViewItemModel
				{
					Id = node.ElementID.ToString(),
					Text = node.ElementCode,
					DisplayText = GetElementCodeText(node.ElementCode, node.GroupCode, node.IsRelatedGroup),
                    Title = node.ElementTypeID == 1 || node.ElementTypeID == 2 ? node.ElementDescription : null,
                    ImageHtmlAttributes = defaultImageAttributes,
					HtmlAttributes = new Dictionary<string, string>
				{
					{ "data-nodeID", node.ElementID.ToString() },
					{ "data-elementtypeid", node.ElementTypeID.ToString() },
					{ "class", ElementTypeClassArray[node.ElementTypeID] },
					{ "data-description", json},
					{ "data-isrelatedgroup", node.IsRelatedGroup?"1":"0" },
					{ "data-outofpoints", node.Points.HasValue ? node.Points.ToString() : "" },
					{ "data-elementsize", node.ElementSize.HasValue ? node.ElementSize.ToString() : "" },
					{ "data-groupid", node.GroupIDFK.ToString()??"" },
					{ "data-groupcode", node.GroupCode?? "" },
					{ "data-grouptitle", node.GroupTitle?? "" },
					{ "data-elementlevelname", node.ElementLevelName?? "" },
					{ "data-relatedgroupacadyr", node.RelatedGroupAcadYr?? "" },
					{ "data-autocompletestatus", node.AutoCompleteStatus ?? "" },
					{ "data-tooltip", GetGridHeaderTitle(node.ElementCode, node.RelatedGroupAcadYr, node.GroupCode, node.IsRelatedGroup, node.ElementDescription,false)}
				}
				};

				// Children are ordered by OrderBy alone; the IsRelatedGroup ordering is applied
				// only to the roots.
				var childNodes = childNodeLookup[node.ElementID].OrderBy(x => x.OrderBy).ToList();
				if (childNodes.Any())
					treeViewItem.Items = await BuildTreeNodes(childNodes, allNodes);

				// When ChildCriteriaCodes is present, one extra type-3 item is appended after any
				// real children. Its Id and data-nodeID are the ChildCriteriaIDs string as a
				// whole, and its data-description is the pre-built ChildCriteriaJSON. The other
				// attributes are copied from the parent node.
				if (node.ChildCriteriaCodes != null)
				{
					// Creates the list only when no real children were added, so the criteria item
					// joins existing children instead of replacing them.
					treeViewItem.Items = treeViewItem.Items ?? new List<NewTreeViewItemModel>();

					treeViewItem.Items.Add(new NewTreeViewItemModel
					{
						Text = node.ChildCriteriaCodes,
						DisplayText = GetElementCodeText(node.ChildCriteriaCodes, node.GroupCode, node.IsRelatedGroup),
						Id = node.ChildCriteriaIDs,
						ImageHtmlAttributes = defaultImageAttributes,
						HtmlAttributes = new Dictionary<string, string> {
							{ "data-nodeID", node.ChildCriteriaIDs},
							{ "data-elementtypeid", "3" },
							{ "class", ElementTypeClassArray[3] },
							{ "data-description",node.ChildCriteriaJSON },
							{ "data-isrelatedgroup", node.IsRelatedGroup?"1":"0" },
							{ "data-outofpoints", node.Points.HasValue ? node.Points.ToString() : "" },
							{ "data-elementsize", node.ElementSize.HasValue ? node.ElementSize.ToString() : "" },
							{ "data-groupid", node.GroupIDFK.ToString() ?? "" },
							{ "data-groupcode", node.GroupCode ?? "" },
							{ "data-grouptitle", node.GroupTitle ?? "" },
							{ "data-elementlevelname", node.ElementLevelName ?? "" },
							{ "data-relatedgroupacadyr", node.RelatedGroupAcadYr ?? "" },{ "data-autocompletestatus", node.AutoCompleteStatus ?? "" },
							{ "data-tooltip", GetGridHeaderTitle(node.ChildCriteriaCodes, node.RelatedGroupAcadYr, node.GroupCode, node.IsRelatedGroup, node.ElementDescription,false)}
						}
					});
				}

				return treeViewItem;
			});

			treeViewItems.AddRange(await Task.WhenAll(treeViewItemTasks));
			return treeViewItems;
		}

		/// <summary>
		/// Items stays null for a leaf unless a criteria item is added.
		/// </summary>
		public class NewTreeViewItemModel
        {
            public string Id { get; set; }
            public string Text { get; set; }
            public string DisplayText { get; set; }
            public String Title { get; set; }
            public List<NewTreeViewItemModel> Items { get; set; }
            public IDictionary<string, string> HtmlAttributes { get; set; }
            public IDictionary<string, string> ImageHtmlAttributes { get; set; }
        }

        /// <summary>
        /// Keeps only the non-blank values. For example, ("Y2", "G1") gives " (Y2 | G1)", (null,
        /// "G1") gives " (G1)", and two blanks give an empty string.
        /// </summary>
        internal static string getGridHeaderAcadYrText(string relatedGroupAcadYr, string groupCode)
        {
            var values = new[] { relatedGroupAcadYr, groupCode }.Where(x => !string.IsNullOrWhiteSpace(x));
            if (!values.Any())
                return string.Empty;
            return " (" + string.Join(" | ", values) + ")";
        }

        internal static string GetElementCodeText(string text, string groupCode, bool isRelated)
        //If Is Related is checked
        //and the code does not contain the groupcode
        //then add the group code to the text
        {
            // Unrelated nodes, and any blank text or group code, return the text unchanged,
            // including null.
            if (!isRelated || string.IsNullOrWhiteSpace(text) || string.IsNullOrWhiteSpace(groupCode))
                return text;

            // The match ignores case. For example, text "U1" with group "G7" becomes "U1 (G7)",
            // while "g7-U1" already contains the code and stays as it is.
            if (text.IndexOf(groupCode, StringComparison.OrdinalIgnoreCase) < 0)
                return $"{text} ({groupCode})";

            return text;
        }

        /// <summary>
        /// Both title and the span content are HTML-encoded, but the span markup itself is not, so
        /// the result is meant to be inserted as HTML.
        /// </summary>
        internal static string GetGridHeaderTitle(string title, string relatedGroupAcadYr, string groupCode, bool isRelated, string description, bool isCriteria)
        {
            // A related node shows the academic year and group code. For example, "U1" with "Y2"
            // and "G1" gives "U1 <span class='mb-grid-header-acadyr'> (Y2 | G1)</span>".
            if (isRelated)
                return HttpUtility.HtmlEncode(title) + " <span class='mb-grid-header-acadyr'>" + HttpUtility.HtmlEncode(getGridHeaderAcadYrText(relatedGroupAcadYr, groupCode)) + "</span>";


            // Criteria are checked only after the related case, so a related criterion still gets
            // a full title while an unrelated one gets an empty string.
            if (isCriteria)
                return "";

            return HttpUtility.HtmlEncode(title) + " <span class='mb-grid-header-acadyr'>" + HttpUtility.HtmlEncode(description) + "</span>";
        }

		public async Task<List<ElementType>> GetMarkbookElementType()
		{
			return await new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.Normal)).GetElementTypes();
		}

        public async Task<Dictionary<string, string>> GetMarkbookCompleteCheckColoursAsync()
        {
            MarkBookMGR member = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.Normal));
            return await member.GetMarkbookCompleteCheckColoursAsync();
        }

        /// <summary>
        /// Synchronous. Membership is true when any group in DataCache.Groups.GetAllMyGroups for
        /// this context has the given GroupID.
        /// </summary>
        public bool IsUserMemberOfGroup(int groupID)
        {
            HttpContext task = SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData");
            ConfigHelper.GetConnectionString();
            SessionHelper.GetSessionId(task);
            ConfigHelper.GetDataLoadTimeoutSeconds();
            SecurityHelper.GetUserLoginDetails(task);
            return DataCache.Groups.GetAllMyGroups(task).Where((TeachingGroupDTO x) => x.GroupID == groupID).Any();
        }

        public async Task<List<EnrolmentElementFieldDisplay>> GetVisibleFieldConfig()
        {
            MarkBookMGR markbookresult = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData", true), MGRHelper.TimeoutTypes.Normal));
            // Rows are grouped by FieldName. The first row of each group supplies the field-level
            // values, with the override name and abbreviation preferred over the defaults, and
            // every row in the group becomes one per-element-type visibility entry. The final list
            // is sorted by the first row's Orderby.
            return (from g in (from e in await markbookresult.GetMarkbookVisible1()
                               group e by e.FieldName).Select(delegate (IGrouping<string, MarkbookVisibleFields1> g)
                               {
                                   EnrolmentElementFieldDisplay enrolmentElementFieldDisplay = new EnrolmentElementFieldDisplay();
                                   enrolmentElementFieldDisplay.FieldName = g.Key;
                                   enrolmentElementFieldDisplay.FieldDisplayName = g.First().OverrideName ?? g.First().FieldName;
                                   enrolmentElementFieldDisplay.Abbr = g.First().OverrideAbbreviation ?? g.First().SystemAbbreviation;
                                   enrolmentElementFieldDisplay.Category = g.First().Category;
                                   enrolmentElementFieldDisplay.CategoryID = g.First().CategoryID;
                                   enrolmentElementFieldDisplay.OrderBy = g.First().Orderby;
                                   enrolmentElementFieldDisplay.ElementTypeFieldDisplay = (from e in g
                                                                                           select new ElementTypeFieldDisplay
                                                                                           {
                                                                                               FieldName = e.FieldName,
                                                                                               ElementTypeID = e.ElementTypeId,
                                                                                               Visible = e.Visible
                                                                                           }).ToList();
                                   return enrolmentElementFieldDisplay;
                               })
                     orderby g.OrderBy
                     select g).ToList();
        }

        /// <summary>
        /// Synchronous. The academic year comes from the session parameters, and the mode and mode
        /// ID are read from the session of the same request.
        /// </summary>
        public TeachingGroupListDTO GetGroups()
        {
            HttpContext current = HttpContext.Current;
            MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(current, "MarkbookData"), MGRHelper.TimeoutTypes.Normal);
            return new TeachingGroupsMGR(sessionParams).LoadGroupsForMode(sessionParams.AcademicYear, SessionHelper.GetModeFromSession(current), SessionHelper.GetModeIDFromSession(current), "");
        }

        /// <summary>
        /// isWithdrawnFiltered is passed to the manager unchanged, so its effect on the progress
        /// rows is decided there.
        /// </summary>
        public async Task<List<ElementProgressDto>> GetGroupProgress(int groupID, bool isWithdrawnFiltered)
        {
            MarkBookMGR singleMarkbookResult = new MarkBookMGR(SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(HttpContext.Current, "MarkbookData"), MGRHelper.TimeoutTypes.Normal));
            return await singleMarkbookResult.GetMarkbookProgressOnGroup(groupID, isWithdrawnFiltered);
        }

    }
}
