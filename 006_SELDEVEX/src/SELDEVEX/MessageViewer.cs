using System;
using System.Linq;

namespace SELDEVEX
{
    /// <summary>
    /// Message viewer class. To help with some translation of error messages
    /// </summary>
    public class MessageViewer
    {
        public String MessageText { get; set; }
        public messageType MessageType { get; set; }
        private Position _MessagePosition; 
        public Position MessagePosition
        {
            get { return _MessagePosition; }
            set { _MessagePosition = value; }
        }

        public enum messageType
        {
            success,
            warning,
            danger,
            info
        }

        public enum Position
        {
            bottom,
            top
        }


        /// <summary>
        /// Create HTML component to display
        /// </summary>
        /// <returns></returns>
        public String MessageClass()
        {
            return "MessageViewer alert alert-" + this.MessageType;
        }

        /// <summary>
        /// Fix common database error messages to an easy to understand message
        /// </summary>
        /// <returns></returns>
        public String GenerateMessageText()
        {
            //DELETE statement issue - where a delete cannot occur because it has child data that needs to first be removed
            if (this.MessageText.Contains("The DELETE statement conflicted with the REFERENCE constraint"))
            {
                Int32 BeginPoint = this.MessageText.IndexOf("table") + 11;
                Int32 EndPoint = this.MessageText.IndexOf("column") - 3;
                return "Unable to delete data. The record contains child data '" + this.MessageText.Substring(BeginPoint, EndPoint - BeginPoint) + "'. Please delete the child data first before deleting the parent record.";
            }
            else if (this.MessageText.Contains("Cannot insert duplicate key row in object"))
            {
                //Cannot insert duplicate key row in object 'dbo.Username' with unique index 'IX_Username'. The duplicate key value is (user).
                Int32 BeginPoint = this.MessageText.IndexOf("The duplicate key value is (") + 28;
                Int32 EndPoint = this.MessageText.LastIndexOf(")");
                return "Unable to save data. Saving the record would create a duplicate. The duplicate is " + this.MessageText.Substring(BeginPoint, EndPoint - BeginPoint);
            }

            return this.MessageText;
        }
    }
}
