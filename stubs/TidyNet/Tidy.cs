// Stand-in for TidyNet (the .NET port of HTML Tidy; not served by any registry).
// Parse reads HTML with HtmlAgilityPack and writes it back as a well-formed XHTML document
// (<html><head>..</head><body>..</body></html>); the repairs the parser made are reported as messages.
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Text;
using HtmlAgilityPack;

namespace TidyNet
{
    public enum CharEncoding { UTF8 }
    public enum DocType { Strict }
    public enum MessageLevel { Info, Warning, Error }

    public class TidyOptions
    {
        /// <summary>
        /// CharEncoding is never read in this stub: input is always read and output always written
        /// as UTF-8, while HTML Tidy follows the chosen encoding.
        /// </summary>
        public CharEncoding CharEncoding { get; set; }
        public DocType DocType { get; set; }
        /// <summary>
        /// TidyMark, SmartIndent and WrapLen are ignored in this stub, so output is neither
        /// indented nor wrapped and carries no generator meta tag, unlike HTML Tidy, which applies
        /// each of them.
        /// </summary>
        public bool TidyMark { get; set; }
        public bool Xhtml { get; set; }
        public bool SmartIndent { get; set; }
        public int WrapLen { get; set; }
        public bool NumEntities { get; set; }
    }

    public class TidyMessage
    {
        public TidyMessage(int line, int column, string message, MessageLevel level)
        {
            Line = line;
            Column = column;
            Message = message;
            Level = level;
        }

        public int Line { get; private set; }
        public int Column { get; private set; }
        public string Message { get; private set; }
        public MessageLevel Level { get; set; }

        public override string ToString()
        {
            return string.Format("line {0} column {1} - {2}: {3}", Line, Column, Level, Message);
        }
    }

    public class TidyMessageCollection : CollectionBase
    {
        public int Errors { get; set; }
        public int Warnings { get; set; }

        public void Add(TidyMessage message)
        {
            if (message.Level == MessageLevel.Error) Errors++;
            if (message.Level == MessageLevel.Warning) Warnings++;
            List.Add(message);
        }
    }

    public class Tidy
    {
        // Elements written as <x /> in XHTML.
        private static readonly string[] _empty = { "area", "base", "br", "col", "hr", "img", "input", "link", "meta", "param" };

        public TidyOptions Options { get; } = new TidyOptions();

        public void Parse(Stream input, Stream output, TidyMessageCollection messages)
        {
            var doc = new HtmlDocument();
            doc.OptionFixNestedTags = true;
            doc.OptionAutoCloseOnEnd = true;
            doc.Load(input, Encoding.UTF8);

            foreach (HtmlParseError error in doc.ParseErrors)
                messages.Add(new TidyMessage(error.Line, error.LinePosition, error.Reason, MessageLevel.Warning));

            // The body's content is either the document's own <body> or everything outside <head>.
            var root = doc.DocumentNode;
            var body = root.Descendants("body").FirstOrDefault();
            var nodes = body != null
                ? body.ChildNodes.ToList()
                : Flatten(root).Where(n => n.Name != "head" && n.Name != "!doctype" && n.Name != "title" && n.Name != "meta" && n.Name != "link").ToList();
            var title = root.Descendants("title").FirstOrDefault();

            var sb = new StringBuilder();
            if (Options.Xhtml && Options.DocType == DocType.Strict)
                sb.Append("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Strict//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd\">\r\n");
            sb.Append("<html xmlns=\"http://www.w3.org/1999/xhtml\">\r\n<head>\r\n<title>");
            if (title != null) WriteText(sb, title.InnerText);
            sb.Append("</title>\r\n</head>\r\n<body>\r\n");
            foreach (var node in nodes)
                Write(sb, node);
            sb.Append("\r\n</body>\r\n</html>\r\n");

            var bytes = new UTF8Encoding(false).GetBytes(sb.ToString());
            output.Write(bytes, 0, bytes.Length);
        }

        // Children of html (and html itself) are unwrapped, so loose content and a stray <html> both land in the body.
        private static System.Collections.Generic.IEnumerable<HtmlNode> Flatten(HtmlNode parent)
        {
            foreach (var node in parent.ChildNodes)
            {
                if (node.Name == "html")
                    foreach (var inner in Flatten(node)) yield return inner;
                else
                    yield return node;
            }
        }

        private void Write(StringBuilder sb, HtmlNode node)
        {
            switch (node.NodeType)
            {
                case HtmlNodeType.Comment:
                    var comment = ((HtmlCommentNode)node).Comment;
                    if (!comment.StartsWith("<!DOCTYPE", StringComparison.OrdinalIgnoreCase))
                        sb.Append(comment.Replace("--", "- -").Replace("<!- -", "<!--").Replace("- ->", "-->"));
                    break;
                case HtmlNodeType.Text:
                    var parentName = node.ParentNode == null ? "" : node.ParentNode.Name;
                    if (parentName == "script" || parentName == "style")
                        sb.Append(((HtmlTextNode)node).Text);
                    else
                        WriteText(sb, HtmlEntity.DeEntitize(((HtmlTextNode)node).Text));
                    break;
                case HtmlNodeType.Element:
                    var name = node.Name.ToLowerInvariant();
                    sb.Append('<').Append(name);
                    foreach (var attribute in node.Attributes)
                    {
                        var attributeName = attribute.Name.ToLowerInvariant();
                        if (attributeName.Length == 0) continue;
                        sb.Append(' ').Append(attributeName).Append("=\"");
                        // An attribute without a value (<input checked>) takes its own name, as XHTML wants.
                        WriteText(sb, attribute.Value == null || (attribute.Value.Length == 0 && attribute.QuoteType == AttributeValueQuote.WithoutValue)
                            ? attributeName
                            : HtmlEntity.DeEntitize(attribute.Value), true);
                        sb.Append('"');
                    }
                    if (_empty.Contains(name))
                    {
                        sb.Append(" />");
                        break;
                    }
                    sb.Append('>');
                    foreach (var child in node.ChildNodes)
                        Write(sb, child);
                    sb.Append("</").Append(name).Append('>');
                    break;
            }
        }

        private void WriteText(StringBuilder sb, string text, bool attribute = false)
        {
            for (var i = 0; i < text.Length; i++)
            {
                var c = text[i];
                switch (c)
                {
                    case '<': sb.Append("&lt;"); break;
                    case '>': sb.Append("&gt;"); break;
                    case '&': sb.Append("&amp;"); break;
                    case '"':
                        if (attribute) sb.Append("&quot;"); else sb.Append(c);
                        break;
                    default:
                        // NumEntities: characters outside ASCII are written as numeric entities.
                        if (c > 127 && Options.NumEntities && char.IsHighSurrogate(c) && i + 1 < text.Length)
                            sb.Append("&#").Append(char.ConvertToUtf32(c, text[++i])).Append(';');
                        else if (c > 127 && Options.NumEntities)
                            sb.Append("&#").Append((int)c).Append(';');
                        else
                            sb.Append(c);
                        break;
                }
            }
        }
    }
}
