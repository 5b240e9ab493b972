/*
 * Carries one question row of a student's skills form: hidden IDs and a period-editable flag,
 * read-only question and answer text, an editable comment and grade, and the last-updated text.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class SkillsQuestionsViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps these IDs and the period flag out of scaffolded views while
        /// they still travel with the model.
        /// </summary>
        [ScaffoldColumn(false)]
        public int AnswerTypeID { get; set; }

        [ScaffoldColumn(false)]
        public int QuestionID { get; set; }

        [ScaffoldColumn(false)]
        public int PeriodID { get; set; }

        [ScaffoldColumn(false)]
        public int StudentOGPID { get; set; }

        [ScaffoldColumn(false)]
        public int CourseID { get; set; }

        [ScaffoldColumn(false)]
        public bool IsPeriodEditable { get; set; }

        [Display(Name = "QuestionDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? QuestionDescription { get; set; }

        [Display(Name = "AnswerTypeDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? AnswerTypeDescription { get; set; }

        [Display(Name = "IsObsolete")]
        [Editable(true)]
        public bool IsObsolete { get; set; }

        [Display(Name = "AnswerDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? AnswerDescription { get; set; }

        [Editable(false)]
        public int? StudentAnswerID { get; set; }

        /// <summary>
        /// StringLength caps the comment at 500 characters; longer input fails validation with this
        /// message.
        /// </summary>
        [Display(Name = "AnswerText")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(500, ErrorMessage = "Comments cannot be longer than 500 characters.")]
        public string? AnswerComment { get; set; }

        [Editable(false)]
        public int? AnswerID { get; set; }

        /// <summary>
        /// UIHint makes the view render this property with the editor template named
        /// DynamicSkillsQuestionDDL, under the caption Grade 1.
        /// </summary>
        [UIHint("DynamicSkillsQuestionDDL")]
        [DisplayName("Grade 1")]
        [Editable(true)]
        public StudentGradeViewModel? GradeOb1 { get; set; }

        [Display(Name = "LastUpdated")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LastUpdated { get; set; }

    }
}
