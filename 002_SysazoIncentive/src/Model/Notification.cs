using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A user's subscription to changes of a content item (and, if Recursive, of its
    /// descendants). ReasonName, UserName, UserEmail and AbsoluteUrl are filled when the
    /// subscribers of a change are read.
    /// </summary>
    public class Notification
    {
        public int ID { get; set; }
        public int UserID { get; set; }
        public int ContentID { get; set; }
        public bool Recursive { get; set; }
        public string ReasonName { get; set; }
        public string UserName { get; set; }
        public string UserEmail { get; set; }
        public string AbsoluteUrl { get; set; }
    }

    /// <summary>
    /// A mail waiting to be sent (dbo.MailQueue).
    /// </summary>
    public class MailQueue
    {
        public int ID { get; set; }
        public string Sender { get; set; }
        public string Recipient { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public bool Html { get; set; }
        public DateTime Created { get; set; }
        public NotificationStatus Status { get; set; }
        public string StatusMessage { get; set; }
    }
}
