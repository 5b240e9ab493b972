namespace TC.DAL.DataMGT.DTO
{
  /// <summary>
  /// A named connection string with a flag saying whether that source is active.
  /// </summary>
  public  class DataSourceDTO
    {
        public int ID;
        public string Name;
        public string ConnectionString;
        public bool IsActive;

    }  // end of public class DataSourceDTO
}  // end of namespace TC.DAL.DataMGT.DTO
