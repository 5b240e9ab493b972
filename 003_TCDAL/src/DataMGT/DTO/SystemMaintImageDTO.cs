using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
  /// <summary>
  /// A named image held as raw bytes, with an active flag.
  /// </summary>
  public  class SystemMaintImageDTO
  {
      public int ID;
      public string Name;
      public byte[] Image;
      public bool IsActive;

  }// end of public class SystemMaintImageDTO
}// end of namespace TC.DAL.DataMGT.DTO
