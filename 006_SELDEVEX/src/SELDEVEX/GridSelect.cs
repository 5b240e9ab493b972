using System.Collections.Generic;

namespace SELDEVEX
{
    /// <summary>
    /// To add more fields since template is so out of the box
    /// There will have to be a custom element here. 
    /// </summary>
    public class GridSelect
    {
        public Grid GridAdd { get; set; }
        public List <GridButton> GridButtons { get; set; }
    }
}
