using System.Collections.Generic;
using System.Text;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// Turns the text a user typed into a full-text condition. The text splits into terms at
    /// white space, a "quoted phrase" staying one term; characters of the condition grammar are
    /// dropped from the terms. NormalForm joins the terms as "term" AND "term"; with
    /// TrimPrefixAll each term is a prefix term ("term*"). For example, wiki "start page" gives
    /// "wiki*" AND "start page*".
    /// </summary>
    public class FullTextSearch
    {
        private const string GrammarChars = "\"*()&|!~,;[]{}";

        public FullTextSearch(string text, FullTextSearchOptions options)
        {
            SearchTerms = Split(text);

            List<string> parts = new List<string>();
            foreach (string term in SearchTerms)
            {
                parts.Add(options == FullTextSearchOptions.TrimPrefixAll ? "\"" + term + "*\"" : "\"" + term + "\"");
            }
            NormalForm = string.Join(" AND ", parts.ToArray());
        }

        /// <summary>
        /// The condition for CONTAINS/CONTAINSTABLE; empty when the text holds no term.
        /// </summary>
        public string NormalForm { get; private set; }

        /// <summary>
        /// The terms read from the text, in their order.
        /// </summary>
        public IList<string> SearchTerms { get; private set; }

        private static IList<string> Split(string text)
        {
            List<string> terms = new List<string>();
            if (text == null) return terms;

            StringBuilder term = new StringBuilder();
            bool inPhrase = false;

            foreach (char c in text)
            {
                if (c == '"')
                {
                    Add(terms, term);
                    inPhrase = !inPhrase;
                }
                else if (char.IsWhiteSpace(c) && !inPhrase)
                {
                    Add(terms, term);
                }
                else if (GrammarChars.IndexOf(c) < 0)
                {
                    term.Append(char.IsWhiteSpace(c) ? ' ' : c);
                }
            }
            Add(terms, term);

            return terms;
        }

        private static void Add(List<string> terms, StringBuilder term)
        {
            string value = term.ToString().Trim();
            term.Length = 0;

            // Runs of white space inside a phrase count as one space.
            while (value.Contains("  ")) value = value.Replace("  ", " ");

            if (value.Length > 0) terms.Add(value);
        }
    }
}
