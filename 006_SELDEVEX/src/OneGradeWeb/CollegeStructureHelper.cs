/*
 * Reads the CollegeStructureUDF system setting, a "table|field" string, and uses its two parts to
 * ask the cached user-defined-field data for a label, an enabled flag or a column name. Each
 * method fetches and splits the setting again on every call. LoadDDLCollegeStructureUDF offers
 * choices in the same "table|field" form, drawn from the Course and Enrolment string fields.
 */
using System;
using System.Web;
using SELDEVEX;

namespace OneGradeWeb
{
    public class CollegeStructureHelper
    {
        public static string CollegeStructureLabel()
        {
            string UDF = new CacheSystemSettingValue().SystemSettingValue(SystemSetting.SystemSettingValueName.CollegeStructureUDF);
            // The setting must contain '|'; otherwise index 1 throws IndexOutOfRangeException.
            string Col = UDF.Split('|')[0];
            string UDFNo = UDF.Split('|')[1];

            return new CacheUserDefinedFields().UserDefinedFieldsText(UDFNo, Col);
        }

        public static bool CollegeStructureEnabled()
        {
            string UDF = new CacheSystemSettingValue().SystemSettingValue(SystemSetting.SystemSettingValueName.CollegeStructureUDF);
            string Col = UDF.Split('|')[0];
            string UDFNo = UDF.Split('|')[1];

            return (new CacheUserDefinedFields().UserDefinedFieldsEnabled(UDFNo, Col));
        }

        public static string CollegeStructureColumnName()
        {
            string UDF = new CacheSystemSettingValue().SystemSettingValue(SystemSetting.SystemSettingValueName.CollegeStructureUDF);
            string Col = UDF.Split('|')[0];
            string UDFNo = UDF.Split('|')[1];

            if (new CacheUserDefinedFields().UserDefinedFieldsEnabled(UDFNo, Col))
            {
                // For example, "Course|UserDefinedString3" yields "CourseUserDefinedString3".
                return Col + UDFNo;
            }

            // This fallback is returned whenever the configured field is disabled.
            return "CourseUserDefinedString1";
        }

        public static DropDownList LoadDDLCollegeStructureUDF()
        {
            // The value and the text are both "TableName|SystemName", which matches the format
            // these methods split.
            return new DropDownList
            {
                SQLQuery = @"SELECT TableName + '|' + SystemName AS DataValue, TableName + '|' + SystemName AS DataText
                            FROM UserDefinedFields
                            WHERE TableName IN ('Course', 'Enrolment') AND SystemName LIKE '%string%'"
            };
        }
        public CollegeStructureHelper()
        {
        }
    }
}
