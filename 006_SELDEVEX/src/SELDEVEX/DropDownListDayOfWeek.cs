/*
 * Builds a fixed list of drop down records, one for each day of the week, which can be bound to a
 * DropDownList with UseSQL set to false.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Used on the SchedulerBuilder.aspx page for scheduling the sending of emails
    /// </summary>
    public class DropDownListDayOfWeek
    {
        public List<DropDownListData> DropDownList { get; set; }

        public DropDownListDayOfWeek()
        {
            DropDownList = new List<DropDownListData>();
            // Enum.GetValues yields the days in numeric order from Sunday (0) to Saturday (6), so
            // the record with value "1" has the text "Monday".
            foreach (DayOfWeek Day in Enum.GetValues(typeof(DayOfWeek)))
            {
                DropDownList.Add(new DropDownListData()
                {
                    DataValue = ((int)Day).ToString(),
                    DataText = Day.ToString()
                });
            }
        }
    }
}
