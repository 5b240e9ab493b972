/*
 * Holds one category's ID and read-only name for display; the ID is hidden from scaffolded views.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class DeltaCategorySelectionViewModel
    {
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        [Display(Name = "CategoryName")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CategoryName { get; set; }

    }
}
