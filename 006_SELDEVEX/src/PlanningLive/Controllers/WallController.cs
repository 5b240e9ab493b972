/*
 * Serves the wall page and the partial views, grids and saves that it loads: posts, likes,
 * comments and post resources. Only WallHome names a page permission, Open on Wall. The other
 * actions need only the signed-in user that the class-level Authorize requires. Saves, likes and
 * deletes are POSTs that return their result through the MessageViewer partial.
 */
using System;
using System.Web.Mvc;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace PlanningLive.Controllers
{
    /// <summary>
    /// The wall: posts, their likes, comments and resources.
    /// </summary>
    [Authorize]
    public class WallController : baseController
    {
        [Permission(PermissionCategory.Page, PermissionType.Open, "Wall")]
        public ActionResult WallHome()
        {
            WallHomeViewModel model = new WallHomeViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid GridWallPost() { return WallHomeViewModel.CreateGridWallPost(); }

        public Grid ObservationEvidenceDetailRecordSelector() { return WallHomeViewModel.ObservationEvidenceDetailRecordSelector(); }

        public DropDownList LoadDDLWallCategory() { return WallHomeViewModel.LoadDDLWallCategory(); }

        [HttpPost]
        public PartialViewResult SaveNewWallPost(vWallPostView model) { return PartialView("MessageViewer", WallHomeViewModel.SaveNewWallPost(model)); }

        /// <summary>
        /// IsLike is passed straight through, so this one endpoint serves a change in either
        /// direction.
        /// </summary>
        [HttpPost]
        public PartialViewResult ChangeWallPostLike(int WallPostID, bool IsLike) { return PartialView("MessageViewer", WallHomeViewModel.ChangeWallPostLike(WallPostID, IsLike)); }

        public PartialViewResult WallPostResource(int WallPostID, bool InPopup, Guid? TemporaryGUID) { return PartialView(new WallPostResourceViewModel(WallPostID, InPopup, TemporaryGUID)); }

        public Grid GridWallPostResource()
        {
            // An empty HiddenVariables means there is no temporary GUID, and it becomes null.
            // Otherwise Guid.Parse throws on a malformed value, just as int.Parse throws on a
            // non-numeric RecordID.
            string guid = URLHelper.GetRequestValue("HiddenVariables");
            return WallPostResourceViewModel.CreateGridWallPostResource(int.Parse(URLHelper.GetRequestValue("RecordID")), false, string.IsNullOrEmpty(guid) ? (Guid?)null : Guid.Parse(guid));
        }

        public PartialViewResult WallPostCommentList(int WallPostID)
        {
            WallPostCommentListViewModel model = new WallPostCommentListViewModel();
            // The post ID is given to Initialise rather than to the constructor, unlike
            // WallPostResourceViewModel.
            model.Initialise(WallPostID);
            return PartialView(model);
        }

        [HttpPost]
        public PartialViewResult SaveWallPostComment(vWallPostCommentView model) { return PartialView("MessageViewer", WallPostCommentListViewModel.SaveWallPostComment(model)); }

        [HttpPost]
        public PartialViewResult DeleteWallPostComment(int WallPostCommentID) { return PartialView("MessageViewer", WallPostCommentListViewModel.DeleteWallPostComment(WallPostCommentID)); }
    }
}
