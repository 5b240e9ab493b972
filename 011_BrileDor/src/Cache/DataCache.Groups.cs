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
            /// succeeds and carries no Exception.
            /// </summary>
            static public bool IsOnlyAdministratorsCreateAdhocGroups()
            {
                bool isOnlyAdministratorsCreateAdhocGroups = false;

                if (DataCache.Groups.CheckAndPopulateGroupSizes())
                {
                    string academicYear = SystemCache.GetSelectedYear();

                    BaseDTO dtoResult = ParameterMGR.GetParameterValue(academicYear, ParameterMGR.Parameters.ArchitectureOnlyAdministratorsCreateAdhocGroups);
                    // A result that carries an Exception returns false here.
                    if (dtoResult.Exception != null)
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
