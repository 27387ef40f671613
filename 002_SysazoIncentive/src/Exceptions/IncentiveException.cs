using System;

namespace Sysazo.Incentive.Exceptions
{
    /// <summary>
    /// Base of the exceptions of the product.
    /// </summary>
    public class IncentiveException : Exception
    {
        public IncentiveException()
        {
        }

        public IncentiveException(string message)
            : base(message)
        {
        }
    }
}
