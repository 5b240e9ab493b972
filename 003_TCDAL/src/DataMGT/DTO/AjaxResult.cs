/*
 * Carries a success flag and a message, set by the constructor and still settable afterwards.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class AjaxResult
    {
        public bool Success { get; set; }
        public string Message { get; set; }

        public AjaxResult(bool success, string message)
        {
            Success = success;
            Message = message;
        }
    }
}
