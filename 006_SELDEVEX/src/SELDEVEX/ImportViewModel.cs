/*
 * Holds the grid and page panel for the import list page; the empty constructor leaves both null.
 */
using System.Web;

namespace SELDEVEX
{
    public class ImportViewModel
    {
        public Grid Grid { get; set; }
        public PagePanel PagePanel { get; set; }
        public ImportViewModel()
        {
        }
    }
}
