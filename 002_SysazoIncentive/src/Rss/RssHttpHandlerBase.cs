using System.Web;

namespace Sysazo.Incentive.Rss
{
    /// <summary>
    /// Base of handlers that serve an RSS document: ProcessRequest makes the document, lets the
    /// subclass fill it (PopulateRss, from the query string's "name" and the current user's name)
    /// and writes it as RSS when it has a channel.
    /// </summary>
    public abstract class RssHttpHandlerBase<T> : IHttpHandler where T : RssDocument, new()
    {
        protected HttpContext Context { get; private set; }
        protected T Rss { get; private set; }

        public virtual bool IsReusable
        {
            get { return false; }
        }

        public void ProcessRequest(HttpContext context)
        {
            Context = context;
            Rss = new T();

            string userName = context.User != null && context.User.Identity != null ? context.User.Identity.Name : null;
            PopulateRss(context.Request.QueryString["name"], userName);

            if (Rss.Channel != null)
                context.Response.Write(Rss.ToXml(DocumentType.Rss));
        }

        protected abstract void PopulateRss(string rssName, string userName);
    }
}
