/*
 * Maps a user login record, with login ID, user ID and login time, and turns off the created and
 * last-modified audit columns for it.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class UserLoginView : baseView
    {
        [Required]
        public int UserLoginID { get; set; }
        [Required]
        public int UserID { get; set; }
        [Required]
        public DateTime LoginTime { get; set; }
        /// <summary>
        /// Overriding both flags to false marks this record as having neither created nor
        /// last-modified columns.
        /// </summary>
        public override bool HasCreatedColumns
        {
            get
            {
                return false;
            }
        }
        public override bool HasLastModifiedColumns
        {
            get
            {
                return false;
            }
        }
    }
}
