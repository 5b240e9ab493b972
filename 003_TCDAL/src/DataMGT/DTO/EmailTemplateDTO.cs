/*
 * Holds one email template as plain public fields, with no behaviour of its own.
 */
using System.Data.SqlClient;
using TC.DAL.DTO;

namespace TC.DAL.DataMGT.DTO
{
    public class EmailTemplateDTO
    {
        public int ID;
        public bool IsActive;
        public string Name;

        public string Description;
        public string EmailContent;
        public string EmailSubject;
        public int EmailTemplateTypeID;

        /// <summary>
        /// These describe the type that EmailTemplateTypeID names; nothing here keeps them in step
        /// with it.
        /// </summary>
        public string EmailTemplateTypeName;
        public string EmailTemplateTypeDescription;
        public bool EmailTemplateTypeReadonly;

    }// end of public class EmailTemplateDTO



}// end of namespace TC.DAL.DataMGT.DTO
