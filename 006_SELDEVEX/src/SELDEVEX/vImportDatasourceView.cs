/*
 * Holds one import data source's connection details: the server, the database, an optional user
 * name and password, and a Windows authentication flag, plus a nullable count of data sources in
 * use.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vImportDatasourceView : baseView
    {
        [Required]
        public int ImportDatasourceID { get; set; }

        [Required]
        [StringLength(50)]
        public string Server { get; set; }

        [Required]
        [StringLength(128)]
        public string DatabaseName { get; set; }

        [StringLength(50)]
        public string Username { get; set; }

        [StringLength(200)]
        public string Password { get; set; }

        [Required]
        public bool WindowsAuthentication { get; set; }

        public int? CountOfDatasourcesInUse { get; set; }
    }
}
