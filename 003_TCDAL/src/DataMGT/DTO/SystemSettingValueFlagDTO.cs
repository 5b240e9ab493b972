using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// One system setting, holding text default and setting values alongside a true/false flag.
    /// </summary>
    public class SystemSettingValueFlagDTO
    {
        public int ID;
        public string SettingName;
        public string Description;
        public string DefaultValue;
        public string SettingValue;
        public bool SettingFlag;
        public string SettingCategory;

    }// end of public class SystemSettingValueFlagDTO
}// end of namespace TC.DAL.DataMGT.DTO
