using System;
using System.Security.Principal;

namespace Sysazo.Incentive.Security
{
    /// <summary>
    /// The identity of a User: its user name and whether it has logged in.
    /// </summary>
    [Serializable]
    public class IncentiveIdentity : IIdentity
    {
        public IncentiveIdentity(string name)
            : this(name, false)
        {
        }

        public IncentiveIdentity(string name, bool isAuthenticated)
        {
            Name = name;
            IsAuthenticated = isAuthenticated;
        }

        public string Name { get; private set; }
        public bool IsAuthenticated { get; private set; }

        public string AuthenticationType
        {
            get { return "Incentive"; }
        }
    }
}
