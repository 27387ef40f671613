// Stand-in for Telerik's RadUpload (Telerik.Web.UI control suite; not served by any registry):
// a file input; UploadedFiles gives the non-empty files posted through it.
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadUpload : WebControl
    {
        public RadUpload()
            : base(HtmlTextWriterTag.Input)
        {
        }

        public List<UploadedFile> UploadedFiles
        {
            get
            {
                var files = new List<UploadedFile>();
                var posted = Context.Request.Files;
                for (var i = 0; i < posted.Count; i++)
                    if (posted.AllKeys[i] == UniqueID && posted[i].ContentLength > 0)
                        files.Add(UploadedFile.FromHttpPostedFile(posted[i]));
                return files;
            }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            // Files are posted only by a multipart form.
            if (Page != null && Page.Form != null)
                Page.Form.Enctype = "multipart/form-data";
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            base.AddAttributesToRender(writer);
        }
    }
}
