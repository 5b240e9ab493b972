/*
 * Pairs a product with its category so that an edit view can render the category through a named
 * editor template.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class ProductsModel
    {
        public int Id { get; set; }

        /// <summary>
        /// UIHint makes EditorFor use the _CategoryEditor template for this property.
        /// </summary>
        [UIHint("_CategoryEditor")]
        public Category category { get; set; }

        public string ProductName { get; set; }
    }


    public class Category
    {
        public int CategoryId { get; set; }

        public string CategoryName { get; set; }
    }

}
