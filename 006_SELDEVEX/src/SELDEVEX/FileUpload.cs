/*
 * Holds the settings of a file input and turns them into attribute text that a page inserts into
 * its input tag. Each output method returns an empty string when its setting is off, so the page
 * can insert the result every time.
 */
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Only used on the XMLTableSave.aspx page for uploading the import (.imp) file
    /// </summary>
    public class FileUpload
    {
        #region Properties

        public string ID { get; set; }

        public string Name { get; set; }

        public string FileAccept { get; set; }

        public bool AllowMultipleFiles { get; set; }

        #endregion

        #region Constructors

        public FileUpload() { }

        #endregion

        #region Methods

        /// <summary>
        /// The value is written without quotes, so a FileAccept of ".imp" gives "accept=.imp". An
        /// empty but non-null value still gives "accept=".
        /// </summary>
        public string FileAcceptOutput()
        {
            if (FileAccept != null)
                return "accept=" + FileAccept;
            else
                return string.Empty;
        }

        /// <summary>
        /// multiple is a boolean HTML attribute, so its presence alone lets the user pick several
        /// files.
        /// </summary>
        public string MultipleFileOutput()
        {
            if (AllowMultipleFiles)
                return "multiple";
            else
                return string.Empty;
        }

        #endregion
    }
}
