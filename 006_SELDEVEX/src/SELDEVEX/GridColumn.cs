/*
 * Describes one grid column: its identifiers, its header and footer text, its edit control and
 * list data, its photo settings and its layout flags. SaveColumnID and ReportColumnID each pass
 * their stored value together with ColumnID to CodeLibrary.NZ.
 */
using System.Runtime.CompilerServices;

namespace SELDEVEX
{
    public class GridColumn
    {
        // grid column properties
        public string ColumnID { get; set; }
        private string _SaveColumnID;
        public string SaveColumnID
        {
            // The getter passes the stored value and ColumnID to CodeLibrary.NZ on every read, so
            // it can return something other than what was last set.
            get { return CodeLibrary.NZ(_SaveColumnID, ColumnID); }
            set { _SaveColumnID = value; }
        }
        public string ColumnName { get; set; }
        public string PostColumnNameData { get; set; }
        public string Tooltip { get; set; }
        public int Width { get; set; }
        public string Format { get; set; }
        public bool CanDirectlySaveOnGrid { get; set; }
        public string CSSClass { get; set; }
        public string Style { get; set; }
        public bool IsRequired { get; set; }

        public System.Collections.Generic.List<SELDEVEX.DropDownListData> SelectListData { get; set; }

        public SELDEVEX.DropDownList DropDownList { get; set; }

        /// <summary>
        /// New columns get a TextArea input control unless a caller sets another type.
        /// </summary>
        private SELDEVEX.PageBuilderEnum.PageControlType _InputControlType = PageBuilderEnum.PageControlType.TextArea;
        public PageBuilderEnum.PageControlType InputControlType
        {
            get { return _InputControlType; }
            set { _InputControlType = value; }
        }
        public string TooltipColumnID { get; set; }

        public string PhotoMethodLoad { get; set; }
        public string PhotoIDColumn { get; set; }
        public string PhotoBorderColourIDColumn { get; set; }
        /// <summary>
        /// Defaults to a border width of 1 for photo columns.
        /// </summary>
        public int PhotoBorderWidth { get; set; } = 1;
        public string PhotoNoImageLocation { get; set; }
        public string DataStore { get; set; }

        public string FilterColumnID { get; set; }

        public string ReportColumnID
        {
            // Like SaveColumnID, every read goes through CodeLibrary.NZ with ColumnID as the
            // second argument.
            get { return CodeLibrary.NZ(_ReportColumnID, ColumnID); }
            set { _ReportColumnID = value; }
        }

        private string _ReportColumnID;

        public string FooterValue { get; set; }
        public string FooterValueTooltip { get; set; }
        public bool HasDropdownFilter { get; set; }
        public bool IsFixedScroll { get; set; }
        /// <summary>
        /// The column's CSS class is applied to the footer cell only when there is footer text; a
        /// null or empty FooterValue gives an empty class.
        /// </summary>
        public string FooterCSSClass()
        {
            if(string.IsNullOrEmpty(FooterValue) == true)
            {
                return string.Empty;
            }
            else
            {
                return CSSClass;
            }

        }
    }
}
