namespace BrileDor.Models
{
    /// <summary>
    /// Base of every view model: the outcome of the action (success, technical error, message for the user, success
    /// message), the ID of a created or changed record and a free value handed back to the page.
    /// </summary>
    public class BaseViewModel
    {
        public BaseViewModel() { }

        public BaseViewModel(string successMsg)
        {
            IsSuccess = true;
            SuccessMsg = successMsg;
        }

        public bool IsSuccess { get; set; }
        public string ErrorMsg { get; set; }
        public string FriendlyMsg { get; set; }
        public string SuccessMsg { get; set; }
        public int ResultID { get; set; }
        public object Cargo { get; set; }

        public static BaseViewModel BaseViewModelError(string msg)
        {
            return new BaseViewModel { IsSuccess = false, ErrorMsg = msg, FriendlyMsg = msg };
        }
    }
}
