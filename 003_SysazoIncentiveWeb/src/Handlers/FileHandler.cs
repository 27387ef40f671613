/*
 * Serves stored files over HTTP. Images can come back as resized thumbnails, and everything else
 * is sent as a download. ProcessRequest reads the type and slug query values and strips any
 * thumbnail or revision suffix from the slug. It then looks the file up through ContentManager and
 * answers 304 when the client's copy is current. Web images go to TransmitImage, which picks a
 * revision, a thumbnail or the original on disk. Other files go to TransmitFile, which sends them
 * as attachments. Both helpers clear earlier output, set caching headers and end the response.
 */
using System;
using System.Web;

using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
namespace Sysazo.Incentive.Web.Handlers
{
    public class FileHandler : IHttpHandler
    {
        /// <summary>
        /// Returns false, so ASP.NET creates a new handler instance for each request.
        /// </summary>
        public bool IsReusable
        { get { return false; } }

        public void ProcessRequest(HttpContext context)
        {
            string type = context.Request["type"];
            string slug = context.Request["slug"];
            string size = null;
            string alignment = null;
            int version = 0;

            // For thumbnails, ImageManager.ParseThumbnail splits the slug into three parts: the
            // base slug, a size string and an alignment, in that order.
            if(type == "thumb")
            {
                string[] parsed = ImageManager.ParseThumbnail(slug);
                slug = parsed[0];
                size = parsed[1];
                alignment = parsed[2];
            }
            else if(type == "rev")
            {
                // A slug such as report-rev3 yields version 3 and base slug report. With no match
                // the group is empty, and TryParse leaves version at 0.
                var match = System.Text.RegularExpressions.Regex.Match(slug, @"-rev(\d+)$");
                int.TryParse(match.Groups[1].Value, out version);
                slug = slug.Replace("-rev" + version, "");
            }

            File file = (File)ContentManager.Get(slug);

            if(file != null)
            {
                DateTime modSinceDate;

                if (context.Request.Headers["If-Modified-Since"] != null)
                {
                    // HTTP dates carry whole seconds while file.Modified may have a fraction, so
                    // one second is added. A file modified at n.4 seconds, checked against a
                    // header of n seconds, still counts as unchanged and gets 304.
                    modSinceDate = DateTime.ParseExact(context.Request.Headers["If-Modified-Since"], "r", null).AddSeconds(1);
                    
                    if (file.Modified <= modSinceDate)
                    {
                        context.Response.StatusCode = 304;
                        return;
                    }
                }

                if (ImageManager.IsWebImage(file.Extension))
                {
                    // A size made only of digits selects a single-number thumbnail, and one of the
                    // form WxH selects width and height. A size matching neither pattern returns
                    // without transmitting anything.
                    if (size != null)
                    {
                        if(System.Text.RegularExpressions.Regex.IsMatch(size, @"^\d+$"))
                        {
                            TransmitImage(context, file, int.Parse(size), 0, 0, alignment, version);    
                        }
                        else if(System.Text.RegularExpressions.Regex.IsMatch(size, @"^\d+x\d+$"))
                        {
                            string[] dims = size.Split('x');
                            TransmitImage(context, file, 0, int.Parse(dims[0]), int.Parse(dims[1]), alignment, version);
                        }

                        return;
                    }
                    else
                    {
                        // With no size, the original is sent, or the requested revision when
                        // version is nonzero.
                        TransmitImage(context, file, 0, 0, 0, alignment, version);
                        return;
                    }
                }
                else
                {
                    TransmitFile(context, file, version);
                    return;
                }
            }
            else
            {
                throw new HttpException(404, "File not found.");
            }
        }

        private void TransmitImage(HttpContext context, File file, int size, int width, int height, string alignment, int version)
        {
            context.Response.ClearContent();
            context.Response.ClearHeaders();
            context.Response.AddHeader("Content-Disposition", string.Format("inline; filename={0}{1}", file.Slug, file.Extension));
            context.Response.AddHeader("Last-modified", file.Modified.ToString("r"));
            context.Response.Cache.SetCacheability(HttpCacheability.Public);
            context.Response.Cache.SetExpires(DateTime.MinValue);

            context.Response.ContentType = file.MimeType;
            // With buffering off, the file is written to the client as it is read rather than
            // collected first.
            context.Response.BufferOutput = false;

            // The order of precedence is revision, then single-size thumbnail, then width/height
            // thumbnail, then the full file, so a version request ignores any size.
            if(version != 0)
            {
                var rev = ContentManager.GetRevision(file.ID, version);
                context.Response.TransmitFile(file.GetVersionPath(rev));
            }
            else if (size != 0)
            {
                context.Response.TransmitFile(file.GetThumbPath(size));
            }
            else if (width != 0 || height != 0)
            {
                if(alignment != null)
                { 
                    // Alignment is parsed case-insensitively into the Alignment enum; a name that
                    // isn't in the enum makes Enum.Parse throw.
                    context.Response.TransmitFile(file.GetThumbPath(width, height, (Alignment)Enum.Parse(typeof(Alignment), alignment, true)));  
                }
                else
                {
                    context.Response.TransmitFile(file.GetThumbPath(width, height));
                }
            }
            else
            {
                context.Response.TransmitFile(file.FullPath);
            }

            // Response.End finishes the request here, so nothing else is appended after the file.
            context.Response.End();
        }

        private void TransmitFile(HttpContext context, File file, int version)
        {
            context.Response.ClearContent();
            context.Response.ClearHeaders();

            string path;
            // For a revision, the file's Title, Size and MimeType are overwritten with the
            // revision's values before headers are written. Content-Length and Content-Type then
            // describe the revision, and a null revision size becomes 0.
            if (version != 0)
            {
                var rev = ContentManager.GetRevision(file.ID, version);
                path = file.GetVersionPath(rev);

                file.Title = rev.Title;
                file.Size = rev.Size ?? 0;
                file.MimeType = rev.MimeType;
            }
            else
            {
                path = file.FullPath;
            }

            // An attachment disposition asks the browser to download the file, unlike the inline
            // disposition used for images.
            context.Response.AddHeader("Content-Disposition", string.Format("attachment; filename={0}{1}", file.Slug, file.Extension));
            // Content-Length is sent only for a positive size, so a zero size, including a
            // revision without one, leaves the length unset.
            if (file.Size > 0)
            {
                context.Response.AddHeader("Content-Length", file.Size.ToString());
            }
            context.Response.AddHeader("Last-modified", file.Modified.ToString("r"));
            context.Response.Cache.SetCacheability(HttpCacheability.Public);
            context.Response.Cache.SetExpires(DateTime.MinValue);

            context.Response.ContentType = file.MimeType;
            context.Response.TransmitFile(path);

            context.Response.End();
        }
    }
}
