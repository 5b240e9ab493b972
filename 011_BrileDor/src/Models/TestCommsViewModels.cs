/*
 * Defines the data shapes used to send test emails and SMS messages and to list stored outgoing
 * ones. TestCommsEmailViewModel and TestCommsSmsViewModel carry the input for one message.
 * TestCommsSendResultViewModel returns a message ID and an optional warning. The two grid models
 * each describe one stored message with its status, retry count and UTC timestamps, and none of
 * the classes holds any logic.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;

namespace BrileDor.Models
{
    public class TestCommsEmailViewModel : BaseViewModel
    {
        public string EmailAddress { get; set; }
        public string FromAddress { get; set; }
        public string Subject { get; set; }
        public string BodyText { get; set; }
    }

    public class TestCommsSmsViewModel : BaseViewModel
    {
        public string ToMsisdn { get; set; }
        public string MessageText { get; set; }
    }

    public class TestCommsSendResultViewModel : BaseViewModel
    {
        public long MessageID { get; set; }
        public string NudgeWarning { get; set; }
    }

    public class TestCommsEmailGridViewModel
    {
        /// <summary>
        /// Typed long, the same as MessageID on the send result.
        /// </summary>
        public long ID { get; set; }
        public string Recipients { get; set; }
        public string FromAddress { get; set; }
        public string Subject { get; set; }
        public string BodyText { get; set; }

        public int StatusID { get; set; }
        public string StatusName { get; set; }

        public int RetryCount { get; set; }

        /// <summary>
        /// Each time is nullable, so a row can hold no value, for example no SentAtUtc before a
        /// send time exists.
        /// </summary>
        public DateTime? ScheduledAtUtc { get; set; }
        public DateTime? NextAttemptUtc { get; set; }
        public DateTime? LastAttemptUtc { get; set; }
        public DateTime? SentAtUtc { get; set; }

        public DateTime? CreatedUtc { get; set; }
        public DateTime? UpdatedUtc { get; set; }

        public string LastError { get; set; }
    }

    public class TestCommsSmsGridViewModel
    {
        public long ID { get; set; }
        public string ToMsisdn { get; set; }
        public string MessageText { get; set; }

        public int ProviderID { get; set; }

        public int StatusID { get; set; }
        public string StatusName { get; set; }

        public int RetryCount { get; set; }

        public DateTime? ScheduledAtUtc { get; set; }
        public DateTime? NextAttemptUtc { get; set; }
        public DateTime? LastAttemptUtc { get; set; }
        public DateTime? SentAtUtc { get; set; }

        public string ProviderMessageId { get; set; }
        /// <summary>
        /// Nullable, so a row can hold no provider status code.
        /// </summary>
        public int? ProviderStatusCode { get; set; }

        public DateTime? CreatedUtc { get; set; }
        public DateTime? UpdatedUtc { get; set; }

        public string LastError { get; set; }
    }
}
