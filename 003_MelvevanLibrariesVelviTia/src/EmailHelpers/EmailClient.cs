using System;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Net.Mail;
using System.ComponentModel;
using System.IO;


namespace Melvevan.Libraries.VelviTia.EmailHelpers
{
    public class EmailClient
    {
        /// <summary>
        /// Event handler to be called when the email has completed sending
        /// </summary>
        public event EventHandler<EmailResultEventArgs> SendingComplete;

        /// <summary>
        /// Event handler to be called when the email begins sending
        /// </summary>
        public event EventHandler SendingStarted;

        /// <summary>
        /// SmtpClient object that will be used throughout the email client
        /// </summary>
        SmtpClient _smtp;

        /// <summary>
        /// Constructor for our Email Client, all properties the SMTP client will require...
        /// </summary>
        /// <param name="smtpServer"></param>
        /// <param name="smtpPort"></param>
        /// <param name="smtpUsername"></param>
        /// <param name="smtpPassword"></param>
        /// <param name="smtpSsl"></param>
        public EmailClient(
                string smtpServer, 
                int smtpPort, 
                string smtpUsername, 
                string smtpPassword, 
                bool smtpSsl)
        {
            if (String.IsNullOrEmpty(smtpServer)) throw new ArgumentNullException("smtpServer");
            if (smtpPort <= 0) throw new ArgumentOutOfRangeException("smtpPort");

            SMTPServer = smtpServer;
            SMTPUsername = smtpUsername;
            SMTPPassword = smtpPassword;
            SMTPPort = smtpPort;
            UseSSL = smtpSsl;
        }

        /// <summary>
        /// The SMTP Server to be used with the email client
        /// </summary>
        private string SMTPServer { get; set; }

        /// <summary>
        /// The port used to connect to the SMTP Server with the email client
        /// </summary>
        private int SMTPPort { get; set; }

        /// <summary>
        /// The username used to connect to the SMTP Server with the email client
        /// </summary>
        private string SMTPUsername { get; set; }

        /// <summary>
        /// The password used to connect to the SMTP Server with the email client
        /// </summary>
        private string SMTPPassword { get; set; }

        /// <summary>
        /// Whether or not to enable SSL while connecting to the SMTP Server with the email client
        /// </summary>
        private bool UseSSL { get; set; }


        /// <summary>
        /// Method used to send the actual email and format it appropriately
        /// </summary>
        /// <param name="email">The email object with all of our email details</param>
        public bool Send(Email email)
        {
            //Null check our email before soing anything
            if(email == null) throw new ArgumentNullException("email");

            if (!email.IsValid()) throw new Exception("Email object is not valid");

            return SendMessage(email);
        }

        /// <summary>
        /// Method used to send the actual email and format it appropriately Async
        /// </summary>
        /// <param name="email">The email object with all of our email details</param>
        public async Task<bool> SendAsync(Email email)
        {
            //Null check our email before soing anything
            if (email == null) throw new ArgumentNullException("email");

            if (!email.IsValid()) throw new Exception("Email object is not valid");

            return await SendMessageAsync(email);
        }

        /// <summary>
        /// Method used to Cancel an email that is currently sending Async
        /// </summary>
        public void CancelSendAsync()
        {
            if (_smtp != null)
            {
                _smtp.SendAsyncCancel();
            }
        }

        /// <summary>
        /// This method is to be called when Email sending methods return
        /// an exception.  It will get any inner exceptions and return
        /// formated error string.
        /// </summary>
        /// <param name="ex">Exception returned from Email</param>
        /// <returns></returns>
        public static string GetFormattedEmailException(Exception ex)
        {
            var returnVal = new StringBuilder();
            returnVal.AppendLine("An error occurred when trying to send the Email : ");
            returnVal.AppendLine();
            returnVal.AppendLine(ex.Message);

            if (ex.InnerException != null)
            {
                returnVal.AppendLine();
                //Windows most of the time will throw the more specific error in the inner exception
                while (ex.InnerException != null)
                {
                    returnVal.AppendLine(ex.InnerException.Message);
                    returnVal.AppendLine();

                    //Grab the next exception in the tree if there is one
                    ex = ex.InnerException;
                }
            }

            returnVal.AppendLine();            
            returnVal.AppendLine("Please note, Implicit SSL (generally port 465) is not supported, and we suggest");
            returnVal.AppendLine("to use Explicit SSL on port 25 or 587 depending on your SMTP Provider.");

            return returnVal.ToString();
        }

        private bool SendMessage(Email email)
        {
            //Null check our email before soing anything
            if (email == null) throw new ArgumentNullException("email");

            //Create our SMTP MailMessage object here
            MailMessage message = GenerateMailMessage(email);

            //Create our SMTP Client object here
            _smtp = GenerateClient();

            //Let anyone subscribed know that we are about to send our email
            if (SendingStarted != null)
            {
                SendingStarted(this,new EventArgs());
            }

            //Try to send the email, if there is an exception it will bubble up...
            _smtp.Send(message);

            //Still here?  Great, it sent, notify all...
            if (SendingComplete != null)
            {
                SendingComplete(this, new EmailResultEventArgs { Status = true, Message = "Email Sent Successfully" });
            }

            return true;
        }

        private async Task<bool> SendMessageAsync(Email email)
        {
            //Null check our email before soing anything
            if (email == null) throw new ArgumentNullException("email");

            //Create our SMTP MailMessage object here
            MailMessage message = GenerateMailMessage(email);

            //Create our SMTP Client object here
            _smtp = GenerateClient();

            //Let anyone subscribed know that we are about to send our email
            if (SendingStarted != null)
            {
                SendingStarted(this, new EventArgs());
            }

            //Try to send the email, if there is an exception it will bubble up...
            await _smtp.SendMailAsync(message);

            return true;
        }

        /// <summary>
        /// Create the MailMessage that will be sent...
        /// </summary>
        /// <param name="email"></param>
        /// <returns></returns>
        private MailMessage GenerateMailMessage(Email email)
        {
            //Create our SMTP MailMessage object here
            MailMessage message = new MailMessage();

            message.From = new MailAddress(email.FromAddress);
            message.To.Add(email.ToAddress.Replace(";", ","));
            message.Subject = email.Subject;
            message.Priority = email.Priority;
            message.Body = email.Body;
            message.IsBodyHtml = email.IsHtml;

            if (!String.IsNullOrEmpty(email.CcAddress))
            {
                message.CC.Add(email.CcAddress.Replace(";", ","));
            }
            if (!String.IsNullOrEmpty(email.BccAddress))
            {
                message.Bcc.Add(email.BccAddress);
            }
            if (!String.IsNullOrEmpty(email.ReplyAddress))
            {
                message.ReplyToList.Add(email.ReplyAddress);
            }

            if (!string.IsNullOrEmpty(email.AttachmentData))
            {
                var byteArray = Encoding.UTF8.GetBytes(email.AttachmentData);
                var memStream = new MemoryStream(byteArray);

                message.Attachments.Add(new Attachment(memStream, email.AttachmentName, email.AttachmentContentType));
            }
            return message;
        }

        /// <summary>
        /// Create the SmtpClient that will be used to send our email...
        /// </summary>
        /// <returns></returns>
        private SmtpClient GenerateClient()
        {
            //Create the SmtpClient instance
            SmtpClient client = new SmtpClient(SMTPServer, SMTPPort);

            //Setup some of our basic properties
            client.EnableSsl = UseSSL;
            client.SendCompleted += SendCompletedCallback;

            //If there is a username and password provided, use it to send our outgoing message...
            if (!String.IsNullOrEmpty(SMTPUsername))
            {
                client.UseDefaultCredentials = false;
                client.Credentials = new NetworkCredential(SMTPUsername, SMTPPassword);
            }
            
            return client;
        }

        private void SendCompletedCallback(object sender, AsyncCompletedEventArgs e)
        {
            //Check to see if the operation was cancelled
            if (e.Cancelled)
            {
                if (SendingComplete != null)
                {
                    SendingComplete(this, new EmailResultEventArgs { Status = false, Message = "The operation was cancelled" });
                }

                return;
            }

            //Probably the best place for doing error checking...
            string err;
            if (e.Error != null)
            {
                err = GetFormattedEmailException(e.Error);

                if (SendingComplete != null)
                {
                    SendingComplete(this, new EmailResultEventArgs { Status = false, Message = err.ToString() });
                }

                return;
            }
            else
            {
                //Still here?  Great, it sent, notify all...
                if (SendingComplete != null)
                {
                    SendingComplete(this, new EmailResultEventArgs { Status = true, Message = "Email Sent Successfully" });
                }
            }
        }
    }
}
