/*
 * Holds one logged error: when and for which user it happened, the calling routine, details and
 * call stack, with the time also kept as text.
 */
using System;
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ErrorDTO : BaseDTO
    {
        public int      ID;
        public DateTime ErrorWhen;
        public string   ErrorWhenString;
        public string   Username;
        public string   CallingRoutine;
        public string   ErrorDetails;
        public string   Callstack;
    }

    public class ErrorListDTO : BaseDTO
    {
        public List<ErrorDTO> DTOlist = new List<ErrorDTO>();
    }
}
