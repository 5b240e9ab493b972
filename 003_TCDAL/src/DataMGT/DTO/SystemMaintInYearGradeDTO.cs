using System;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
  /// <summary>
  /// An in-year grade entry, with a default description and the description actually shown.
  /// </summary>
  public  class SystemMaintInYearGradeDTO
  {
      public int ID;
      public int InYearGradeID;
      public string DefaultDescription;
      public string Description;
      public bool ShowByDefault;
      public bool IsEditable;
      public bool Obsolete;
      /// <summary>
      /// Sort position for this grade when grades are listed.
      /// </summary>
      public int OrderBy;
       
  }// end of public class SystemMaintInYearGradeDTO
}// end of namespace TC.DAL.DataMGT.DTO
