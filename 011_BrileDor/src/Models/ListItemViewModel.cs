/*
 * Holds one list entry: an integer ID, a text value, a display value and two extra strings, Cargo1
 * and Cargo2.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    public class ListItemViewModel
    {
        public int IdValue { get; set; }

        public string TextValue { get; set; }

        public string DisplayValue { get; set; }

        public string Cargo1 { get; set; }

        public string Cargo2 { get; set; }
    }
}
