namespace BrileDor.Cache
{
    /// <summary>
    /// IDs of the SystemSettingFlag rows the web pages read through SystemFlagsCache.GetSystemFlagByID. 37 is the
    /// markbook approval flag that MarkbookController reads by number; 25 and 26 are the national colour-coding flags
    /// the desktop program reads; the others are not found elsewhere in the suite and are taken as free IDs.
    /// </summary>
    public enum SystemFlags
    {
        InYearGrades_DisplayNationalColourCoding = 25,
        InYearGrades_DisplayNationalColourCodingTextColumn = 26,
        InYearGrades_DisplayEffortGrade = 28,
        InYearGrades_DisplayStartCols = 31,
        Groups_OnlyADsCreateAdhocGroups = 35
    }

    public static class SystemFlagID
    {
        public const int OrganisationsMustObtainApprovalToUseMarkbooks = 37;
    }
}
