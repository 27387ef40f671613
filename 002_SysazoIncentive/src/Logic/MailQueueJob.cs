using System;
using System.Configuration;
using System.Net.Configuration;
using System.Net.Mail;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Job of the job manager: sends the queued mail through the SMTP settings of the
    /// configuration file (system.net/mailSettings) and writes each mail's status back.
    /// </summary>
    public class MailQueueJob : IJob
    {
        private string status = "Idle";

        public string Status
        {
            get { return status; }
        }

        public void TimerStart()
        {
        }

        public void Execute()
        {
            // Mono's SmtpClient does not read system.net/mailSettings by itself: it is applied here.
            SmtpSection smtp = (SmtpSection)ConfigurationManager.GetSection("system.net/mailSettings/smtp");
            var queue = MailQueueAccess.Get(NotificationStatus.Queued, 0, 0);
            int count = 0;

            foreach (MailQueue mail in queue)
            {
                status = String.Format("Sending {0} of {1}", ++count, queue.Count);
                try
                {
                    using (MailMessage message = new MailMessage())
                    using (SmtpClient client = new SmtpClient())
                    {
                        client.DeliveryMethod = smtp.DeliveryMethod;
                        client.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation;
                        if (!String.IsNullOrEmpty(smtp.Network.Host))
                        {
                            client.Host = smtp.Network.Host;
                            client.Port = smtp.Network.Port;
                        }
                        // Without a sender the mail goes from the configured address.
                        message.From = new MailAddress(String.IsNullOrEmpty(mail.Sender) ? smtp.From : mail.Sender);
                        message.To.Add(mail.Recipient);
                        message.Subject = mail.Subject;
                        message.Body = mail.Body;
                        message.IsBodyHtml = mail.Html;
                        client.Send(message);
                    }
                    mail.Status = NotificationStatus.Sent;
                    mail.StatusMessage = null;
                }
                catch (Exception e)
                {
                    mail.Status = NotificationStatus.Failed;
                    mail.StatusMessage = e.Message;
                }
                MailQueueAccess.Update(mail);
            }

            status = "Idle";
        }
    }
}
