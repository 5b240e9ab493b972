/*
 * Describes a save button for a view: its name, value, tooltip, CSS, click handler and sticky
 * flag.
 */
using System.Web;
using System.Web.Configuration;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class SaveButton
    {
        public string Name { get; set; }
        public string Value { get; set; }
        private string _Title = "Click to save the data";
        public string Title { get { return _Title; } set { _Title = value; } }
        public string CSS { get; set; }
        public string OnClick { get; set; }
        /// <summary>
        /// Returns the handler as raw attribute text without quotes, e.g. OnClick "save()" gives
        /// "onclick=save()". A null or empty handler gives an empty string, so no attribute is
        /// written.
        /// </summary>
        public string GetOnClick()
        {
            if (!string.IsNullOrEmpty(OnClick))
            {
                return "onclick=" + OnClick;
            }

            return string.Empty;
        }

        public bool IsSticky { get; set; }
    }
}
