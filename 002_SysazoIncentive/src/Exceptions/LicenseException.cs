namespace Sysazo.Incentive.Exceptions
{
    /// <summary>
    /// Thrown when one more enabled user would exceed the number of users the licence allows
    /// (UserCount).
    /// </summary>
    public class LicenseException : IncentiveException
    {
        public LicenseException(int users)
            : base(string.Format("The licence allows {0} users.", users))
        {
            UserCount = users;
        }

        public int UserCount { get; private set; }
    }
}
