/*
 * Builds a read-only, paged and filterable grid of attachments created in the academic year being
 * viewed, then adjusts its two row buttons for each row. CreateGridResourceExplorer sets up the
 * columns, buttons, SQL query and year parameter. It attaches DownloadAttachment to the grid's
 * Command event and GridResourceExplorer_RowCreating to RowCreating, then calls InitialiseGrid
 * with AttachmentView as the row type. The Download and Link buttons are single objects held by
 * the grid and shared by all rows. The row handler therefore rewrites their visibility, URL and
 * parameters each time, and anything it does not reset carries over to the next row. Initialise
 * stores a new page panel and the built grid on the view model.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using SELDEVEX;

namespace CollegeLive
{
    public class ResourceExplorerViewModel
    {
        public Grid GridDocument { get; set; }
        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            PagePanel = new PagePanel();
            GridDocument = CreateGridResourceExplorer();
        }

        /// <summary>
        /// Static so the grid can be built without a view model instance. Each call creates a new
        /// grid with its own button objects and handlers.
        /// </summary>
        public static Grid CreateGridResourceExplorer()
        {
            Grid grid = new Grid();
            List<GridColumn> Columns = new List<GridColumn>();
            List<GridButton> Buttons = new List<GridButton>();

            Columns.Add(new GridColumn { ColumnName = "Created By", ColumnID = "CreatedBy", Width = 2});
            Columns.Add(new GridColumn { ColumnName = "Created Date", ColumnID = "CreatedDate", Width = 1 });
            Columns.Add(new GridColumn { ColumnName = "Type", ColumnID = "TableName", Width = 2 });
            Columns.Add(new GridColumn { ColumnName = "ID", ColumnID = "ForeignKeyID", Width = 1, Tooltip="The identifier of the record which the document relates to e.g. observation or scheme of work." });
            Columns.Add(new GridColumn { ColumnName = "Description", ColumnID = "AttachmentDescription", Width = 3 });
            Columns.Add(new GridColumn { ColumnName = "File Name", ColumnID = "FileName", Width = 2});

            grid.HasAddNewButton = false;
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Command, CommandName = "Download", ToolTip = "Click to download attachment", ButtonClass = "glyphicon-download-alt" });
            // Starts out linking by ForeignKeyID. The row handler later switches the URL,
            // parameter name and extra parameters to suit each row's TableName.
            Buttons.Add(new GridButton { ButtonType = GridButton.buttonType.Link, CommandName = "Link", URLParameter = "ForeignKeyID", ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to go to the record relating to the document.", URLOpenInNewTab = true });
            grid.AddNewPopUpFile = "~/Views/Shared/AttachmentGridDetail.cshtml";
            grid.HasPager = true;
            grid.IsEditable = false;
            grid.HasFilter = true;
            grid.PagerRowsPerPage = 20;
            grid.HasExportPDFButton = true;
            grid.HasExportExcelButton = true;
            grid.HasColumnHeader = true;
            grid.Title = "Resources";
            grid.ID = "GridResourceExplorer";
            grid.DataListName = "AttachmentView";
            grid.PrimaryKeyColumn = "AttachmentID";
            grid.MethodController = "Manage";
            grid.MethodLoad = "GridResourceExplorer";
            // dbo.AcademicYearCode is applied to each CreatedDate so only attachments from the
            // viewed year are returned, with the highest AttachmentID first. The constant 0 AS
            // LinkAttachmentID gives every row that field, which the row handler later fills for
            // lesson plan activity rows.
            grid.SQLQueryLoad = "SELECT AttachmentID, TableName, ForeignKeyID, AttachmentDescription, 0 AS LinkAttachmentID, " +
                "FileName, CreatedBy, CreatedDate FROM Attachment WHERE dbo.AcademicYearCode(CreatedDate) = @AcademicYearCode " +
                "ORDER BY AttachmentID DESC";
            grid.SQLQueryParameters = new List<QueryParameter>();
            // The year code is read from the current URL when the grid is built, so the grid
            // follows the year being viewed.
            grid.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char });
            grid.GridButtonWidth = "1";
            grid.AllowHTML = true;
            grid.GridColumns = Columns;
            grid.GridButtons = Buttons;
            // The Command handler receives every command from the grid and filters for Download
            // itself.
            grid.Command += DownloadAttachment;
            grid.RowCreating += GridResourceExplorer_RowCreating;
            grid.InitialiseGrid<AttachmentView>();

            return grid;
        }

        /// <summary>
        /// Acts only on the Download command. It adds the row's AttachmentID as the RecordID
        /// parameter to MethodController + "/DownLoadAttachment" and server-transfers there, e.g.
        /// controller Manage and ID 42 give Manage/DownLoadAttachment with RecordID 42.
        /// </summary>
        private static void DownloadAttachment(Grid grid, baseView row, string CommandName)
        {
            if (CommandName == "Download")
            {
                AttachmentView attachmentView = (AttachmentView)row;
                URLHelper.ServerTransfer(URLHelper.AddParameter(grid.MethodController + "/DownLoadAttachment", new URLParameter { ParameterName = "RecordID", ParameterValue = attachmentView.AttachmentID.ToString() }));
            }

        }



        /// <summary>
        /// Called once per row with the shared grid. It sets Download visibility from the file
        /// name, chooses the link target from TableName, and leaves AttachmentDescription
        /// HTML-encoded, with a leading web address turned into an anchor.
        /// </summary>
        private static void GridResourceExplorer_RowCreating(ref Grid grid, ref baseView Row)
        {
            AttachmentView attachmentView = (AttachmentView)Row;

            //Check if the filename is blank. If it is then hide the download button.
            if (attachmentView.FileName == null)
            {
                foreach (GridButton gridbutton in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Command))
                {
                    //The download button will stay hidden unless it is reactivated between attachment records.
                    gridbutton.IsVisible = false;
                }
            }
            else
            {
                // Download is shown again here because a previous row with no file name may have
                // hidden the shared button.
                foreach (GridButton gridbutton in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Command))
                {
                    gridbutton.IsVisible = true;
                }
            }


            // The link is made visible at the start of every row, so a row that hid it (a
            // WallPost, or a lesson plan activity with no parent) does not hide it for the rows
            // after.
            grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().IsVisible = true;


            // A lesson plan activity attachment links to its parent lesson plan rather than to the
            // activity. The parent ID is looked up by ForeignKeyID and stored in LinkAttachmentID,
            // which this button now uses as its URL parameter.
            if (attachmentView.TableName == "LessonPlanActivity")
            {
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URL = "LessonPlan\\LessonPlanDetail";
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URLParameter = "LinkAttachmentID";

                DataHelper dataHelper = new DataHelper();
                dataHelper.SQLQuery = "SELECT LessonPlanID FROM LessonPlanActivity WHERE LessonPlanActivityID = @LessonPlanActivityID";
                dataHelper.AddParameter("LessonPlanActivityID", attachmentView.ForeignKeyID, System.Data.SqlDbType.Int);
                String id = dataHelper.ExecuteScalar();

                // An empty scalar means no matching activity row was found, so the link is hidden
                // because there is no lesson plan to open.
                if (!String.IsNullOrEmpty(id))
                {
                    attachmentView.LinkAttachmentID = Int32.Parse(id);
                    grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().IsVisible = true;

                }
                else
                {
                    grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().IsVisible = false;
                }

                // A new dictionary replaces any left from an earlier row so that parameters do not
                // pile up, and Tab=Content is added to the link.
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().ExtraLinkParameters = new Dictionary<string, string>();
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().ExtraLinkParameters.Add("Tab", "Content");
            }
            else if (attachmentView.TableName == "Action")
            {
                // Action attachments open the action selection page on its AllAction tab, passing
                // ForeignKeyID. The URL parameter is reset because a lesson plan row may have
                // changed it.
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().ExtraLinkParameters = new Dictionary<string, string>();
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().ExtraLinkParameters.Add("Tab", "AllAction");
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URLParameter = "ForeignKeyID";
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URL = "Search\\ActionSelection";
            }
            else if (attachmentView.TableName == "WallPost")
            {
                // Wall post attachments get no link. The other button settings are left as they
                // are, since the button is hidden.
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().IsVisible = false;
            }
            else
            {
                // Any other table links to a detail page named after the table, e.g. TableName
                // Observation gives Observation\ObservationDetail with ForeignKeyID. Extra
                // parameters from earlier rows are cleared.
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().ExtraLinkParameters = null;
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URLParameter = "ForeignKeyID";
                grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Link).FirstOrDefault().URL = attachmentView.TableName + "\\" + attachmentView.TableName + "Detail";
            }

            // Only a description that begins with http gets a link. Because of StartsWith, start
            // is always 0 here.
            if (attachmentView.AttachmentDescription.StartsWith("http"))
            {
                //Add a link to any http processed.
                int start = attachmentView.AttachmentDescription.IndexOf("http");
                // The link ends at the first space. If there is none, end becomes the full length
                // and the whole description is the link.
                int end = attachmentView.AttachmentDescription.IndexOf(" ", start);
                if (end == -1) { end = attachmentView.AttachmentDescription.Length; }
                String link = attachmentView.AttachmentDescription.Substring(start, end - start);
                String encodedLink = HttpUtility.HtmlEncode(link);
                String replaceLink = "<a target='_blank' href='" + encodedLink + "'>" + encodedLink + "</a>";
                attachmentView.AttachmentDescription = String.Join(replaceLink,
                    attachmentView.AttachmentDescription.Split(new[] { link }, StringSplitOptions.None)
                        .Select(part => HttpUtility.HtmlEncode(part)));
            }
            else
            {
                // Descriptions without a leading link are encoded in full, so after this method
                // only a generated anchor is left as markup. The grid is built with AllowHTML
                // true.
                attachmentView.AttachmentDescription = HttpUtility.HtmlEncode(attachmentView.AttachmentDescription);
            }
        }
    }
}
