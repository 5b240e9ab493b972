/*
 * Builds the editable grid for the academic-year page, with one row per AcademicYear record and
 * the newest year first. Initialise creates the page panel and this grid. Saving a row raises
 * PostSave, which marks the academic-year cache expired so later reads pick up the change.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    /// <summary>
    /// The Manage/AcademicYear page: the academic years and whether each is offered to users.
    /// </summary>
    public class AcademicYearViewModel
    {
        public Grid GridAcademicYear { get; set; }

        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Call this before the page is rendered; until then both properties are null.
        /// </summary>
        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            this.GridAcademicYear = CreateGridAcademicYear();
        }

        public static Grid CreateGridAcademicYear()
        {
            List<GridColumn> gridColumns = new List<GridColumn>()
            {
                new GridColumn() { ColumnID = "AcademicYearID", ColumnName = "Academic Year", Width = 4 },
                new GridColumn() { ColumnID = "Visible", ColumnName = "Visible", Width = 2 },
            };

            var grid = new Grid
            {
                HasAddNewButton = false,
                HasFilter = false,
                HasPager = true,
                IsEditable = true,
                Title = "Academic Years",
                ID = "GridAcademicYear",
                DataListName = "AcademicYearView",
                PrimaryKeyColumn = "ID",
                MethodController = "Manage",
                MethodLoad = "GridAcademicYear",
                SQLQueryLoad = "SELECT * FROM AcademicYear ORDER BY AcademicYearID DESC",
                GridColumns = gridColumns,
                GridButtons = new List<GridButton>()
            };
            // Visibility is cached with the years, so the cache is refreshed after a save.
            grid.PostSave += (ref Grid g, baseView row) => new CacheAcademicYear().SetCacheExpired();
            // Called last, once the columns, queries and save handler are set. AcademicYearView is
            // the row type, and both column IDs name its properties.
            grid.InitialiseGrid<AcademicYearView>();
            return grid;
        }
    }

    /// <summary>
    /// ID is the key the grid saves by, as named in PrimaryKeyColumn. AcademicYearID is the year
    /// text shown in the grid. The two overrides report that these rows have no created or
    /// last-modified audit columns.
    /// </summary>
    public class AcademicYearView : baseView
    {
        [Required]
        public int ID { get; set; }

        /// <summary>
        /// Validation rejects an empty value or one longer than 5 characters.
        /// </summary>
        [StringLength(5), Required]
        public string AcademicYearID { get; set; }

        public bool Visible { get; set; }

        public override bool HasCreatedColumns { get { return false; } }

        public override bool HasLastModifiedColumns { get { return false; } }
    }
}
