/*
 * Holds a job's notification mail settings: whether to send, whether only on errors, the SMTP
 * server, the port (25 by default), the sender, the login, SSL (on by default) and two recipients.
 */
namespace Obmeno.Core.Jobs
{
    public class EmailDetails
    {
        public bool SendEmail { get; set; }

        public bool EmailOnlyOnErrors { get; set; }

        public string SMTPServer { get; set; }

        public int EmailPort { get; set; } = 25;
        public string EmailFromAddress { get; set; }

        public string EmailUserName { get; set; }

        public string EmailPassword { get; set; }

        public bool UseSSL { get; set; } = true;

        public string PrimaryEmailAddress { get; set; }
        public string SecondaryEmailAddress { get; set; }
    }
}
