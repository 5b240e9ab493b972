/*
 * Holds one image record: its name, an ImageString kept out of scaffolded views, and an active
 * flag.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class SystemMaintImageViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [Display(Name = "Image Name")]
        [Editable(true)]
        public String Name { get; set; }

        /// <summary>
        /// Not scaffolded, so views must render or post this value explicitly.
        /// </summary>
        [ScaffoldColumn(false)]
        public string ImageString { get;  set; }
        [Editable(true)]
        public bool IsActive { get;  set; }
    }
}
