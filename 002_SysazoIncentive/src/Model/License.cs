using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// The licence as judged by the licence server: Valid only when the server accepted Key;
    /// Reason tells why not.
    /// </summary>
    public class License
    {
        public string Key { get; set; }
        public bool Valid { get; set; }
        public string Name { get; set; }
        public int Users { get; set; }
        public DateTime Expires { get; set; }
        public string Reason { get; set; }
    }
}
