using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;

using TC.DAL.Utils;
using static TC.DAL.DataMGT.AuditTrailMGR;
using TC.DALHelpers;
using static TC.DAL.Utils.StringUtils;

using Kendo.Mvc;
using static TC.DAL.Utils.OGWPermission;
using static BrileDor.Helpers.SessionHelper;

namespace BrileDor.Controllers
{
	public partial class GroupsController : Controller
	{
		#region " fields and construction "
		#endregion

		#region " page methods "

		#endregion
		#region " Data Calls "
		#region " Page-Related Data Calls "
		#endregion

		#region " Student-Related Data Calls "

		#endregion
		#region "Subject-Related Data Calls"
		#endregion
		#region " Staff-Related Data Calls "
		#endregion
		#region " Search, Data Sources, Fillers "

		#endregion

		#region " Reading CSv "
		#endregion

		#region " helpers "

		#endregion
		#endregion
	}
}
