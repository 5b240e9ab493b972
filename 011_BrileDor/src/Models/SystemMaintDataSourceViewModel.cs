/*
 * Holds one data source row for system maintenance: its name, connection string and two flags.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintDataSourceViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }


        [Display(Name = "DataSource Name")]
        [Editable(true)]
        public String Name { get; set; }

        [Display(Name = "Connection String")]
        [Editable(true)]
        public String ConnectionString { get; set; }

        /// <summary>
        /// IsLocal is marked not editable, while IsActive may be changed on edit.
        /// </summary>
        [Editable(false)]
        public bool IsLocal { get; set; }
        [Editable(true)]
        public bool IsActive { get; set; }

    }
}
