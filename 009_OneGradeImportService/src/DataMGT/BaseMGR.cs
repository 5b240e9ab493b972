/*
 * Fields a data manager can hold: connection string, session id and a timeout that defaults to 30
 * seconds.
 */
namespace OneGradeImportService.DataMGT
{
    public class BaseMGR
    {
        public string _ConnectionString;
        public string _SessionId;
        public int _TimeoutSeconds = 30;
    }
}
