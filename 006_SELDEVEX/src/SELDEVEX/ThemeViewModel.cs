/*
 * Sets up the Theme management grid and the theme drop-down. CreateGridTheme defines the columns,
 * a Delete and a Link button and the grid settings, wires two row events, then initialises the
 * grid with ThemeView rows. Initialise pairs that grid with an empty page panel. The row event
 * hides Delete for the default theme, and the save event swaps in a freshly built grid.
 */
using System.Collections.Generic;
using System.Linq;

namespace SELDEVEX {
    public class ThemeViewModel {

        public Grid GridTheme { get; set; }

        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Initialise the Theme ViewModel (load default values)
        /// </summary>
        public void Initialise() {
            //Set up the Page Panel
            this.PagePanel = new PagePanel {
            };

            this.GridTheme = CreateGridTheme();
        }

        public static Grid CreateGridTheme() {
            // The widths add up to 11. ThemeCopyID is still a listed column though its width is 0.
            List<GridColumn> gridColumns = new List<GridColumn>() {
                new GridColumn()
                {
                    ColumnID = "ThemeName",
                    ColumnName = "Name",
                    Width = 4
                },
                new GridColumn()
                {
                    ColumnID = "ThemeDescription",
                    ColumnName = "Description",
                    Width = 6
                },
                new GridColumn()
                {
                    ColumnID = "ThemeIsDefault",
                    ColumnName = "Is Default",
                    Width = 1
                },
                new GridColumn()
                {
                    ColumnID = "ThemeCopyID",
                    ColumnName = "ThemeCopyID",
                    Width = 0
                }
            };

            // The Delete button's visibility is not set here, because GridTheme_RowCreating sets
            // it for each row.
            List<GridButton> gridButtons = new List<GridButton>() {
                    new GridButton() {
                    ButtonType = GridButton.buttonType.Delete,
                        CommandName = "Delete"
                    },
                    new GridButton() {
                     ButtonType = GridButton.buttonType.Link,
                        CommandName = "Link",
                        URL = "Manage/ThemeDetail",
                        ButtonClass = "glyphicon-option-horizontal",
                        ToolTip = "Click to see more details of the Theme"
                }
            };

            // ThemeID is the key column even though it is not among the listed columns.
            var gridThemes = new Grid
            {
                HasAddNewButton = true,
                AddNewPopUpFile = "~/Views/Manage/ThemeGridDetail.cshtml",
                AddNewDetailsURL = "Manage/ThemeDetail",
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                Title = "Themes",
                ID = "GridTheme",
                DataListName = "ThemeView",
                PrimaryKeyColumn = "ThemeID",
                MethodController = "Manage",
                MethodLoad = "GridTheme",
                SQLQueryLoad = "SELECT * FROM Theme",
                GridColumns = gridColumns,
                GridButtons = gridButtons
            };

            // The handlers are attached before InitialiseGrid<ThemeView>, so any rows built during
            // initialisation already pass through them.
            gridThemes.RowCreating += GridTheme_RowCreating;
            gridThemes.PostSave += GridTheme_PostSave;
            gridThemes.InitialiseGrid<ThemeView>();
            return gridThemes;
        }

        private static void GridTheme_PostSave(ref Grid grid, baseView row) {
            // Replaces the caller's grid through the ref parameter with a newly built one, so
            // after a save the grid, its handlers and its query are set up from scratch.
            grid = CreateGridTheme();
        }

        /// <summary>
        /// Show / hide the Delete Button depending on whether the theme can be deleted.
        /// </summary>
        /// <param name="grid"></param>
        /// <param name="Row"></param>
        private static void GridTheme_RowCreating(ref Grid grid, ref baseView Row) {
            // A theme named Default, or one flagged as default, cannot be deleted. The same
            // GridButton objects serve every row, so visibility is set both ways each time;
            // otherwise a Delete hidden for one row would stay hidden for the rows after it.
            if (((ThemeView)Row).ThemeName == "Default" || ((ThemeView)Row).ThemeIsDefault) {
                foreach (GridButton g in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Delete)) {
                    g.IsVisible = false;
                }
            }
            else {
                foreach (GridButton g in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Delete)) {
                    g.IsVisible = true;
                }
            }
        }

        public static DropDownList LoadDDLThemeCopy() {
            // Lists every theme, with ThemeID and ThemeName aliased to the DataValue and DataText
            // names.
            return new DropDownList {
                LoadController = "Manage",
                LoadAction = "LoadDDLThemeCopy",
                SQLQuery = "SELECT ThemeID AS DataValue, ThemeName AS DataText FROM Theme"
            };
        }
    }
}
