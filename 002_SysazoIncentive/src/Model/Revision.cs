using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A kept earlier state of a content item (dbo.Revision); Version counts from 1.
    /// </summary>
    [Serializable]
    public class Revision
    {
        public int ID { get; set; }
        public int ContentID { get; set; }
        public string Title { get; set; }
        public string Summary { get; set; }
        public string Body { get; set; }
        public string MimeType { get; set; }
        public int? Size { get; set; }
        public DateTime Created { get; set; }
        public int CreatedBy { get; set; }
        public string CreatedName { get; set; }
        public int Version { get; set; }
        public string ChangeDescription { get; set; }
    }
}
