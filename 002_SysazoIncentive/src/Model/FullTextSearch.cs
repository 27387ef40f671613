using System.Collections.Generic;
using System.Text;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// Turns the text a user typed into a full-text condition. The text splits into terms at
    /// white space, a "quoted phrase" staying one term; characters of the condition grammar are
    /// dropped from the terms. NormalForm joins the terms as "term" AND "term"; with
    /// TrimPrefixAll each term is a prefix term ("term*"). For example, wiki "start page" gives
    /// "wiki*" AND "start page*". The words OR and NOT and parentheses keep their meaning, as the
    /// advanced search writes them: a ( OR b OR c) NOT d gives "a*" AND ("b*" OR "c*") AND NOT "d*".
    /// </summary>
    public class FullTextSearch
    {
        private const string GrammarChars = "\"*()&|!~,;[]{}";

        public FullTextSearch(string text, FullTextSearchOptions options)
        {
            SearchTerms = new List<string>();

            // Operators stand in the token list as grammar characters, which no term holds:
            // "(" and ")", "|" for OR and "!" for NOT.
            List<string> parts = new List<string>();
            string join = " AND ";
            int depth = 0;
            foreach (string token in Split(text))
            {
                bool operand = parts.Count > 0 && parts[parts.Count - 1] != "(";
                if (token == "|")
                {
                    if (operand) join = " OR ";
                }
                else if (token == "!")
                {
                    join = operand ? " AND NOT " : null;
                }
                else if (token == ")")
                {
                    if (depth == 0) continue;
                    depth--;
                    if (!operand) RemoveGroup(parts);
                    else if (parts[parts.Count - 2] == "(") parts.RemoveAt(parts.Count - 2);
                    else parts.Add(")");
                    join = " AND ";
                }
                else
                {
                    // NOT with nothing before it to exclude from: its term is left out.
                    if (join == null) { join = " AND "; continue; }
                    if (operand) parts.Add(join);
                    join = " AND ";
                    if (token == "(") { parts.Add("("); depth++; continue; }
                    SearchTerms.Add(token);
                    parts.Add(options == FullTextSearchOptions.TrimPrefixAll ? "\"" + token + "*\"" : "\"" + token + "\"");
                }
            }
            for (; depth > 0; depth--)
            {
                if (parts.Count > 0 && parts[parts.Count - 1] != "(") parts.Add(")");
                else RemoveGroup(parts);
            }
            NormalForm = string.Concat(parts.ToArray());
        }

        /// <summary>
        /// Drops an empty group: its "(" and the operator before it.
        /// </summary>
        private static void RemoveGroup(List<string> parts)
        {
            parts.RemoveAt(parts.Count - 1);
            if (parts.Count > 0 && parts[parts.Count - 1].StartsWith(" ")) parts.RemoveAt(parts.Count - 1);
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
                    Add(terms, term, true);
                }
                else if ((c == '(' || c == ')') && !inPhrase)
                {
                    Add(terms, term, true);
                    terms.Add(c.ToString());
                }
                else if (GrammarChars.IndexOf(c) < 0)
                {
                    term.Append(char.IsWhiteSpace(c) ? ' ' : c);
                }
            }
            Add(terms, term, true);

            return terms;
        }

        private static void Add(List<string> terms, StringBuilder term, bool word = false)
        {
            string value = term.ToString().Trim();
            term.Length = 0;

            // The words OR and NOT outside a phrase are operators.
            if (word && (value == "OR" || value == "NOT")) value = value == "OR" ? "|" : "!";

            // Runs of white space inside a phrase count as one space.
            while (value.Contains("  ")) value = value.Replace("  ", " ");

            if (value.Length > 0) terms.Add(value);
        }
    }
}
