/*
 * Holds one import run together with fields for its status, import type, data source and academic
 * year, with neither created nor last-modified columns. Unlike ImportHistory, ImportEndTime is not
 * Required here, and Duration is a plain int with no annotations.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vImportHistory : baseView
    {
        [Required]
        public int ImportHistoryID { get; set; }

        [Required]
        public int ImportID { get; set; }

        [Required]
        public DateTime ImportStartTime { get; set; }

        /// <summary>
        /// Not nullable, so a run with no end time set reads as DateTime.MinValue.
        /// </summary>
        public DateTime ImportEndTime { get; set; }
        /// <summary>
        /// Filled as given; nothing here works it out from the start and end times.
        /// </summary>
        public int Duration { get; set; }
        [Required]
        public int ImportHistoryStatusID { get; set; }

        [StringLength(50)]
        [Required]
        public string ImportHistoryStatusName { get; set; }

        [StringLength(int.MaxValue)]
        public string ErrorMessage { get; set; }

        [Required]
        public int ImportTypeID { get; set; }

        [StringLength(30)]
        [Required]
        public string ImportTypeCode { get; set; }

        [StringLength(100)]
        [Required]
        public string ImportTypeDescription { get; set; }

        /// <summary>
        /// ImportDatasourceID, ImportDatasourceTypeID and AcademicYearID are plain ints without
        /// Required, so a missing value reads as 0.
        /// </summary>
        public int ImportDatasourceID { get; set; }

        [StringLength(100)]
        public string ImportDatasourceObjectName { get; set; }

        public int ImportDatasourceTypeID { get; set; }

        [Required]
        public bool UseCurrentAcademicYear { get; set; }

        public int AcademicYearID { get; set; }

        [Required]
        public bool ImportEnabled { get; set; }

        [StringLength(50)]
        public string Server { get; set; }

        [StringLength(128)]
        public string DatabaseName { get; set; }

        [StringLength(50)]
        public string UserName { get; set; }

        public bool WindowsAuthentication { get; set; }

        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
