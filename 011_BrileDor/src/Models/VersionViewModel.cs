/*
 * Holds the four numeric parts of a version: major, minor, build and revision.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class VersionViewModel
    {
        public int MajorVersion { get; set; }
        public int MinorVersion { get; set; }
        public int BuildVersion { get; set; }
        public int RevisionVersion { get; set; }
    }
}
