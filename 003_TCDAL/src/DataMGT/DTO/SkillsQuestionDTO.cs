/*
 * Holds one skills question together with a student's answer. It carries question, answer type and
 * answer ids and descriptions, free answer text, an obsolete flag for each of the three, and who
 * last updated it and when. StudentAnswerID, AnswerID and UpdatedWhen are nullable, so a question
 * can be carried with no answer recorded.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsQuestionDTO
    {
        public int QuestionID;
        public int AnswerTypeID;
        public int? StudentAnswerID;
        public int? AnswerID;
        public string QuestionDescription;
        public string AnswerTypeDescription;
        public string AnswerDescription;
        public string AnswerText;
        public bool QuestionIsObsolete;
        public bool AnswerTypeIsObsolete;
        public bool AnswerIsObsolete;

        public string UpdatedBy;
        public DateTime? UpdatedWhen;
        public string UpdatedName;
    }
}
