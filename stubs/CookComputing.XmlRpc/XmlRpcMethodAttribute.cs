// Stand-in for XML-RPC.NET's XmlRpcMethodAttribute (CookComputing.XmlRpc; not served by any registry):
// names the XML-RPC method that a public method of an XmlRpcService answers.
using System;

namespace CookComputing.XmlRpc
{
    [AttributeUsage(AttributeTargets.Method)]
    public class XmlRpcMethodAttribute : Attribute
    {
        public XmlRpcMethodAttribute(string method)
        {
            Method = method;
        }

        public string Method { get; private set; }
        public string Description { get; set; }
    }
}
