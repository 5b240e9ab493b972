using System;

namespace SELDEVEX
{
    /// <summary>
    /// Class library specific Message methods (not entity framework)
    /// </summary>
    public class Message
    {
        #region Message Type

        /// <summary>
        /// Message type identifier - matches MessageType database entries
        /// </summary>
        public enum MessageTypeID
        {
            Email = 1,
            SMS = 2
        }

        #endregion
    }
}
