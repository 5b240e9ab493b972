/*
 * Reads system settings by enum member through CacheSystemSettingValue, optionally passing the
 * stored text through Security.DecrytPassword.
 */
namespace SELDEVEX
{
    public class SystemSetting
    {
        public enum SystemSettingCategory
        {
            All,
            OrgStructure,
            SOW,
            LessonPlan,
            Import
        }

        /// <summary>
        /// Members carry explicit numbers rather than consecutive ones, so each member stays bound
        /// to its own setting; renumbering would read a different setting.
        /// </summary>
        public enum SystemSettingValueName
        {
            //OrgStructure
            CollegeStructureUDF = 2,
            Office365Integration = 19,
            Office365ApplicationID = 21,
            Office365SecretCode = 22,
        }

        public enum SystemSettingFlagName
        {
            QoEImportUsePrecalculated = 5,

            ShowEMStartingGrade = 14,
            UsePointSchemeFrom1920 = 22,
            ShowInYearEffortGrade = 24
        }

        public static string GetSystemSettingValue(SystemSettingValueName SystemSettingValueName)
        {
            
            CacheSystemSettingValue cacheSystemSetting = new CacheSystemSettingValue();
            return cacheSystemSetting.SystemSettingValue(SystemSettingValueName);
        }

        /// <summary>
        /// Same lookup as GetSystemSettingValue, but the cached text is handed to
        /// Security.DecrytPassword and its result returned.
        /// </summary>
        public static string GetSystemSettingValueEncrypted(SystemSettingValueName SystemSettingValueName)
        {

            CacheSystemSettingValue cacheSystemSetting = new CacheSystemSettingValue();
            return Security.DecrytPassword(cacheSystemSetting.SystemSettingValue(SystemSettingValueName));
        }

    }
}
