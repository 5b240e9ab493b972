/*
 * Carries one import-history record with no logic: name, date, user, source, type, a sort position
 * and LastImportedAcYrIDs as one string.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;


namespace BrileDor.Models
{
    public class ImportHistoryViewModel
    {
        public int ID { get; set; }

        public string ImportName { get; set; }

        /// <summary>
        /// Nullable, so a record can have no import date.
        /// </summary>
        public DateTime? ImportDate { get; set; }
        public string ImportBy { get; set; }
        public string ImportSource { get; set; }
        public int OrderBy { get; set; }

        public string LastImportedAcYrIDs { get; set; }

        public string ImportType { get; set; }
    }
}
