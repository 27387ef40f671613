// Stand-in for XML-RPC.NET's XmlRpcFaultException (CookComputing.XmlRpc; not served by any registry):
// thrown by a service method, it is answered as an XML-RPC fault with its code and string.
using System;

namespace CookComputing.XmlRpc
{
    public class XmlRpcFaultException : ApplicationException
    {
        public XmlRpcFaultException(int faultCode, string faultString)
            : base(faultString)
        {
            FaultCode = faultCode;
            FaultString = faultString;
        }

        public int FaultCode { get; private set; }
        public string FaultString { get; private set; }
    }
}
