using System;
using System.Web;

using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles the users' subscriptions to changes of content and the mail that tells them.
    /// </summary>
    public static class NotificationManager
    {
        /// <summary>
        /// The user's subscription to the content; null when there is none.
        /// </summary>
        public static Notification Get(int userID, int contentID)
        {
            return NotificationAccess.Get(userID, contentID);
        }

        /// <summary>
        /// Subscribes the user to changes of the content, with recursive of the content below it
        /// too. An existing subscription is kept and set to the given recursive.
        /// </summary>
        public static bool Insert(int userID, int contentID, bool recursive)
        {
            Notification notification = Get(userID, contentID);
            if (notification != null)
            {
                notification.Recursive = recursive;
                return NotificationAccess.Update(notification);
            }

            return NotificationAccess.Insert(new Notification() { UserID = userID, ContentID = contentID, Recursive = recursive });
        }

        public static bool Remove(int userID, int contentID)
        {
            return NotificationAccess.Remove(userID, contentID);
        }

        /// <summary>
        /// Queues a mail about the change of the content to each subscriber who may read it, when
        /// the setting notify.enabled is "1". The sender is notify.sender; notify.mailformat "1"
        /// sends HTML; the user who made the change is left out unless notify.sendtoself is "1".
        /// </summary>
        internal static void Notify(Content content)
        {
            if (SettingsManager.Get("notify.enabled", "0") != "1")
                return;

            bool html = SettingsManager.Get("notify.mailformat", "1") == "1";
            bool sendToSelf = SettingsManager.Get("notify.sendtoself", "0") == "1";
            string sender = SettingsManager.Get("notify.sender", "");
            int userID = UserManager.CurrentUser.ID;

            foreach (Notification subscriber in NotificationAccess.GetSubscribers(content.ID))
            {
                if (string.IsNullOrEmpty(subscriber.UserEmail) || (!sendToSelf && subscriber.UserID == userID))
                    continue;

                string subject = string.Format("{0} has been changed", content.Title);
                string body = html
                    ? string.Format("<p>{0} has been changed by {1}.</p><p><a href=\"{2}\">{2}</a></p><p>You receive this mail because you subscribe to {3}.</p>",
                        HttpUtility.HtmlEncode(content.Title), HttpUtility.HtmlEncode(content.ModifiedName), HttpUtility.HtmlEncode(subscriber.AbsoluteUrl), HttpUtility.HtmlEncode(subscriber.ReasonName))
                    : string.Format("{0} has been changed by {1}.\r\n\r\n{2}\r\n\r\nYou receive this mail because you subscribe to {3}.",
                        content.Title, content.ModifiedName, subscriber.AbsoluteUrl, subscriber.ReasonName);

                MailQueueManager.Insert(new MailQueue()
                {
                    Sender = sender,
                    Recipient = subscriber.UserEmail,
                    Subject = subject,
                    Body = body,
                    Html = html,
                    Created = DateTime.UtcNow,
                    Status = NotificationStatus.Queued
                });
            }
        }
    }
}
