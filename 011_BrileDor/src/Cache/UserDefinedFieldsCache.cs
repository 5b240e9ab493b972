/*
 * Keeps the user-defined field list in session under the key in CachName, loading it through
 * SystemMGR the first time GetUserDefinedFields finds that entry null.
 */
using System.Collections.Generic;
using System.Web;
using BrileDor.Helpers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;

namespace BrileDor.Cache
{
    public class UserDefinedFieldsCache
    {
        public const string CachName = "USERDEFINEDFIELDS_CACHE";

        public static List<UserDefinedFieldDTO> GetUserDefinedFields()
        {

            var mdto = (List<UserDefinedFieldDTO>)HttpContext.Current.Session[CachName];
            if (mdto == null)
            {
                SetUserDefinedFieldsCache(HttpContext.Current);
                mdto = (List<UserDefinedFieldDTO>)HttpContext.Current.Session[CachName];
            }
            return mdto;

        }

        public static bool SetUserDefinedFieldsCache(HttpContext context)
        {
            var dto = new SystemMGR(SessionHelper.GetSessionParams(context)).LoadUserDefinedFields();
            // A null load result throws MissingDataException instead of being stored, so the
            // session entry does not hold null after this returns.
            HttpContext.Current.Session[CachName] = dto ?? throw new MissingDataException("Cannot Load UserDefinedFields");
            return true;
        }
    }
}
