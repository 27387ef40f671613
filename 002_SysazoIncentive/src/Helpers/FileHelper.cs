using System.Web;

namespace Sysazo.Incentive.Helpers
{
    public static class FileHelper
    {
        /// <summary>
        /// Gets the MIME type of a file from its extension ("application/octet-stream" when unknown).
        /// </summary>
        public static string GetMimeType(string fileName)
        {
            return MimeMapping.GetMimeMapping(fileName);
        }
    }
}
