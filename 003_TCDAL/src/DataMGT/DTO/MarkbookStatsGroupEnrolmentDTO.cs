/*
 * Carries one enrolment's completion figures for a group: a percentage, a completed sum and an
 * available count, plus a progress string, completion id and description, and the student's
 * reference and name.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookStatsGroupEnrolmentDTO : BaseDTO
    {
        public int EnrolmentID;

        public int ElementTypeID;

        public decimal PercentComplete;
        public int SumComplete;
        public int CountOfAvailable;

        public string Progress;

        public int CompletionID;
        public string CompletionDescription;

        public string StudentRef;

        public string Surname;

        public string Forenames;
    }
}
