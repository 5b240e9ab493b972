/*
 * Manages a theme record, and its hooks keep the theme's values and the application theme in step.
 * A new theme is seeded by copying every ThemeValue row of the theme given in ThemeCopyID. Editing
 * re-applies the default rule and refreshes the application theme, and deleting first removes the
 * theme's ThemeValue rows.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class ThemeView : baseView
	{
		[Required]
		public int ThemeID { get; set; }
		[StringLength(150), Required]
		public string ThemeName { get; set; }
		[StringLength(1000)]
		public string ThemeDescription { get; set; }
		[Required]
		public bool ThemeIsDefault { get; set; }
		[Required]
		public int ThemeCopyID { get; set; }
		[Required(ErrorMessage = "A Theme to Copy from is Required")]
		public string ThemeCopyName { get; set; }

		public override void PostAddNew()
		{
			DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT * FROM ThemeValue WHERE ThemeID = @ThemeCopyID";
            dh.AddParameter("ThemeCopyID", this.ThemeCopyID, SqlDbType.Int);
            // this.ThemeID must already hold the new theme's ID at this point, because each copied
            // value is re-pointed at it.
            List<vThemeValueView> themeValues = dh.CreateList<vThemeValueView>();

            foreach (var themeValue in themeValues)
            { 
                themeValue.ThemeID = this.ThemeID;
            }

            // The 1=0 condition matches no rows, so the helper gets ThemeValue's column layout
            // with no existing rows before the copies are written.
            dh.SQLQuery = "SELECT * FROM ThemeValue WHERE 1=0";
            dh.UpdateTable(themeValues, "ThemeValueID");

			UpdateDefault();
		}
		public override void PostEdit()
        {
			UpdateDefault();
			ThemeHelper.SetApplicationTheme();
        }
		public override void PreDelete()
        {
			DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT * FROM ThemeValue WHERE ThemeID = @ThemeID";
            dh.AddParameter("ThemeID", this.ThemeID, SqlDbType.Int);
            dh.DeleteRecords<vThemeValueView>("ThemeValueID");
		}
		/// <summary>
		/// Acts only when this theme is the default: it clears and saves the flag on every other
		/// theme. Unticking the flag does not promote another theme.
		/// </summary>
		private void UpdateDefault()
		{ 
			DataHelper dh = new DataHelper();
			if (this.ThemeIsDefault)
			{
				dh.SQLQuery = "SELECT * FROM Theme WHERE ThemeID <> @ThemeID";
				dh.AddParameter("ThemeID", this.ThemeID, SqlDbType.Int);
				List<ThemeView> themes = dh.CreateList<ThemeView>();

				foreach (var theme in themes)
				{
					theme.ThemeIsDefault = false;
				}
				dh.UpdateTable(themes, "ThemeID");
				ThemeHelper.SetApplicationTheme();
			}
		}
	}
}
