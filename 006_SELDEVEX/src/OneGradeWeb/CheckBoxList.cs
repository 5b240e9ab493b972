/*
 * Holds one selectable entry's code, display name, enabled flag and graph column colour.
 */
using System.Web.Mvc;
using System.Web.Routing;

namespace OneGradeWeb
{
    public class CheckBoxList
    {
        public string Code { get; set; }

        public string Name { get; set; }

        public bool Enabled { get; set; }

        public OneGradeEnum.GraphColumnColour Colour { get; set; }
    }
}
