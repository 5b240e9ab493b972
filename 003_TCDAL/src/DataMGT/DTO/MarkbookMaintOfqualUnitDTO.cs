/*
 * Carries one Ofqual unit row for markbook maintenance, with a flag marking the row as selected.
 * Guided learning hours, credit value and withdrawal date are nullable, so an absent value stays
 * distinct from zero or a real date.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintOfqualUnitDTO : BaseDTO
    {
        public int ID { get; set; }
        public bool RowSelected { get; set; }
        public string UnitKey { get; set; }
        public string UniqueReferenceNumber { get; set; }
        public string Title { get; set; }
        public string UnitOwnerReference { get; set; }
        public string UnitLevel { get; set; }
        public int? GuidedLearningHours { get; set; }
        public int? UnitCreditValue { get; set; }
        public DateTime? DateofWithdrawal { get; set; }
    }
}
