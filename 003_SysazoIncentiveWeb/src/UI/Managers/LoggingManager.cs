/*
 * Appends log entries to daily XML files under App_Data\log in the site root. Log first builds the
 * entry text: the exception message, the base exception's message and stack trace, then the client
 * IP, URL and request headers with cookie and authorization lines removed by
 * RemoveSensitiveHeaders. Then, under a static lock, it loads or creates the file, appends an
 * error element with a time attribute and a CDATA body, and saves it. Exceptions go to Err files,
 * named per session or for the application; calls without an exception go to Inf files.
 */
using System;
using System.Xml;
using System.IO;
using System.Web;
using System.Text;
using Sysazo.Incentive.Web.Helper;

namespace Sysazo.Incentive.Web.UI.Managers
{
    public class LoggingManager
    {
        /// <summary>
        /// Serializes the load-append-save cycle across threads in this process, so two concurrent
        /// writers to one file do not overwrite each other's entries.
        /// </summary>
        private static readonly object LogFileLock = new object();

        /// <summary>
        /// Logs the specified message.
        /// </summary>
        /// <param name="message">The custom message.</param>
        /// <param name="e">The exception.</param>
        public static void Log(string message, Exception e)
        {            
            string appDataPath = PathHelper.RootDir();
            StringBuilder errorDetails = new StringBuilder();           

            // Adds a trailing backslash if needed, so the path becomes <root>\App_Data\log.
            appDataPath = appDataPath.EndsWith(@"\") ? appDataPath : appDataPath + @"\";
            appDataPath = string.Format(@"{0}App_Data\log",appDataPath);

            string fileName;

            if (e != null)
            {
                errorDetails.AppendFormat("\n\nException: {0}\n\n", e.Message);
                // GetBaseException returns the innermost exception; when there is no inner
                // exception it is e itself, so the same message appears twice.
                if (e.GetBaseException() != null)
                {
                    errorDetails.AppendFormat("Inner exception: {0}\n\n", e.GetBaseException().Message);
                    errorDetails.AppendFormat("Stack trace: {0}\n", e.GetBaseException().StackTrace);
                }
                // Without a session, such as outside a request, errors go to a shared application
                // file; otherwise each session gets its own daily file named with its SessionID.
                if (HttpContext.Current == null || HttpContext.Current.Session == null)
                    fileName = string.Format("Err{0} - application.xml", DateTime.Now.ToString("yyyyMMdd"));
                else
                    fileName = string.Format("Err{0} - {1}.xml",DateTime.Now.ToString("yyyyMMdd"),HttpContext.Current.Session.SessionID);
            }
            else
                fileName = string.Format("Inf{0}.xml", DateTime.Now.ToString("yyyyMMdd"));

            try
            {
                // Request details are gathered in their own try, so a failure here is recorded in
                // the text instead of stopping the write.
                if (HttpContext.Current != null && HttpContext.Current.Request != null)
                {
                    errorDetails.AppendFormat("\nClient IP: {0}\n", HttpContext.Current.Request.UserHostAddress);
                    errorDetails.AppendFormat("Current URL: {0}\n\n", HttpContext.Current.Request.RawUrl);

                    // ALL_HTTP lists one header per line, which lets RemoveSensitiveHeaders filter
                    // cookie and authorization lines before they reach the log.
                    errorDetails.AppendFormat("All HTTP headers:\n{0}\n", RemoveSensitiveHeaders(HttpContext.Current.Request.ServerVariables["ALL_HTTP"]));
                }
                else
                    errorDetails.Append("Could not access the request object.\n");
            }
            catch (Exception ex)
            {
                errorDetails.AppendFormat("An error occurred when resolving the Request information. Error: {0}\n", ex.Message);
            }

            //Log record to XML
            try
            {
                //Create the directory (if required)
                if(!Directory.Exists(appDataPath))
                    Directory.CreateDirectory(appDataPath);

                //Remove any CDATA sections from the exception
                message = message.Replace("]]>", "").Replace("CDATA[", "");

                // message has ]]> removed above so it cannot end the CDATA section it is written
                // into.
                XmlDocument logFile = new XmlDocument();
                string logFilePath = string.Format(@"{0}\{1}", appDataPath, fileName);

                lock (LogFileLock)
                {
                    XmlElement logNode;
                    // An existing file gets a new error element under its root element; a new file
                    // gets a data root that holds the first error.
                    if (File.Exists(logFilePath))
                    {
                        logFile.Load(logFilePath);
                        logNode=(XmlElement)logFile.DocumentElement.AppendChild(logFile.CreateElement("error"));
                    }
                    else
                        logNode=(XmlElement)logFile.AppendChild(logFile.CreateElement("data")).AppendChild(logFile.CreateElement("error"));

                    // The time is written in the current culture's default date format.
                    logNode.SetAttribute("time",DateTime.Now.ToString());
                    logNode.AppendChild(logFile.CreateCDataSection(message + errorDetails.ToString()));                

                    logFile.Save(logFilePath);
                }
            }
            catch (Exception ex)
            {
                // Any failure while writing is rethrown as a plain Exception carrying the message
                // and details, so the entry text still reaches the caller when the file was not
                // written.
                throw new Exception(string.Format("Could not log exception. Error {0} {1} / {2}", ex.Message, message,errorDetails));
            }
        }

        private static string RemoveSensitiveHeaders(string headers)
        {
            // Null or empty input is returned unchanged.
            if (string.IsNullOrEmpty(headers))
                return headers;

            StringBuilder result = new StringBuilder();
            // Lines are matched by prefix regardless of case. Every kept line gets a trailing \n,
            // so input ending in a newline gains an extra blank line.
            foreach (string line in headers.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None))
            {
                if (line.StartsWith("HTTP_COOKIE:", StringComparison.OrdinalIgnoreCase)
                    || line.StartsWith("HTTP_AUTHORIZATION:", StringComparison.OrdinalIgnoreCase))
                    continue;
                result.Append(line).Append("\n");
            }
            return result.ToString();
        }
    }
}
