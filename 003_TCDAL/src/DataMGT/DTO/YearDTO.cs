using System.Data.SqlClient;
using TC.DAL.DTO;

namespace TC.DAL.DataMGT.DTO
{
  /// <summary>
  /// An academic year with its most recent national data year.
  /// </summary>
  public   class YearDTO : BaseDTO
    {
      public int ID;
      public string AcademicYearID;
      public string MostRecentNationalDataYear;
    }// end of public class YearDTO : BaseDTO
}// end of namespace TC.DAL.DataMGT.DTO
