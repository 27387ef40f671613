// Stand-in for the vendor's licence server (an outside server that can't be had here).
// Protocol: POST with form fields key and host; an accepted key would be answered 200 with the first
// line "valid". This stand-in accepts no key: every POST is refused with 403 and a one-line reason.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace LicenseServer
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8091/license/";
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Console.WriteLine("Licence server stand-in listening on {0}", prefix);

            while (true)
            {
                var context = listener.GetContext();
                try
                {
                    Answer(context);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex.Message);
                }
            }
        }

        private static void Answer(HttpListenerContext context)
        {
            var request = context.Request;
            string reason;
            if (request.HttpMethod != "POST")
            {
                context.Response.StatusCode = 405;
                context.Response.AddHeader("Allow", "POST");
                reason = "Only POST is answered.";
            }
            else
            {
                string body;
                using (var reader = new StreamReader(request.InputStream, Encoding.UTF8))
                    body = reader.ReadToEnd();
                var form = HttpUtility.ParseQueryString(body);
                Console.WriteLine("{0} refused key of length {1} for host {2}", DateTime.UtcNow.ToString("u"), (form["key"] ?? "").Length, form["host"]);

                context.Response.StatusCode = 403;
                reason = string.IsNullOrEmpty(form["key"]) ? "No licence key was given." : "The licence server refused the key.";
            }

            var bytes = Encoding.UTF8.GetBytes(reason + "\n");
            context.Response.ContentType = "text/plain; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }
}
