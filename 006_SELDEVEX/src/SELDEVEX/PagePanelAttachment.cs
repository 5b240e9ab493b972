/*
 * Configures the shared Grid component to list, delete and download rows of the Attachment table
 * that belong to one parent record, and handles the upload post that creates those rows.
 * GenerateGrid builds the grid from the configuration properties and wires four handlers: Command
 * handles the download and add-another commands, PreSave stops the grid's own save, PreDelete
 * handles linked attachments, and RowCreating adjusts each row before display. Rows are matched by
 * TableName together with either a nonzero ForeignKeyID or the TemporaryGUID, so attachments can
 * be gathered before the parent record has an ID. SaveAttachment is static and reads the posted
 * form and files directly from the current request.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.Mvc;


namespace SELDEVEX
{
    public class PagePanelAttachment
    {
        public string TableName { get; set; }

        public string MethodController { get; set; }

        public string MethodLoad { get; set; }

        public string HiddenVariables { get; set; }

        public string PostEditJSFunction { get; set; }

        public Grid GridAttachment { get; set; }

        /// <summary>
        /// Groups attachments for a parent record that has no ID yet. The value is also passed to
        /// the page's JavaScript after each submit.
        /// </summary>
        public Guid? TemporaryGUID { get; set; }

        public string PostBackSelector { get; set; }


        #region Configuration Options
        public bool _CanEdit = true;
        public bool CanEdit
        {
            get { return _CanEdit; }
            set
            {
                _CanEdit = value;
            }
        }

        string _GridTitle = "Attachments";
        public string GridTitle
        {
            get { return _GridTitle; }
            set { _GridTitle = value; }
        }

        string _GridID = "GridAttachment";
        public string GridID
        {
            get { return _GridID; }
            set { _GridID = value; }
        }

        int _PagerRowsPerPage = 10;
        public int PagerRowsPerPage
        {
            get { return _PagerRowsPerPage; }
            set { _PagerRowsPerPage = value; }
        }

        /// <summary>
        /// Evaluated when the object is constructed: the record ID from the URL when it is numeric,
        /// otherwise 0.
        /// </summary>
        int _RecordID = CodeLibrary.IsNumeric(URLHelper.RecordID()) ? int.Parse(URLHelper.RecordID()) : 0;
        public int RecordID
        {
            get { return _RecordID; }
            set { _RecordID = value; }
        }
        #endregion


        public void GenerateGrid()
        {
            Grid gridAttachment = new Grid();
            List<GridColumn> GridColumns = new List<GridColumn>();
            // The shown description column is computed in SQLQueryLoad by joining the description
            // and the file name.
            GridColumns.Add(new GridColumn { ColumnName = "Description (File Name)", ColumnID = "DescriptionWithFileName", Width = 8 });
            GridColumns.Add(new GridColumn { ColumnName = "File Name", ColumnID = "FileName", Width = 0 });
            GridColumns.Add(new GridColumn { ColumnName = "TableName", ColumnID = "TableName", Width = 0 });

            List<GridButton> GridButtons = new List<GridButton>();
            // The Delete button and the add-new button exist only when CanEdit is true. The
            // Download command button below is added in either case.
            if (CanEdit)
            {
                GridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
                gridAttachment.HasAddNewButton = true;
            }
            else
            {
                gridAttachment.HasAddNewButton = false;
            }

            GridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Command, CommandName = "Download", ToolTip = "Click to download attachment", ButtonClass = "glyphicon-download-alt" });
            gridAttachment.AddNewPopUpFile = "~/Views/Shared/AttachmentGridDetail.cshtml";
            gridAttachment.HasPager = true;
            gridAttachment.IsEditable = true;
            gridAttachment.PagerRowsPerPage = PagerRowsPerPage;
            gridAttachment.HasExportPDFButton = false;
            gridAttachment.HasExportExcelButton = false;
            gridAttachment.HasColumnHeader = true;
            gridAttachment.Title = GridTitle;
            gridAttachment.ID = GridID;
            gridAttachment.DataListName = "AttachmentView";
            gridAttachment.PrimaryKeyColumn = "AttachmentID";
            gridAttachment.MethodController = MethodController;
            gridAttachment.MethodLoad = MethodLoad;
            gridAttachment.HiddenVariables = HiddenVariables;
            gridAttachment.PostBackSelector = PostBackSelector;
            // The description shows as "Report (a.pdf)" when FileName is set, and as just "Report"
            // when it is null. A ForeignKeyID of 0 never matches, so rows for records that are not
            // yet saved are found only through TemporaryGUID.
            gridAttachment.SQLQueryLoad = "SELECT AttachmentID, FileName, TableName, AttachmentDescription + CASE WHEN FileName IS NOT NULL THEN + ' (' + FileName + ')' ELSE '' END AS DescriptionWithFileName FROM Attachment WHERE TableName = @TableName"
                                        + " AND ((ForeignKeyID = @RecordID AND ForeignKeyID <> 0) OR (TemporaryGUID = @TemporaryGUID AND TemporaryGUID <> '00000000-0000-0000-0000-000000000000'))";
            gridAttachment.SQLQuerySave = "SELECT * FROM Attachment WHERE TableName = @TableName AND ForeignKeyID = @RecordID";
            // With no TemporaryGUID, a freshly generated Guid is passed, which cannot equal any
            // stored value, so only the RecordID branch of the query can match.
            gridAttachment.SQLQueryParameters = new List<QueryParameter> { new QueryParameter { Tag = "RecordID", ReplaceValue = RecordID, DataType = SqlDbType.Int },
                                                                           new QueryParameter { Tag = "TemporaryGUID", ReplaceValue = TemporaryGUID.HasValue ? TemporaryGUID : Guid.NewGuid(), DataType = SqlDbType.UniqueIdentifier },
                                                                           new QueryParameter { Tag = "TableName", ReplaceValue = TableName, DataType = SqlDbType.NVarChar } };
            gridAttachment.GridButtonWidth = "4";
            gridAttachment.AllowHTML = true;
            gridAttachment.GridColumns = GridColumns;
            gridAttachment.GridButtons = GridButtons;
            // Wires the handlers that are defined below.
            gridAttachment.Command += DownloadAttachment;
            gridAttachment.PreSave += GridAttachment_PreSave;
            gridAttachment.PreDelete += GridAttachment_PreDelete;
            gridAttachment.RowCreating += GridAttachment_RowCreating;
            // After a submit, the script calls the page's SetHiddenFields, if one exists, with the
            // table name, the record ID and the temporary GUID. It closes the popup when the Save
            // button was pressed, then runs PostEditJSFunction.
            gridAttachment.PostSubmitJSFunction = "if (typeof SetHiddenFields === 'function'){ SetHiddenFields('" + TableName + "','" + RecordID.ToString() + "','"
                                                                                                                + TemporaryGUID.ToString() + "')};"
                                                + "if($(button).val() == 'Save'){ClosePopup(); RemoveValidationOnClose();};" + PostEditJSFunction;
            // Runs last so that it sees the completed configuration and handlers.
            gridAttachment.InitialiseGrid<AttachmentView>();
            GridAttachment = gridAttachment;
        }

        /// <summary>
        /// When other attachments point to this one through LinkAttachmentID, the row is kept but
        /// detached: its ForeignKeyID is set to -1, so the RecordID condition no longer lists it.
        /// The grid's own delete is then cancelled. When no links exist, the method returns early
        /// and the normal delete goes ahead.
        /// </summary>
        private void GridAttachment_PreDelete(ref Grid grid, baseView row, string ButtonCommandName, ref bool ContinueDelete)
        {
            int AttachmentID = ((AttachmentView)row).AttachmentID;
            DataHelper SQLHelper = new DataHelper();
            SQLHelper.SQLQuery = "Select COUNT(AttachmentID) AS CountOfAttachments FROM Attachment WHERE LinkAttachmentID = @AttachmentID";
            SQLHelper.AddParameter("AttachmentID", AttachmentID, SqlDbType.Int);
            if (SQLHelper.ExecuteScalar() == "0") return;

            // The AttachmentID parameter added above is still on SQLHelper, so this query reuses
            // it.
            SQLHelper.SQLQuery = "SELECT * FROM Attachment WHERE AttachmentID = @AttachmentID";
            AttachmentView LinkAttachment = SQLHelper.CreateRecord<AttachmentView>();
            LinkAttachment.ForeignKeyID = -1;
            SQLHelper.UpdateTable(LinkAttachment, "AttachmentID");

            ContinueDelete = false;

            Grid currentGrid = grid;
            // The row is removed from the in-memory filtered list by hand, because the grid's
            // delete did not run. The primary key is read through reflection.
            int RowIndex = grid.DataListFilter.FindIndex(a => a.GetType().GetProperty(currentGrid.PrimaryKeyColumn).GetValue(a, null).ToString() == AttachmentID.ToString());
            if (RowIndex >= 0)
                grid.DataListFilter.RemoveAt(RowIndex);
            // Steps back one page when the removed row was the only row on the last page. Example
            // with 10 rows per page: 11 rows, removing index 10 leaves 10 rows, and 10 >= 10 with
            // 10 % 10 == 0, so the current page drops by one.
            if (RowIndex >= grid.DataListFilter.Count() && grid.DataListFilter.Count() > 0 && RowIndex % grid.PagerRowsPerPage == 0)
                grid.PagerCurrentPage -= 1;

            MessageViewer messageViewer = new MessageViewer();
            messageViewer.MessageText = "Data Successfully Deleted . ";
            messageViewer.MessageType = MessageViewer.messageType.success;
            grid.MessageViewer = messageViewer;
        }

        private static void GridAttachment_PreSave(ref Grid grid, baseView DataView, ref bool ContinueSave)
        {
            // Always cancels the grid's save, so rows are never written through SQLQuerySave.
            ContinueSave = false;
        }


        private static void GridAttachment_RowCreating(ref Grid grid, ref baseView Row)
        {
            // The same GridButton objects serve every row, so visibility is set explicitly in both
            // branches. Command buttons, including Download, are hidden for rows that have no
            // file.
            AttachmentView attachment = (AttachmentView)Row;
            if (attachment.FileName == null)
            {
                foreach (GridButton button in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Command))
                {
                    button.IsVisible = false;
                }
            }
            else
            {
                foreach (GridButton button in grid.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Command))
                {
                    button.IsVisible = true;
                }
            }

            string description = attachment.DescriptionWithFileName;
            // Encoded because the grid renders HTML (AllowHTML is true). The raw text is kept to
            // find the link.
            attachment.DescriptionWithFileName = HttpUtility.HtmlEncode(description);

            // When the description starts with "http", everything up to the first space, or the
            // whole string if there is no space, becomes a link that opens in a new tab. The link
            // text is encoded the same way as the description, so Replace finds it inside the
            // encoded string.
            if (description.StartsWith("http"))
            {
                int startPos = description.IndexOf("http");
                int endPos = description.IndexOf(" ", startPos);
                if (endPos == -1)
                    endPos = description.Length;
                string fullLink = HttpUtility.HtmlEncode(description.Substring(startPos, endPos - startPos));
                string htmlLink = "<a target='_blank' href='" + fullLink + "'>" + fullLink + "</a>";

                attachment.DescriptionWithFileName = attachment.DescriptionWithFileName.Replace(fullLink, htmlLink);
            }
        }


        /// <summary>
        /// This method loops through the files trying to save them to the database
        /// </summary>
        public static void SaveAttachment()
        {
            // Advances once for every posted entry, empty ones included, so Files[FileIndex] stays
            // in step with the key being enumerated.
            int FileIndex = 0;
            //Checks whether any files are attached
            if (HttpContext.Current.Request.Files.Count == 0)
            {
                //If not, creates a new entry in the database
                AttachmentView attachment = new AttachmentView();
                attachment.TableName = URLHelper.GetRequestValue("TableName");
                // int.Parse throws if ForeignKeyID is missing or not numeric.
                attachment.ForeignKeyID = int.Parse(URLHelper.GetRequestValue("ForeignKeyID"));
                attachment.AttachmentDescription = URLHelper.GetRequestValue("AttachmentDescription");
                if (!string.IsNullOrEmpty(URLHelper.GetRequestValue("TemporaryGUID"))) attachment.TemporaryGUID = Guid.Parse(URLHelper.GetRequestValue("TemporaryGUID"));
                DataHelper SQLHelper = new DataHelper();
                // "WHERE 1=0" returns the table's columns with no rows, so UpdateTable works from
                // an empty set with the right layout.
                SQLHelper.SQLQuery = "SELECT * FROM Attachment WHERE 1=0";
                SQLHelper.UpdateTable(attachment, "AttachmentID");
            }
            foreach (string file in HttpContext.Current.Request.Files)
            {
                var hpf = HttpContext.Current.Request.Files[file] as HttpPostedFile;
                // Checks if the file is greater than 0, solves error if you post with no content
                if (hpf != null && hpf.ContentLength > 0)
                {
                    // Saves the attachment to the database
                    using (BinaryReader br = new BinaryReader(HttpContext.Current.Request.Files[FileIndex].InputStream))
                    {
                        AttachmentView attachment = new AttachmentView();
                        attachment.TableName = URLHelper.GetRequestValue("TableName");
                        attachment.ForeignKeyID = int.Parse(URLHelper.GetRequestValue("ForeignKeyID"));
                        // Keeps only the text after the last backslash, so "C:\docs\a.pdf" becomes
                        // "a.pdf".
                        attachment.FileName = hpf.FileName.Split('\\').Last();
                        attachment.AttachmentDescription = URLHelper.GetRequestValue("AttachmentDescription");
                        if (!string.IsNullOrEmpty(URLHelper.GetRequestValue("TemporaryGUID"))) attachment.TemporaryGUID = Guid.Parse(URLHelper.GetRequestValue("TemporaryGUID"));
                        // Reads exactly ContentLength bytes from the upload stream into the stored
                        // document.
                        attachment.AttachmentDocument = br.ReadBytes(HttpContext.Current.Request.Files[FileIndex].ContentLength);
                        DataHelper SQLHelper = new DataHelper();
                        SQLHelper.SQLQuery = "SELECT * FROM Attachment WHERE 1=0";
                        SQLHelper.UpdateTable(attachment, "AttachmentID");
                    }
                }
                FileIndex++;
            }
        }

        /// <summary>
        /// "Download" transfers the request to the controller's DownLoadAttachment action with
        /// RecordID set to the row's AttachmentID. "AddAnother" switches the popup to add mode with
        /// a new empty row, whose type is built by reflection from DataListNamespace and
        /// DataListName.
        /// </summary>
        private void DownloadAttachment(Grid grid, baseView row, string CommandName)
        {
            if (CommandName == "Download")
            {
                AttachmentView attachment = (AttachmentView)row;
                URLHelper.ServerTransfer(URLHelper.AddParameter(grid.MethodController + "/DownLoadAttachment", new URLParameter { ParameterName = "RecordID", ParameterValue = attachment.AttachmentID.ToString() }));
            }

            if (CommandName == "AddAnother")
            {
                grid.GridPopUpMode = Grid.PopUpMode.Add;
                baseView PopUpData = (baseView)Activator.CreateInstance(Type.GetType(grid.DataListNamespace + "." + grid.DataListName));
                grid.PopUpData = PopUpData;
            }
        }

    }
}
