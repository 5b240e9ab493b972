/*
 * Bundles a search term, flags choosing which kinds of search apply, and two result lists: raw
 * DTOs and student view models.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Web;
using TC.DAL.DataMGT.DTO;


namespace BrileDor.Models
{    
    public class SearchResultViewModel : BaseViewModel
    {
        public string Searchvalue { get; set; }
        /// <summary>
        /// Each flag is independent, and nothing here stops several from being true at once.
        /// </summary>
        public bool IsVASearch { get; set; }
        public bool IsESearch { get; set; }
        public bool IsMSearch { get; set; }
        public bool IsPastoralSearch { get; set; }
        public bool IsGroupsSearch { get; set; }
        public bool IsLearningAimSearch { get; set; }
        public bool IsCoursesSearch { get; set; }
        public bool IsDeptsSearch { get; set; }
        public bool IsStudentsSearch { get; set; }
        /// <summary>
        /// Both lists are null until assigned, so views must check them before iterating.
        /// </summary>
        public List<SearchResultDTO> DTOlist {get; set; }
        public List<SearchItemViewModel> VMlistStudents { get; set; }

    }
}
