// Stand-in for TidyNet (not served by any registry): SKELETON, to be replaced (issue 3).
using System;
using System.Collections;
using System.IO;

namespace TidyNet
{
    public enum CharEncoding { UTF8 }
    public enum DocType { Strict }
    public enum MessageLevel { Info, Warning, Error }

    public class TidyOptions
    {
        public CharEncoding CharEncoding { get; set; }
        public DocType DocType { get; set; }
        public bool TidyMark { get; set; }
        public bool Xhtml { get; set; }
        public bool SmartIndent { get; set; }
        public int WrapLen { get; set; }
        public bool NumEntities { get; set; }
    }

    public class TidyMessage
    {
        public MessageLevel Level { get; set; }
    }

    public class TidyMessageCollection : CollectionBase
    {
        public int Errors { get; set; }
    }

    public class Tidy
    {
        public TidyOptions Options { get; } = new TidyOptions();
        public void Parse(Stream input, Stream output, TidyMessageCollection messages) { throw new NotImplementedException(); }
    }
}
