using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles the queue of outgoing mail.
    /// </summary>
    public static class MailQueueManager
    {
        /// <summary>
        /// Queues a mail to be sent.
        /// </summary>
        public static bool Insert(MailQueue mailQueue)
        {
            return MailQueueAccess.Insert(mailQueue);
        }

        /// <summary>
        /// One page of the queued mail of every status, the newest first.
        /// </summary>
        public static PagedList<MailQueue> Get(int pageIndex, int pageSize)
        {
            return MailQueueAccess.Get(NotificationStatus.All, pageIndex, pageSize);
        }

        /// <summary>
        /// Sets the mail (all mail when ID is null) back to be sent again.
        /// </summary>
        public static bool ResetStatus(int? ID)
        {
            return MailQueueAccess.ResetStatus(ID);
        }

        /// <summary>
        /// Removes the mail from the queue; a null ID empties the whole queue.
        /// </summary>
        public static bool Remove(int? ID)
        {
            return MailQueueAccess.Remove(ID);
        }
    }
}
