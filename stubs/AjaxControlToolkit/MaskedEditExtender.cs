// Stand-in for AjaxControlToolkit's MaskedEditExtender (not served by any registry):
// holds the input mask of its target text box, limits the box's length to it and shows the mask
// (digits as '_') while the box is empty; MaskedEditValidator checks the text against it.
// Mask characters: 9 and N a digit, L a letter, $ a letter or space, A a letter or digit, C and ? any
// character, \x the literal x, {n} repeats the previous mask character n times; anything else is literal.
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public enum MaskedEditType { None, Date, Number, Time, DateTime }

    public class MaskedEditExtender : ExtenderControlBase
    {
        public string Mask
        {
            get { return (string)ViewState["Mask"] ?? string.Empty; }
            set { ViewState["Mask"] = value; }
        }

        public MaskedEditType MaskType
        {
            get { return (MaskedEditType?)ViewState["MaskType"] ?? MaskedEditType.None; }
            set { ViewState["MaskType"] = value; }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var target = (TextBox)TargetControl;
            var prompt = Expand(Mask, (c, literal) => literal ? c.ToString() : "_");
            target.MaxLength = prompt.Length;
            target.Attributes["placeholder"] = prompt;
        }

        // The whole text must fit the mask.
        internal bool Matches(string text)
        {
            var pattern = "^" + Expand(Mask, (c, literal) => literal ? Regex.Escape(c.ToString()) : CharClass(c)) + "$";
            return Regex.IsMatch(text, pattern);
        }

        private static string CharClass(char c)
        {
            switch (c)
            {
                case '9':
                case 'N': return "[0-9]";
                case 'L': return "[A-Za-z]";
                case '$': return "[A-Za-z ]";
                case 'A': return "[A-Za-z0-9]";
                default: return ".";
            }
        }

        private static string Expand(string mask, Func<char, bool, string> map)
        {
            var sb = new StringBuilder();
            string last = null;
            for (var i = 0; i < mask.Length; i++)
            {
                var c = mask[i];
                if (c == '\\' && i + 1 < mask.Length)
                    last = map(mask[++i], true);
                else if (c == '{' && last != null && mask.IndexOf('}', i) > i)
                {
                    var end = mask.IndexOf('}', i);
                    var count = int.Parse(mask.Substring(i + 1, end - i - 1));
                    for (var n = 1; n < count; n++)
                        sb.Append(last);
                    i = end;
                    continue;
                }
                else
                    last = map(c, "9NL$AC?".IndexOf(c) < 0);
                sb.Append(last);
            }
            return sb.ToString();
        }
    }
}
