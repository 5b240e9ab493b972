using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// A single record within a Drop Down List
    /// </summary>
    public class DropDownListData
    {
        #region Properties

        public string DataValue { get; set; }

        public string DataText { get; set; }

        public string Tooltip { get; set; }

        public string OtherData { get; set; }

        #endregion

        #region Constructors

        public DropDownListData() { }

        #endregion
    }
}
