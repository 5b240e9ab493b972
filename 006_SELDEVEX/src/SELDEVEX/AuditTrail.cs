/*
 * Loads who created and last modified one record of a named table, for display in an audit panel.
 * Callers set TableName, AuditRecordID and the two column flags, then call Initialise. If the
 * table or row is not found, the text properties stay null.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class AuditTrail
    {
        public int AuditRecordID { get; set; }
        public string TableName { get; set; }
        public string CreatedBy { get; set; }
        public string LastModifiedBy { get; set; }
        public string CreatedDate { get; set; }
        public string LastModifiedDate { get; set; }

        private bool _HasCreatedColumns = true;
        public virtual bool HasCreatedColumns { get { return _HasCreatedColumns; } set { _HasCreatedColumns = value; } }
        private bool _HasLastModifiedColumns = true;
        public virtual bool HasLastModifiedColumns { get { return _HasLastModifiedColumns; } set { _HasLastModifiedColumns = value; } }

        /// <summary>
        /// Confirms the name is a user table (type 'U') before using it in SQL; an unknown table
        /// returns with nothing filled.
        /// </summary>
        public void Initialise()
        {
            DataHelper db = new DataHelper();
            db.SQLQuery = "select Name from sys.objects WHERE Type = 'U' AND Name = @TableName";
            db.AddParameter("TableName", TableName, SqlDbType.VarChar);
            if (string.IsNullOrEmpty(db.ExecuteScalar())) return;

            string parseQuery = string.Empty;
            if (HasCreatedColumns) parseQuery = "CreatedBy, CreatedDate";
            if (HasLastModifiedColumns) parseQuery += (parseQuery.Length > 0 ? ", " : string.Empty) + "LastModifiedBy, LastModifiedDate";

            // Doubling ']' keeps the name inside its brackets. The key column is assumed to be the
            // table name plus "ID", e.g. TableName "Course" gives SELECT … FROM [Course] WHERE
            // [CourseID] = @RecordID.
            string quotedTableName = TableName.Replace("]", "]]");
            db.SQLQuery = "SELECT " + parseQuery + " FROM [" + quotedTableName + "] WHERE [" + quotedTableName + "ID] = @RecordID";
            // The same DataHelper still holds the @TableName parameter from the existence check,
            // so parameters are cleared first.
            db.QueryParameters.Clear();

            db.AddParameter("RecordID", AuditRecordID, SqlDbType.Int);
            DataTable result = db.CreateDataTable();

            if (result.Rows.Count == 0) return;

            // Only the column pairs that were selected are read; reading an unselected column
            // would throw.
            if (HasCreatedColumns)
            {
                CreatedBy = result.Rows[0]["CreatedBy"].ToString();
                CreatedDate = result.Rows[0]["CreatedDate"].ToString();
            }

            if (HasLastModifiedColumns)
            {
                LastModifiedBy = result.Rows[0]["LastModifiedBy"].ToString();
                LastModifiedDate = result.Rows[0]["LastModifiedDate"].ToString();
            }
        }

    }

}
