using System;
using System.Web;

namespace TC.DAL.DTO
{
    /// <summary>
    /// The values start at 1, so a default of 0 matches no kind. The numbers may be stored, so
    /// existing values should not be renumbered.
    /// </summary>
    public enum ControlKindType
    {
        Checkbox = 1,
        Text = 2,
        Number = 3,
        Decimal = 4,
        MultilineText = 5, //I.e. textarea
        TextboxDate = 6,
        Dropdown = 7, //Single select. 
        DropdownExternal = 8,//Single select. UI loads the options
        Grid = 9,
        GridExternal = 10, //UI loads the grid
        Label = 11,
        HTML = 12, //To display static or dynamically set HTML content
        LineBreak = 13,
        CSS = 14,
        Link = 15,
        SSRS = 16,
        Break = 17,
        LabelExternal = 18,
        Image = 19,
        TextboxTime = 20,
        DeltaControl = 21,
    }
}
