using System.Net.Mail;

namespace Melvevan.Libraries.VelviTia.EmailHelpers
{
    /// <summary>
    /// One e-mail for EmailClient to send. Addresses may hold several, comma separated.
    /// </summary>
    public class Email
    {
        public string FromAddress { get; set; }
        public string ToAddress { get; set; }
        public string CcAddress { get; set; }
        public string BccAddress { get; set; }
        public string ReplyAddress { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public bool IsHtml { get; set; }
        public MailPriority Priority { get; set; } = MailPriority.Normal;

        /// <summary>Text sent as an attachment (UTF-8), when set.</summary>
        public string AttachmentData { get; set; }
        public string AttachmentName { get; set; }
        public string AttachmentContentType { get; set; }

        /// <summary>
        /// An e-mail needs a sender and at least one recipient.
        /// </summary>
        public bool IsValid()
        {
            return !string.IsNullOrWhiteSpace(FromAddress) && !string.IsNullOrWhiteSpace(ToAddress);
        }
    }
}
