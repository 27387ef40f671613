using System;
using System.Text;
using System.Diagnostics;
using ICSharpCode.SharpZipLib.GZip;

namespace Sysazo.Incentive.Logic
{
    public static class LogManager
    {
        /// <summary>
        /// Log a message.
        /// </summary>
        /// <param name="message"></param>
        public static void Log(string message)
        {
            Log(message, null);
        }

        /// <summary>
        /// Log a message with an exception and inner exception details.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="e"></param>
        public static void Log(string message, Exception e)
        {
            EventLog log = new EventLog();
            log.Source = "Incentive";
            log.Log = "Application";
            try
            {
                if (e == null)
                {
                    // Write the log entry
                    log.WriteEntry(message, EventLogEntryType.Information);
                }
                else
                {
                    // Build the exception details
                    StringBuilder sb = new StringBuilder();

                    sb.AppendFormat("Exception: {0}\r\n\r\n", e.Message);
                    if (e.GetBaseException() != null)
                    {
                        sb.AppendFormat("Inner exception: {0}\r\n\r\n", e.GetBaseException().Message);
                        sb.AppendFormat("Stack trace: {0}\r\n", e.GetBaseException().StackTrace);
                    }

                    // Write the log entry
                    log.WriteEntry(
                        String.Format("{0}\r\n\r\nException message:\r\n{1}", message, sb.ToString()), 
                        EventLogEntryType.Error);
                }
            }
            catch { }
        }
    }
}
