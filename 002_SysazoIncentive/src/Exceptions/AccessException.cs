/*
 * An IncentiveException subtype that can carry an AccessMask; the constructors taking a mask store
 * it, and the parameterless one leaves it at its default.
 */
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Exceptions
{
    public class AccessException : IncentiveException
    {
        public AccessMask AccessMask { get; set; }

        public AccessException()
        {
        }

        public AccessException(AccessMask accessMask)
        {
            AccessMask = accessMask;
        }
        
        public AccessException(string message, AccessMask accessMask)
            : base(message)
        {
            AccessMask = accessMask;
        }
    }
}
