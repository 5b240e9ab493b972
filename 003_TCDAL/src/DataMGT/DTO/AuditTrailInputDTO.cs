/*
 * Holds one audit entry to be written. The constructor checks its input and throws
 * ArgumentException for a row ID below 1 or a blank table or user name. A blank field name is not
 * an error and becomes an empty string. The change type uses the AuditChange enum nested in
 * AuditTrailMGR.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System;
    using DataMGT;

    public class AuditTrailInputDTO
    {
        public string UserName { get; set; }
        public AuditTrailMGR.AuditChange TypeOfChange { get; set; }
        public string TableName { get; set; }
        public int RowID { get; set; }
        public string RowDescription { get; set; }
        public string FieldName { get; set; }
        public string OldValue { get; set; }
        public string NewValue { get; set; }
        public string OldValueDescription { get; set; }
        public string NewValueDescription { get; set; }

        public AuditTrailInputDTO(int id, string fieldname, string tableName, AuditTrailMGR.AuditChange typeOfChange,
            string rowDescription, string username, string newValue, string newValueDescription, 
            string oldValue, string oldValueDescription)
        {
            // This runs before the throws, so a whitespace-only name such as "  " is stored as ""
            // and never raises an error.
            if (string.IsNullOrWhiteSpace(fieldname))
            {
                fieldname = "";
            }

            // Example: an id of 0 or -5 throws with "id" as the message, while 1 passes.
            if (id < 1)
            {
                throw new ArgumentException("id");
            }

            if (string.IsNullOrWhiteSpace(tableName))
            {
                throw new ArgumentException("tableName");
            }

            if (string.IsNullOrWhiteSpace(username))
            {
                throw new ArgumentException("username");
            }

            this.RowID = id;
            this.FieldName = fieldname;
            this.TableName = tableName;
            this.TypeOfChange = typeOfChange;
            this.RowDescription = rowDescription;
            // The user name is stored lower-cased, so "JSmith" is saved as "jsmith". The other
            // strings are kept exactly as given, nulls included.
            this.UserName = username.ToLower();
            this.OldValue = oldValue;
            this.NewValue = newValue;
            this.OldValueDescription = oldValueDescription;
            this.NewValueDescription = newValueDescription;
        }
    }
}
