using System;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Job of the job manager: synchronizes each enabled feed, storing its new and changed items.
    /// A feed that can't be read gets a FeedStatus row from Synchronize.
    /// </summary>
    public class FeedJob : IJob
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
            // -1: no count query, all feeds on one page.
            int totalItemCount = -1;
            var feeds = FeedManager.GetFeeds(0, 0, ref totalItemCount);
            int count = 0;

            foreach (Feed feed in feeds)
            {
                status = String.Format("Synchronizing {0} of {1}", ++count, feeds.Count);
                if (feed.Enabled)
                    FeedManager.Synchronize(feed);
            }

            status = "Idle";
        }
    }
}
