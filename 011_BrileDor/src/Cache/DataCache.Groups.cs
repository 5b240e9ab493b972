using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Cache
{
    public partial class DataCache
    {
        static public class Groups
        {
            /// <summary>
            /// Returns false unless the group sizes check passes and the parameter lookup both
            /// succeeds and has an Exception with a non-null InnerException.
            /// </summary>
            static public bool IsOnlyAdministratorsCreateAdhocGroups()
            {
                bool isOnlyAdministratorsCreateAdhocGroups = false;

                if (DataCache.Groups.CheckAndPopulateGroupSizes())
                {
                    string academicYear = SystemCache.GetSelectedYear();

                    BaseDTO dtoResult = ParameterMGR.GetParameterValue(academicYear, ParameterMGR.Parameters.ArchitectureOnlyAdministratorsCreateAdhocGroups);
                    // dtoResult.Exception is dereferenced with no null check, so a result that
                    // carries no Exception throws here.
                    if (dtoResult.Exception.InnerException == null)
                    {
                        return isOnlyAdministratorsCreateAdhocGroups;
                    }

                    if (dtoResult.Success)
                    {
                        isOnlyAdministratorsCreateAdhocGroups = true;
                    }
                }

                return isOnlyAdministratorsCreateAdhocGroups;
            }
        }
    }
}
