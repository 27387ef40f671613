// Stand-in for Telerik's UploadedFile (Telerik.Web.UI control suite; not served by any registry):
// a file posted with the request, over HttpPostedFile.
using System.IO;
using System.Web;

namespace Telerik.Web.UI
{
    public class UploadedFile
    {
        private readonly HttpPostedFile _file;

        private UploadedFile(HttpPostedFile file)
        {
            _file = file;
        }

        public static UploadedFile FromHttpPostedFile(HttpPostedFile file)
        {
            return file == null ? null : new UploadedFile(file);
        }

        // The name as the browser sent it (some send the whole client path).
        public string FileName
        {
            get { return _file.FileName; }
        }

        public string ContentType
        {
            get { return _file.ContentType; }
        }

        public int ContentLength
        {
            get { return _file.ContentLength; }
        }

        public Stream InputStream
        {
            get { return _file.InputStream; }
        }

        // The file name without the client's path (either kind of separator).
        public string GetName()
        {
            var name = FileName ?? string.Empty;
            return name.Substring(name.LastIndexOfAny(new[] { '\\', '/' }) + 1);
        }

        public string GetExtension()
        {
            return Path.GetExtension(GetName());
        }

        public void SaveAs(string fileName)
        {
            SaveAs(fileName, true);
        }

        public void SaveAs(string fileName, bool overwrite)
        {
            if (!overwrite && File.Exists(fileName))
                throw new IOException(string.Format("The file '{0}' already exists.", fileName));
            _file.SaveAs(fileName);
        }
    }
}
