/*
 * Caches organisation structure level settings for the whole application, keyed by academic year
 * ID and level number. The query packs each row's level name and eight bit flags into one
 * '~'-separated string. Each accessor builds the two-part key from its integers, fetches that
 * string with GetCacheValue and reads one fixed position. Every accessor catches any exception,
 * such as a lookup failure or a value with too few fields. In that case the name accessor returns
 * string.Empty and the flag accessors return false, so nothing is thrown to the caller.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class CacheOrganisationStructureDefinition : baseStateManager<CacheOrganisationStructureDefinition>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "OrganisationStructureDefinition";
            }
        }

        protected override cacheType CacheType
        {
            get
            {
                return cacheType.Application;
            }
        }

        protected override List<string> KeyColumns
        {
            get
            {
                List<string> columns = new List<string>();
                columns.Add("AcademicYearID");
                // The accessors add their key values in this same order: year first, then level.
                columns.Add("OrgStructureLevel");                 
                return columns;
            }
        }

        protected override string SQLQuery
        {
            get
            {
                // After splitting on '~' the positions are: 0 name, 1 enabled, 2 staff, 3 course,
                // 4 template, 5 notification, 6 observation, 7 action owner and 8 manager email.
                // Accessors read these positions by number, so the order of this concatenation
                // must not change. For example, "Department~1~1~0~0~0~1~0~0" gives CanAddStaff
                // true and CanAddCourse false.
                return "SELECT AcademicYearID, OrgStructureLevel, OrgStructureLevelName + '~' + CAST(OrgStructureLevelEnabled AS CHAR(1)) + '~' +  CAST(CanAddStaff AS CHAR(1)) + '~' +  CAST(CanAddCourse AS CHAR(1)) + '~' +  CAST(CanAddTemplate AS CHAR(1)) + '~' +  CAST(CanAddNotification AS CHAR(1)) + '~' + CAST(CanAddToObservation AS CHAR(1)) + '~' +  CAST(ObservationActionOwner AS CHAR(1)) + '~' +  CAST(ObservationManagerVisibilityEmail AS CHAR(1)) AS OrgStructureDefinitionData FROM OrgStructureDefinition";
            }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get
            {
                return new List<QueryParameter>();
            }
        }

        protected override string ValueColumn
        {
            get
            {
                return "OrgStructureDefinitionData";
            }
        }
        #endregion

        public string OrganisationStructureLevelName(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 0 is the level name. On any failure the caller gets string.Empty
                // instead of an exception.
                return GetCacheValue(keyValues).Split('~')[0];
            }
            catch
            {
                return string.Empty;
            }
        }

        public bool OrganisationStructureLevelEnabled(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 1 is OrgStructureLevelEnabled, and only the exact text "1" yields true.
                return GetCacheValue(keyValues).Split('~')[1] == "1";
            }
            catch
            {
                return false;
            }
        }
 
        public bool CanAddStaff(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 2 holds the CanAddStaff bit.
                return GetCacheValue(keyValues).Split('~')[2] == "1";
            }
            catch
            {
                return false;
            }
        }

        public bool CanAddCourse(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 3 holds the CanAddCourse bit.
                return GetCacheValue(keyValues).Split('~')[3] == "1";
            }
            catch
            {
                return false;
            }
        }

        public bool CanAddTemplate(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 4 holds the CanAddTemplate bit.
                return GetCacheValue(keyValues).Split('~')[4] == "1";
            }
            catch
            {
                return false;
            }
        }

        public bool CanAddNotification(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 5 holds the CanAddNotification bit.
                return GetCacheValue(keyValues).Split('~')[5] == "1";
            }
            catch
            {
                return false;
            }
        }

        public bool CanAddToObservation(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 6 holds the CanAddToObservation bit.
                return GetCacheValue(keyValues).Split('~')[6] == "1";
            }
            catch
            {
                return false;
            }
        }        

        public bool ObservationOwnerAction(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 7 is the ObservationActionOwner column, the seventh flag in the query.
                return GetCacheValue(keyValues).Split('~')[7] == "1";
            }
            catch
            {
                return false;
            }
        }

        public bool ObservationManagerVisibilityEmail(int AcademicYearID, int OrgStructureLevel)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(OrgStructureLevel.ToString());

            try
            {
                // Position 8 is the final field, the ObservationManagerVisibilityEmail bit.
                return GetCacheValue(keyValues).Split('~')[8] == "1";
            }
            catch
            {
                return false;
            }
        }        
    }
}
