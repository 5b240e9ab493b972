/*
 * Model for the dashboard home page: Initialise loads the page menu rows with PageTypeID 1 and
 * creates an empty page panel.
 */
namespace SELDEVEX
{
    using System.Collections.Generic;

    public class DashboardHome
    {
        public List<PageMenuView> PageMenuView { get; set; }
        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT * FROM vPageMenu WHERE PageTypeID = 1";
            this.PageMenuView = dh.CreateList<PageMenuView>();

            this.PagePanel = new PagePanel();
        }
    }
}
