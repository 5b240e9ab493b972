/*
 * Holds a national data selection as fields: a success flag preset false, a selected year ID
 * preset -1, its value, a year list and graph text.
 */
using System.Collections.Generic;

namespace BrileDor.Models
{
    public class QualNationalDataViewModel
    {
        public bool IsSuccess = false;
        public int SelectedYearID = -1;
        public string? SelectedYearValue = "";
        public List<YearViewModel> YearList = new List<YearViewModel>();
        public string? QOEPointsForOGPlusNationalDataGraph = "";
        public string? MostRecentNationalDataYear = "";

    }
}
