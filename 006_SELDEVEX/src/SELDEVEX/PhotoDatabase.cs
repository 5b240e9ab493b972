/*
 * Reads an image stored in a database column and supplies display settings for showing it.
 * GetPhoto returns the image only for sessions whose permission group is Staff. The table and its
 * image column share the name TableName, and the key column is that name with "Photo" removed plus
 * "ID": "StaffPhoto" reads column StaffPhoto from table StaffPhoto keyed by StaffID. The other
 * methods turn IsCircle and BorderWidth into a CSS class and a pixel width.
 */
using System;
using System.Data;
using System.IO;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class PhotoDatabase
    {
        public string LoadController { get; set; }
        public string LoadMethod { get; set; }

        public int RecordID { get; set; }

        public string TableName { get; set; }

        public bool IsCircle { get; set; }

        public string NoImageLocation { get; set; }

        public string Width { get; set; } = "100%";

        public string BorderColour { get; set; } = "black";

        public int BorderWidth { get; set; } = 1;

        public FileStreamResult GetPhoto()
        {
            if (SessionHelper.GetPermissionGroupType() != Permission.PermissionGroupType.Staff)
            {
                return null;
            }
            else
            {
                DataHelper SQLHelper = new DataHelper();
                SQLHelper.SQLQuery = "SELECT " + TableName + " FROM " + TableName + " WHERE " + TableName.Replace("Photo", string.Empty) + "ID = @RecordID";
                SQLHelper.AddParameter("RecordID", RecordID, SqlDbType.Int);
                DataTable dtImage = SQLHelper.CreateDataTable();

                if (dtImage.Rows.Count > 0)
                {
                    // Only the first matching row is used; its column value is cast straight to a
                    // byte array.
                    Byte[] bytes = (Byte[])dtImage.Rows[0][TableName];
                    MemoryStream memstr = new MemoryStream(bytes);
                    // Streams the bytes with the generic content type "image". No matching row
                    // returns null.
                    return new FileStreamResult(memstr, "image");
                }
                else
                {
                    return null;
                }
            }
        }

        public string GetImageClass()
        {
            if (IsCircle)
            {
                return "img-circle";
            }
            else
            {
                return string.Empty;
            }
        }

        public string GetBorderWidth()
        {
            // Appends the CSS unit, so 1 becomes "1px".
            return BorderWidth + "px";
        }
    }
}
