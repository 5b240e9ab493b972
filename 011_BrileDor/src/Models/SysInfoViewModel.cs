/*
 * Gathers system details for a read-only display: screen size, versions, build type, connection
 * and authentication details, trace settings, timeouts and session text. Every property is a
 * string marked Editable(false) with a Display label. Views therefore show each value as labelled
 * read-only text. No logic runs here, and each value is whatever the caller assigns.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Reflection;

namespace BrileDor.Models
{
    public class SysInfoViewModel
    {
        /// <summary>
        /// ScreenSize is plain text; nothing here measures it or checks its form.
        /// </summary>
        [Display(Name = "Screen Size"), DataType(DataType.Text)]
        [Editable(false)]
        public string ScreenSize { get; set; }

        /// <summary>
        /// The version strings are not parsed, so they show in whatever form the caller writes
        /// them.
        /// </summary>
        [Display(Name = "Product Version"), DataType(DataType.Text)]
        [Editable(false)]
        public string ProductVersion { get; set; }

        [Display(Name = "Assembly Version"), DataType(DataType.Text)]
        [Editable(false)]
        public string AssemblyVersion { get; set; }

        [Display(Name = "Build Type"), DataType(DataType.Text)]
        [Editable(false)]
        public string BuildType { get; set; }

        [Display(Name = "Connection Server"), DataType(DataType.Text)]
        [Editable(false)]
        public string ConnectionServer { get; set; }

        [Display(Name = "Connection Database"), DataType(DataType.Text)]
        [Editable(false)]
        public string ConnectionDatabase { get; set; }

        [Display(Name = "Database Options"), DataType(DataType.Text)]
        [Editable(false)]
        public string DatabaseOptions { get; set; }

        /// <summary>
        /// ConnectionTrusted is a string rather than a bool, so it shows whatever wording the
        /// caller supplies.
        /// </summary>
        [Display(Name = "Trusted Connection"), DataType(DataType.Text)]
        [Editable(false)]
        public string ConnectionTrusted { get; set; }

        [Display(Name = "Connection User"), DataType(DataType.Text)]
        [Editable(false)]
        public string ConnectionUser { get; set; }

        [Display(Name = "Authentication Mode"), DataType(DataType.Text)]
        [Editable(false)]
        public string AuthMode { get; set; }

        [Display(Name = "Trace Type"), DataType(DataType.Text)]
        [Editable(false)]
        public string TraceType { get; set; }

        [Display(Name = "Trace Location"), DataType(DataType.Text)]
        [Editable(false)]
        public string TraceLocation { get; set; }

        /// <summary>
        /// Units appear only in the labels. A value of "30" in TimeoutSearch reads as 30 seconds
        /// only because of its label, and nothing here converts or checks the number.
        /// </summary>
        [Display(Name = "Keep  Trace Files (days)"), DataType(DataType.Text)]
        [Editable(false)]
        public string TraceKeep { get; set; }

        [Display(Name = "Search Timeout (secs)"), DataType(DataType.Text)]
        [Editable(false)]
        public string TimeoutSearch { get; set; }

        [Display(Name = "Save Timeout (secs)"), DataType(DataType.Text)]
        [Editable(false)]
        public string TimeoutSave { get; set; }

        [Display(Name = "Load Timeout (secs)"), DataType(DataType.Text)]
        [Editable(false)]
        public string TimeoutLoad { get; set; }

        /// <summary>
        /// The inactivity and session timeouts are both labelled in minutes, unlike the search,
        /// save and load timeouts above, which are labelled in seconds.
        /// </summary>
        [Display(Name = "Website Inactivity Timeout (mins)"), DataType(DataType.Text)]
        [Editable(false)]
        public string TimeoutInactivity { get; set; }

        [Display(Name = "Http Session Timeout (mins)"), DataType(DataType.Text)]
        [Editable(false)]
        public string SessionTimeout { get; set; }

        /// <summary>
        /// SessionDetails and InfoMsg are free text with no length or format limit set here.
        /// </summary>
        [Display(Name = "Session Details"), DataType(DataType.Text)]
        [Editable(false)]
        public string SessionDetails { get; set; }

        [Display(Name = "Info Message"), DataType(DataType.Text)]
        [Editable(false)]
        public string InfoMsg { get; set; }
    }
}
