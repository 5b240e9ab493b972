/*
 * Holds a data call's outcome: success flag, error and friendly messages, a count, an ID and a
 * result DataSet.
 */
using System;
using System.Data;
using OneGradeImportService.Helpers;
namespace OneGradeImportService.DataMGT
{
    public class BaseDTO
    {
        public Boolean Success = false;
        public string ErrMsg;
        public string FriendlyMsg;
        public int ResultCount = 0;
        public int ResultID = 0;
        public DataSet ds;
    }
}
