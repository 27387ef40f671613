using System.IO;

namespace Sysazo.Incentive.Helpers
{
    /// <summary>
    /// A file found through the index, to be sent to the client.
    /// </summary>
    public class FileResult
    {
        public FileResult(FileInfo file)
        {
            File = file;
        }

        public FileInfo File { get; private set; }
    }
}
