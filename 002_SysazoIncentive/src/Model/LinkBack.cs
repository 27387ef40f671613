using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A pingback or trackback that another site sent to a content item.
    /// </summary>
    public class LinkBack
    {
        public int ID { get; set; }
        public int ContentID { get; set; }
        public LinkBackType Type { get; set; }
        public string Title { get; set; }
        public string Excerpt { get; set; }
        public string SourceUrl { get; set; }
        public string BlogName { get; set; }
        public DateTime Created { get; set; }
    }

    /// <summary>
    /// A linkback still to be sent from a content item to TargetUrl.
    /// </summary>
    public class LinkBackQueue
    {
        public int ID { get; set; }
        public int ContentID { get; set; }
        public string TargetUrl { get; set; }
        public string Title { get; set; }
        public string AbsoluteUrl { get; set; }
        public string BlogName { get; set; }
        public string Excerpt { get; set; }
    }
}
