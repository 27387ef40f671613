// Stand-in for XML-RPC.NET's XmlRpcService (CookComputing.XmlRpc; not served by any registry):
// an IHttpHandler that reads an XML-RPC methodCall from the request, calls the [XmlRpcMethod] method
// of that name on the derived class and writes the methodResponse, or a fault.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Web;
using System.Xml;

namespace CookComputing.XmlRpc
{
    public abstract class XmlRpcService : IHttpHandler
    {
        private const string DateFormat = "yyyyMMdd'T'HH':'mm':'ss";

        public bool IsReusable
        {
            get { return false; }
        }

        public void ProcessRequest(HttpContext context)
        {
            // Any request method but POST gets 405 with an Allow header and an empty body, whereas
            // XML-RPC.NET's service answers a GET with an HTML page documenting its methods.
            if (context.Request.HttpMethod != "POST")
            {
                context.Response.StatusCode = 405;
                context.Response.AddHeader("Allow", "POST");
                return;
            }

            string response;
            try
            {
                var request = new XmlDocument();
                request.Load(context.Request.InputStream);
                response = Invoke(request);
            }
            catch (XmlException ex)
            {
                response = Fault(-32700, "Parse error: " + ex.Message);
            }

            context.Response.ContentType = "text/xml";
            context.Response.ContentEncoding = Encoding.UTF8;
            context.Response.Write(response);
        }

        private string Invoke(XmlDocument request)
        {
            var nameNode = request.SelectSingleNode("/methodCall/methodName");
            if (nameNode == null)
                return Fault(-32600, "Invalid request: no methodName.");
            var name = nameNode.InnerText.Trim();

            var method = GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance)
                .FirstOrDefault(m => m.GetCustomAttributes(typeof(XmlRpcMethodAttribute), true)
                    .Cast<XmlRpcMethodAttribute>().Any(a => (a.Method ?? m.Name) == name));
            if (method == null)
                return Fault(-32601, "Method not found: " + name);

            var values = request.SelectNodes("/methodCall/params/param/value").Cast<XmlElement>().Select(ParseValue).ToList();
            var parameters = method.GetParameters();
            if (values.Count != parameters.Length)
                return Fault(-32602, string.Format("Method {0} takes {1} parameters, {2} given.", name, parameters.Length, values.Count));

            object[] args;
            try
            {
                args = parameters.Select((p, i) => Convert(values[i], p.ParameterType)).ToArray();
            }
            catch (Exception ex)
            {
                return Fault(-32602, "Invalid parameters: " + ex.Message);
            }

            object result;
            try
            {
                result = method.Invoke(this, args);
            }
            catch (TargetInvocationException ex)
            {
                var fault = ex.InnerException as XmlRpcFaultException;
                if (fault != null)
                    return Fault(fault.FaultCode, fault.FaultString);
                return Fault(-32500, "Server error: " + ex.InnerException.Message);
            }

            var sb = new StringBuilder("<?xml version=\"1.0\"?><methodResponse><params><param>");
            WriteValue(sb, result);
            sb.Append("</param></params></methodResponse>");
            return sb.ToString();
        }

        private static string Fault(int code, string message)
        {
            var sb = new StringBuilder("<?xml version=\"1.0\"?><methodResponse><fault>");
            WriteValue(sb, new Hashtable { { "faultCode", code }, { "faultString", message } });
            sb.Append("</fault></methodResponse>");
            return sb.ToString();
        }

        // <value> to a CLR value; a value without a type element is a string.
        private static object ParseValue(XmlElement value)
        {
            var typed = value.ChildNodes.OfType<XmlElement>().FirstOrDefault();
            if (typed == null)
                return value.InnerText;

            var text = typed.InnerText;
            switch (typed.Name)
            {
                case "i4":
                case "int":
                    return int.Parse(text.Trim(), CultureInfo.InvariantCulture);
                case "boolean":
                    return text.Trim() == "1";
                case "double":
                    return double.Parse(text.Trim(), CultureInfo.InvariantCulture);
                case "dateTime.iso8601":
                    return DateTime.ParseExact(text.Trim(), new[] { DateFormat, "yyyy-MM-dd'T'HH':'mm':'ss" }, CultureInfo.InvariantCulture, DateTimeStyles.None);
                case "base64":
                    return System.Convert.FromBase64String(text.Trim());
                // A struct becomes a Dictionary<string, object>, so it binds only to a parameter
                // of that type or a base type of it, and any other parameter type ends in the
                // -32602 fault from Convert. XML-RPC.NET builds an XmlRpcStruct here and can also
                // fill a parameter of a struct or class type member by member.
                case "struct":
                    var members = new Dictionary<string, object>();
                    foreach (XmlElement member in typed.SelectNodes("member"))
                        members[member["name"].InnerText] = ParseValue(member["value"]);
                    return members;
                case "array":
                    return typed.SelectNodes("data/value").Cast<XmlElement>().Select(ParseValue).ToArray();
                case "string":
                    return text;
                default:
                    throw new XmlException("Unknown XML-RPC type: " + typed.Name);
            }
        }

        private static object Convert(object value, Type type)
        {
            if (value == null || type.IsInstanceOfType(value))
                return value;
            if (type.IsArray && value is object[])
            {
                var source = (object[])value;
                var array = Array.CreateInstance(type.GetElementType(), source.Length);
                for (var i = 0; i < source.Length; i++)
                    array.SetValue(Convert(source[i], type.GetElementType()), i);
                return array;
            }
            return System.Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A value of a type not matched below, such as a class or struct, is written as the string
        /// of its ToString(). XML-RPC.NET writes such a value's public members as an XML-RPC
        /// struct.
        /// </summary>
        private static void WriteValue(StringBuilder sb, object value)
        {
            sb.Append("<value>");
            if (value == null || value is string)
                sb.Append("<string>").Append(SecurityElementEscape((string)value ?? string.Empty)).Append("</string>");
            else if (value is int || value is short || value is byte)
                sb.Append("<i4>").Append(System.Convert.ToInt32(value).ToString(CultureInfo.InvariantCulture)).Append("</i4>");
            else if (value is bool)
                sb.Append("<boolean>").Append((bool)value ? "1" : "0").Append("</boolean>");
            else if (value is double || value is float || value is decimal)
                sb.Append("<double>").Append(System.Convert.ToDouble(value).ToString("R", CultureInfo.InvariantCulture)).Append("</double>");
            else if (value is DateTime)
                sb.Append("<dateTime.iso8601>").Append(((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture)).Append("</dateTime.iso8601>");
            else if (value is byte[])
                sb.Append("<base64>").Append(System.Convert.ToBase64String((byte[])value)).Append("</base64>");
            else if (value is IDictionary)
            {
                sb.Append("<struct>");
                foreach (DictionaryEntry entry in (IDictionary)value)
                {
                    sb.Append("<member><name>").Append(SecurityElementEscape(entry.Key.ToString())).Append("</name>");
                    WriteValue(sb, entry.Value);
                    sb.Append("</member>");
                }
                sb.Append("</struct>");
            }
            else if (value is IEnumerable)
            {
                sb.Append("<array><data>");
                foreach (var item in (IEnumerable)value)
                    WriteValue(sb, item);
                sb.Append("</data></array>");
            }
            else
                sb.Append("<string>").Append(SecurityElementEscape(value.ToString())).Append("</string>");
            sb.Append("</value>");
        }

        private static string SecurityElementEscape(string text)
        {
            return System.Security.SecurityElement.Escape(text);
        }
    }
}
