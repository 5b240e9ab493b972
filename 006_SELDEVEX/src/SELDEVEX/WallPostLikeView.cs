/*
 * Records one user's like of a wall post, and the record has no last-modified columns.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
    public class WallPostLikeView : baseView
    {
        [Required]
        public int WallPostLikeID { get; set; }
        [Required]
        public int WallPostID { get; set; }
        [Required]
        public int UserID { get; set; }
        public override bool HasLastModifiedColumns { get { return false; } }
        /// <summary>
        /// Adding or editing a like marks the parent post as modified through WallHomeViewModel;
        /// there is no delete hook that does the same.
        /// </summary>
        public override void PostAddNew()
        {
            WallHomeViewModel.UpdateWallPostLastModified(this.WallPostID);
        }
        public override void PostEdit()
        {
            WallHomeViewModel.UpdateWallPostLastModified(this.WallPostID);
        }
    }
}
