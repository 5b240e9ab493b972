using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// One named system flag, holding both a true/false value and text default and setting values.
    /// </summary>
    public class SystemFlagDTO : BaseDTO
    {
        public int ID;
        public bool FlagValue;
        public string Name;
        public string Description;
        public string DefaultValue;
        public string SettingValue;
        public string Category;

    } // end of public class SystemFlagDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
