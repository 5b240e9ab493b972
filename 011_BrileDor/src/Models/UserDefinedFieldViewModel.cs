using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Row mapping a fixed system field and table to a name users can change. Only UserDefinedName
    /// is editable, limited to 8000 characters and not required, so a blank name is accepted by
    /// validation.
    /// </summary>
    public class UserDefinedFieldViewModel
    {
        /// <summary>
        /// ID - hidden field used to refer to DB record
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// SystemName - read only system name
        /// </summary>
        [Display(Name = "System Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SystemName { get; set; }

        /// <summary>
        /// TableName - read only table name
        /// </summary>
        [Display(Name = "Table Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string TableName { get; set; }

        /// <summary>
        /// UserDefinedName - read/write user defined name
        /// </summary>
        [Display(Name = "User Defined Name")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(8000, MinimumLength = 0, ErrorMessage = "'User Defined Name' Maximum length is 8000 characters")]
        public string UserDefinedName { get; set; }
    }
}
