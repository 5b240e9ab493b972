/*
 * Result envelope: success flag, raw and friendly error text, counts, id, DataSet.
 */
using System.Data;

namespace TC.DAL.DataMGT
{
    public class BaseDTO
    {
        public bool Success;
        public string ErrMsg;
        public string FriendlyMsg;
        public int ResultCount;
        public int ResultID;
        public DataSet ds;
    }
}
