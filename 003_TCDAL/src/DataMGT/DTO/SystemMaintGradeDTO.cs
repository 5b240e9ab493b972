using System;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
  /// <summary>
  /// One grade on a grade scale, with its points and display and obsolete flags.
  /// </summary>
  public  class SystemMaintGradeDTO
  {
      public int ID;
      public string Grade;
      public string Description;
      public decimal Points;
      public bool DefaultGrade;
      public bool InflatedGrade;
      /// <summary>
      /// Nullable, so a grade can exist with no grade number at all.
      /// </summary>
      public int? GradeNo;
      public bool ViewOnWebsite;
      public bool Obsolete;
  }// end of public class SystemMaintGradeDTO
}// end of namespace TC.DAL.DataMGT.DTO
