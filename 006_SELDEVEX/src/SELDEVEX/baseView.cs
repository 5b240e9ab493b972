/*
 * Gives its subclasses a shallow Clone, the created and last-modified column flags, audit naming
 * properties, empty Pre and Post hooks for add, edit and delete, and a helper that writes property
 * code from a DataTable. Both column flags are true unless they are set or overridden. Subclasses
 * override the audit properties and hooks with fixed values or extra calls.
 */
using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Web;

namespace SELDEVEX
{
    public class baseView : ICloneable
    {
        /// <summary>
        /// MemberwiseClone copies each field's value, so a clone of an AttachmentView shares its
        /// AttachmentDocument array with the original, and writes into that array show up in both.
        /// </summary>
        public object Clone()
        {
            // Note: this is a SHALLOW clone here. That is, any collection or object references are simply copied across.
            return MemberwiseClone();
        }

        /// <summary>
        /// A subclass that overrides only the getter with a constant still accepts assignment,
        /// which reaches this setter, yet reads keep returning the constant.
        /// </summary>
        public virtual bool HasCreatedColumns
        {
            get { return _HasCreatedColumns; }
            set { _HasCreatedColumns = value; }
        }

        public virtual bool HasLastModifiedColumns
        {
            get { return _HasLastModifiedColumns; }
            set { _HasLastModifiedColumns = value; }
        }

        public string CreatedBy { get; set; }
        public DateTime? CreatedDate { get; set; }
        public string LastModifiedBy { get; set; }
        public DateTime? LastModifiedDate { get; set; }

        //These values are required for the audit trail
        public virtual bool ShouldAudit { get; set; }
        public virtual string SaveTableName { get; set; }
        public virtual string DescriptionLookupTableName { get; set; }
        public virtual string DataLookupTableName { get; set; }
        public virtual string DescriptionColumnName { get; set; }
        public virtual string ParentTableName { get; set; }
        public virtual string ParentColumnName { get; set; }

        public string RecordSelectorDescription { get; set; }

        // used to provide debugging and copy-pasta code help.  Builds a view based on the targeted table
        public static string GenerateViewCode(DataTable dt)
        {
            // Emits one auto-property per column, adding StringLength when MaxLength is above zero
            // and Required when the column disallows nulls. For example, a non-null string column
            // Name with MaxLength 50 gives [StringLength(50)], [Required] and public System.String
            // Name {get;set;}, and a nullable Int32 column Age gives public System.Int32? Age
            // {get;set;}. A null dt throws NullReferenceException at the loop.
            var sb = new StringBuilder();

            var foundCreated = false;
            var foundModified = false;


            foreach (DataColumn dc in dt.Columns)
            {
                // Only CreatedBy and LastModifiedBy decide the flags, so a table with CreatedDate
                // but no CreatedBy still gets the HasCreatedColumns override.
                if (dc.ColumnName == "CreatedBy")
                {
                    foundCreated = true;
                }

                if (dc.ColumnName == "LastModifiedBy")
                {
                    foundModified = true;
                }

                // The four audit columns already live on baseView, so they are left out of the
                // generated properties.
                if (!new[] { "CreatedBy", "CreatedDate", "LastModifiedBy", "LastModifiedDate" }.Contains(dc.ColumnName))
                {
                    if (dc.MaxLength > 0)
                    {
                        sb.Append("[StringLength(");
                        sb.Append(dc.MaxLength.ToString());
                        sb.Append(")]");
                        sb.AppendLine();
                    }

                    if (!dc.AllowDBNull)
                    {
                        sb.Append("[Required]");
                        sb.AppendLine();
                    }


                    sb.Append("public ");

                    sb.Append(dc.DataType.FullName);

                    //make all ints and dates & decimals nullable by default!
                    if (dc.DataType.FullName == "System.Int32" || dc.DataType.FullName == "System.DateTime" ||
                        dc.DataType.FullName == "System.Decimal")
                    {
                        // Only these three types get a question mark, and only when nulls are
                        // allowed; a nullable Boolean column gives a plain System.Boolean.
                        if (dc.AllowDBNull)
                        {
                            sb.Append("?");
                        }
                    }

                    sb.Append(" ");

                    sb.Append(dc.ColumnName);
                    sb.Append(" {get;set;}");
                    sb.AppendLine();
                    sb.AppendLine();
                }
            }

            if (!foundCreated)
            {
                sb.Append("public override bool HasCreatedColumns{get{return false;}}");
                sb.AppendLine();
                sb.AppendLine();
            }

            if (!foundModified)
            {
                sb.Append("public override bool HasLastModifiedColumns{get{return false;}}");
                sb.AppendLine();
                sb.AppendLine();
            }

            return sb.ToString();
        }

        /// <summary>
        /// vSystemSettingValueView and vThemeValueView override PostEdit; the other hooks stay
        /// empty in every class here.
        /// </summary>
        public virtual void PreAddNew()
        {
        }

        public virtual void PostAddNew()
        {
        }

        public virtual void PreEdit()
        {
        }

        public virtual void PostEdit()
        {
        }

        public virtual void PreDelete()
        {
        }

        public virtual void PostDelete()
        {
        }

        private bool _HasCreatedColumns = true;
        private bool _HasLastModifiedColumns = true;
    }
}
