/*
 * Builds a PDF form in memory with iTextSharp, laid out top to bottom in a single column of static
 * text labels and interactive form fields (text boxes, combo and list boxes, check boxes and radio
 * groups). Every method shares one vertical cursor, WritePosition, which is measured downward from
 * the top edge of the page. Each Add or Create call draws at the cursor and then advances it by
 * the element's height plus SpaceBetweenNewLines. NewPageCheck starts a new page and resets the
 * cursor when the next element would not fit. Call InitialiseDocument first, then any number of
 * Add methods, then FinaliseDocument, which closes the document and hands the buffered bytes and
 * FileName to CodeLibrary.DownloadFile.
 */
using iTextSharp.text;
using iTextSharp.text.pdf;
using System.IO;

namespace SELDEVEX
{
    public class PDFCreator
    {
        /// <summary>
        /// Sizes are in PDF points, which are 1/72 inch, as iTextSharp uses for all coordinates.
        /// </summary>
        int _LabelFontSize = 12;
        int _HeaderFontSize = 14;
        int _MarginWidth = 10;
        /// <summary>
        /// Vertical gap in points added after every element, and also subtracted as a reserve in
        /// NewPageCheck.
        /// </summary>
        int SpaceBetweenNewLines = 4;

        public int LabelFontSize
        {
            get { return _LabelFontSize; }
            set { _LabelFontSize = value; }
        }

        public int HeaderFontSize
        {
            get { return _HeaderFontSize; }
            set { _HeaderFontSize = value; }
        }

        public int MarginWidth
        {
            get { return _MarginWidth; }
            set { _MarginWidth = value; }
        }

        public string FileName { get; set; }

        private Document doc { get; set; }
        private PdfWriter writer { get; set; }
        private MemoryStream mem { get; set; }
        /// <summary>
        /// Distance from the top edge of the page down to where the next element starts. PDF y
        /// values grow upward, so drawing code converts it with PageSize.Height - WritePosition.
        /// </summary>
        private float WritePosition { get; set; }

        public void InitialiseDocument()
        {
            // The same MarginWidth is used for all four sides of an A4 page (595 x 842 points).
            // Labels and fields are placed at absolute coordinates, so CreateLabel and
            // CreateRectangle also add the margin themselves.
            doc = new Document(PageSize.A4, MarginWidth, MarginWidth, MarginWidth, MarginWidth);
            mem = new MemoryStream();
            // The writer is bound to the document and the memory stream before doc.Open, so every
            // page is written into mem.
            writer = PdfWriter.GetInstance(doc, mem);

            WritePosition = MarginWidth; // Initailly write at very top of page ignoring height of printing label.

            // Open document to write
            doc.Open();
        }

        public void FinaliseDocument()
        {
            // Close must come before mem.ToArray so that the complete PDF is in the buffer.
            // MemoryStream.ToArray still returns the bytes after the stream has been closed.
            doc.Close();
            CodeLibrary.DownloadFile(mem.ToArray(), FileName);
        }

        public void AddHeader(string LabelText)
        {
            // Headers use HeaderFontSize, so with the defaults the cursor moves 14 + 4 = 18
            // points.
            CreateLabel(LabelText, HeaderFontSize, 0);
            WritePosition += HeaderFontSize + SpaceBetweenNewLines;
        }

        public void AddLineBreak()
        {
            // Draws a single space at header size, so it only consumes one header-height row of 18
            // points with the defaults.
            CreateLabel(" ", HeaderFontSize, 0);
            WritePosition += HeaderFontSize + SpaceBetweenNewLines;
        }

        public void AddLabel(string LabelText)
        {
            CreateLabel(LabelText, LabelFontSize, 0);
            WritePosition += LabelFontSize + SpaceBetweenNewLines;
        }

        /// <summary>
        /// Draws one line of text at the cursor without moving it; callers advance WritePosition
        /// afterwards. LabelStartPosition is a percentage of the full page width: with 30, x = 10 +
        /// 0.30 * 595 = 188.5. The baseline sits FontSize below the cursor: with WritePosition 10
        /// and size 12, y = 842 - 10 - 12 = 820.
        /// </summary>
        private void CreateLabel(string LabelText, int FontSize, float LabelStartPosition)
        {
            PdfContentByte cb = writer.DirectContent;
            // The page check runs before BeginText, so a label that would not fit is drawn at the
            // top of the new page.
            NewPageCheck(FontSize);

            cb.BeginText();
            // The font is loaded from a fixed Windows font path on every call, using the CP1252
            // encoding and without embedding it.
            BaseFont bf = BaseFont.CreateFont("c:\\windows\\fonts\\calibri.ttf", BaseFont.CP1252, false);// Font name where the fount file resides and size.
            cb.SetFontAndSize(bf, FontSize);
            cb.SetTextMatrix(MarginWidth + (LabelStartPosition * (float).01 * doc.PageSize.Width), doc.PageSize.Height - WritePosition - FontSize);
            cb.ShowText(LabelText);
            cb.EndText();
        }

        /// <summary>
        /// CreateLabel does not move the cursor, so the label and the box share one row: the label
        /// sits at the left margin and the box starts at TextBoxXAxisStartPosition percent. The
        /// page check up front uses the full box height, for example (12 + 3) * 3 = 45 for three
        /// lines, so the label and its box land on the same page.
        /// </summary>
        public void AddTextBoxWithLabel(string LabelText, string TextBoxName, float TextBoxXAxisStartPosition, float TextBoxWidth, int NumberOfLines, string TextBoxText)
        {
            NewPageCheck((LabelFontSize + 3) * NumberOfLines);
            CreateLabel(LabelText, LabelFontSize, 0);
            CreateTextBox(TextBoxName, TextBoxXAxisStartPosition, TextBoxWidth, NumberOfLines, TextBoxText);
        }

        public void AddTextBox(string TextBoxName, float TextBoxXAxisStartPosition, float TextBoxWidth, float NumberOfLines, string TextBoxText)
        {
            CreateTextBox(TextBoxName, TextBoxXAxisStartPosition, TextBoxWidth, NumberOfLines, TextBoxText);
        }

        /// <summary>
        /// Like AddTextBoxWithLabel, this reserves the control's height in advance (60 points for a
        /// multi-select list, 15 for a combo box with the defaults), so the label and the control
        /// stay on one page.
        /// </summary>
        public void AddDropDownWithLabel(string[] DataValues, string LabelText, string CheckBoxName, float CheckBoxXAxisStartPosition, float CheckBoxWidth, string DefaultText, bool IsMultiSelect)
        {
            NewPageCheck(IsMultiSelect ? LabelFontSize * 5 : LabelFontSize + 3);
            CreateLabel(LabelText, LabelFontSize, 0);
            CreateDropDown(DataValues, CheckBoxName, CheckBoxXAxisStartPosition, CheckBoxWidth, DefaultText, IsMultiSelect);
        }

        public void AddDropDown(string[] DataValues, string CheckBoxName, float CheckBoxXAxisStartPosition, float CheckBoxWidth, string DefaultText, bool IsMultiSelect)
        {
            CreateDropDown(DataValues, CheckBoxName, CheckBoxXAxisStartPosition, CheckBoxWidth, DefaultText, IsMultiSelect);
        }

        /// <summary>
        /// Builds a list box when IsMultiSelect is set and a combo box otherwise. The list box is
        /// five label heights tall (60 points with the defaults), and the combo box is one row of
        /// 15 points.
        /// </summary>
        public void CreateDropDown(string[] DataValues, string CheckBoxName, float CheckBoxXAxisStartPosition, float CheckBoxWidth, string DefaultText, bool IsMultiSelect)
        {
            float ControlHeight;
            if (IsMultiSelect)
            {
                ControlHeight = LabelFontSize * 5;
            }
            else
            {
                ControlHeight = LabelFontSize + 3;
            }

            Rectangle position = CreateRectangle(CheckBoxXAxisStartPosition, CheckBoxWidth, ControlHeight);
            TextField dropDownList = new TextField(writer, position, CheckBoxName);//Text Field Control Name
            dropDownList.BorderColor = new GrayColor(0.2f);

            // An empty entry is put at the front so the first choice is blank. A null DataValues
            // yields a list containing only that blank.
            string[] DataValuesWithBlankString = DataValues == null ? new string[1] : new string[DataValues.Length + 1];
            DataValuesWithBlankString[0] = string.Empty;
            if (DataValues != null) System.Array.Copy(DataValues, 0, DataValuesWithBlankString, 1, DataValues.Length);
            // Because of the leading blank, a match is found at one more than its position in
            // DataValues. FindIndex returns -1 when no entry equals DefaultText.
            int Index = System.Array.FindIndex(DataValuesWithBlankString, delegate (string w) { return w == DefaultText; });
            dropDownList.Choices = DataValuesWithBlankString;
            dropDownList.ChoiceSelection = Index;

            if (IsMultiSelect)
            {
                // MULTISELECT with GetListField gives a scrolling list. The else branch uses EDIT
                // with GetComboField, which gives a drop-down that also accepts typed text.
                dropDownList.Options = TextField.MULTISELECT;
                writer.AddAnnotation(dropDownList.GetListField());
            }
            else
            {
                dropDownList.Options = TextField.EDIT;
                writer.AddAnnotation(dropDownList.GetComboField());
            }

            WritePosition += ControlHeight + SpaceBetweenNewLines;
        }

        /// <summary>
        /// Each line is 3 points taller than the label font: for two lines, (12 + 3) * 2 = 30
        /// points. The field text is one point smaller than the labels (11 by default) so it fits
        /// inside the border.
        /// </summary>
        public void CreateTextBox(string TextBoxName, float TextBoxXAxisStartPosition, float TextBoxWidth, float NumberOfLines, string TextBoxText)
        {
            float ControlHeight = (LabelFontSize + 3) * NumberOfLines;
            Rectangle position = CreateRectangle(TextBoxXAxisStartPosition, TextBoxWidth, ControlHeight);
            TextField textField = new TextField(writer, position, TextBoxName);//Text Field Control Name
            textField.Text = TextBoxText;
            textField.BorderColor = new GrayColor(0.2f);
            textField.FontSize = LabelFontSize - 1;
            textField.Options = TextField.MULTILINE;
            writer.AddAnnotation(textField.GetTextField());
            WritePosition += ControlHeight + SpaceBetweenNewLines;
        }

        public void AddCheckBox(string CheckBoxName, float CheckBoxXAxisStartPosition, string CheckBoxText, bool IsChecked)
        {
            // The box is 2% of the usable width, (595 - 20) * 0.02 = 11.5 points, and one label
            // height tall, so it is close to square. Its caption starts 3% of the page width
            // further right.
            float ControlHeight = LabelFontSize;
            Rectangle position = CreateRectangle(CheckBoxXAxisStartPosition, 2, ControlHeight);
            // "Yes" is the value the field exports when it is checked.
            RadioCheckField checkField = new RadioCheckField(writer, position, CheckBoxName, "Yes");//writer, the Field Names
            checkField.Checked = IsChecked;
            checkField.BorderColor = new GrayColor(0.2f);
            checkField.FontSize = LabelFontSize;
            checkField.CheckType = 1;
            writer.AddAnnotation(checkField.CheckField);

            CreateLabel(CheckBoxText, LabelFontSize, CheckBoxXAxisStartPosition + 3);
            WritePosition += ControlHeight + SpaceBetweenNewLines;
        }

        /// <summary>
        /// Draws the group label at the left margin, then one button per value, each 10% of the
        /// page width apart with its caption 3% to its right. For example, with a start of 40 and
        /// three values, the buttons sit at 40, 50 and 60 percent and the captions at 43, 53 and 63
        /// percent.
        /// </summary>
        public void AddRadioButton(string LabelText, string RadioButtonName, float RadioButtonStartPosition, string[] RadioButtonValues, bool AppendNameToValue)
        {
            CreateLabel(LabelText, LabelFontSize, 0);

            PdfFormField radioGroup = PdfFormField.CreateRadioButton(writer, true);
            radioGroup.FieldName = RadioButtonName;
            for (int i = 0; i < RadioButtonValues.Length; i++)
            {
                // Each kid gets a distinct name (the group name plus its index). Its export value
                // is the option text, prefixed with the group name when AppendNameToValue is set.
                RadioCheckField checkField = new RadioCheckField(writer, CreateRectangle(RadioButtonStartPosition + i * 10, 2, LabelFontSize), RadioButtonName + i, (AppendNameToValue ? RadioButtonName : string.Empty) + RadioButtonValues[i]);
                checkField.BorderColor = GrayColor.GRAYBLACK;
                checkField.BackgroundColor = GrayColor.GRAYWHITE;
                checkField.CheckType = 2;
                // The first option starts selected.
                checkField.Checked = (i == 0);

                radioGroup.AddKid(checkField.RadioField);
                CreateLabel(RadioButtonValues[i], LabelFontSize, RadioButtonStartPosition + 3 + i * 10);
            }
            // The group is added as a single annotation only after all the kids have been attached
            // to it.
            writer.AddAnnotation(radioGroup);
            WritePosition += LabelFontSize + SpaceBetweenNewLines;
        }

        /// <summary>
        /// Converts percentage positions into a PDF rectangle at the cursor. The left edge is a
        /// percentage of the full page width plus the margin; the width is a percentage of the page
        /// width minus both margins. Example: start 30, width 50, height 15 and WritePosition 100
        /// give left 188.5, top 742, right 188.5 + 575 * 0.5 = 476 and bottom 727.
        /// </summary>
        private Rectangle CreateRectangle(float ControlXAxisStartPosition, float ControlWidth, float ControlHeight)
        {
            // This check runs before the coordinates are read, so a page break resets
            // WritePosition first and the rectangle lands at the top of the new page.
            NewPageCheck(ControlHeight);
            //Rectangle(llx, lly, urx, ury]), as it intersects with text (llx,lly,urx,ury)
            float MinimumWidth = doc.PageSize.Width * (float).01 * ControlXAxisStartPosition + MarginWidth;
            float MaximumHeight = doc.PageSize.Height - WritePosition;
            float MaximumWidth = MinimumWidth + ((doc.PageSize.Width - 2 * MarginWidth) * (float).01 * ControlWidth);
            float MinimumHeight = MaximumHeight - ControlHeight;
            return new Rectangle(MinimumWidth, MaximumHeight, MaximumWidth, MinimumHeight);
        }

        private void NewPageCheck(float ControlHeight)
        {
            // Starts a new page when 10 points or fewer would remain after the control, both
            // margins and one line gap. Example with the defaults: WritePosition 790 and height 15
            // give 842 - 790 - 15 - 20 - 4 = 13, which fits; WritePosition 795 gives 8, which
            // forces a new page.
            if (doc.PageSize.Height - WritePosition - ControlHeight - (2 * MarginWidth) - SpaceBetweenNewLines <= 10)
            {
                doc.NewPage();
                // After starting new page ignoring height of printing label.
                WritePosition = MarginWidth;
            }
        }
    }
}
