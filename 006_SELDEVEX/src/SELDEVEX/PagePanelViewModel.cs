/*
 * Holds what a page panel is drawn from: flags for help, attachments and a record selector, plus
 * its actions, record selectors and attachment. PagePanelAction carries one action's ID, label,
 * tooltip, click script and trailing HTML.
 */
using System.Collections.Generic;

namespace SELDEVEX {
    public class PagePanel {

        /// <summary>
        /// The explicit backing field defaults to false, as an auto-property would.
        /// </summary>
        private bool _HasHelp = false;

        public bool HasHelp {
            get { return _HasHelp; }
            set { _HasHelp = value; }
        }

        public bool HasAttachments { get; set; }
        public bool HasRecordSelector { get; set; }

        public List<PagePanelAction> PanelPageActions { get; set; }
        public List<PagePanelRecordSelector> PagePanelRecordSelectors { get; set; }
        public PagePanelAttachment PagePanelAttachment { get; set; }

    }

    public class PagePanelAction {
        public string ID { get; set; }
        public string Name { get; set; }
        public string ToolTip { get; set; }
        public string OnClickJQuery { get; set; }
        public string PostTextHTML { get; set; }
    }
}
