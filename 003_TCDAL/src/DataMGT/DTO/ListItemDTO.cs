/*
 * A general list entry carrying an integer ID, text, display text, a date, two spare strings and
 * an active flag; a list wrapper gathers entries.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System;
    using System.Collections.Generic;

    public class ListItemDTO : BaseDTO
    {
        public int      IdValue                 { get; set; }
        public string   TextValue               { get; set; }
        public string   DisplayValue            { get; set; }
        public DateTime DateValue               { get; set; }
        public string   Cargo1                  { get; set; }
        public string   Cargo2                  { get; set; }
        public bool     IsActive                { get; set; }
    }

    public class ListItemListDTO : BaseDTO
    {
        public List<ListItemDTO> DTOlist = new List<ListItemDTO>();
    }
}
