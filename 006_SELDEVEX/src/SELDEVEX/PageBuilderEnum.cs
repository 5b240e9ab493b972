/*
 * Numbers the kinds of page control, from text areas to a completion bar, with fixed values 1 to
 * 11.
 */
namespace SELDEVEX {
    public class PageBuilderEnum {

        public enum PageControlType {
            TextArea = 1, RichTextArea = 2, DropDownListSingleSelect = 3, ObservationGradeScheme = 4, Photo = 5, DateField = 6, TimeField = 7, CheckBox = 8, DropDownListMultiSelect = 9, PreviousAction = 10, CompletionBar = 11
        }
    }
}
