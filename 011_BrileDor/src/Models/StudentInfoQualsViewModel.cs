/*
 * Describes one qualification record held for a student, with read-only text fields and three
 * editable flags. DataAnnotations attributes tell view templates which label to use and which
 * fields to hide or lock. The class holds no logic, so every value comes from whatever fills the
 * object.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class StudentInfoQualsViewModel
    {
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        [Display(Name = "EngMatType"), DataType(DataType.Text)]
        [Editable(false)]
        public string EngMatType { get; set; }

        [Display(Name = "AcademicYearID"), DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }

        /// <summary>
        /// StudentID and StudentRef are hidden from scaffolded views, as ID is, but they remain
        /// settable properties.
        /// </summary>
        [ScaffoldColumn(false)]
        public int StudentID { get; set; }

        [ScaffoldColumn(false)]
        public string StudentRef { get; set; }

        /// <summary>
        /// DateAwarded is text, so no date format is applied and the value shows exactly as
        /// supplied.
        /// </summary>
        [Display(Name = "Date Awarded"), DataType(DataType.Text)]
        [Editable(false)]
        public string DateAwarded { get; set; }

        [Display(Name = "EntrylearningAimRef"), DataType(DataType.Text)]
        [Editable(false)]
        public string EntrylearningAimRef { get; set; }

        [Display(Name = "Title"), DataType(DataType.Text)]
        [Editable(false)]
        public string Title { get; set; }

        [Display(Name = "Grade"), DataType(DataType.Text)]
        [Editable(false)]
        public string Grade { get; set; }

        /// <summary>
        /// Points, Pointsfrom1718 and CappedPoints are strings, so any sum or comparison must parse
        /// them first.
        /// </summary>
        [Display(Name = "Points"), DataType(DataType.Text)]
        [Editable(false)]
        public string Points { get; set; }

        [Display(Name = "Pointsfrom1718"), DataType(DataType.Text)]
        [Editable(false)]
        public string Pointsfrom1718 { get; set; }

        [Display(Name = "Size"), DataType(DataType.Text)]
        [Editable(false)]
        public string Size { get; set; }

        [Display(Name = "LearningAimType"), DataType(DataType.Text)]
        [Editable(false)]
        public string LearningAimType { get; set; }

        /// <summary>
        /// These three flags are the only fields marked Editable(true). As non-nullable bools they
        /// default to false when not set, so an unset flag and a false flag look the same.
        /// </summary>
        [Display(Name = "Is GCSE?")]
        [Editable(true)]
        public bool IsGCSE { get; set; }

        [Display(Name = "Qual Type Mapped?")]
        [Editable(true)]
        public bool IsQualTypeMapped { get; set; }

        [Display(Name = "Grade Mapped?")]
        [Editable(true)]
        public bool IsGradeMapped { get; set; }

        [Display(Name = "MappedGrade"), DataType(DataType.Text)]
        [Editable(false)]
        public string MappedGrade { get; set; }

        [Display(Name = "CappedPoints"), DataType(DataType.Text)]
        [Editable(false)]
        public string CappedPoints { get; set; }

    }
}
