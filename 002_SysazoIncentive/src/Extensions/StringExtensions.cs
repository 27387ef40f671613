using System;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace Sysazo.Incentive.Extensions
{
    public static class StringExtensions
    {
        /// <summary>
        /// Removes the tags from the specified string
        /// </summary>
        public static string StripTags(this string input)
        {
            if (string.IsNullOrEmpty(input))
                return string.Empty;

            // convert breaks to line returns
            input = input.Replace("<br />", "\n");

            // keep a space between adjacent tags
            // remove the html
            return _tag.Replace(input.Replace("><", "> <"), string.Empty);
        }

        public static string Ellipsis(this string input, int length)
        {
            if (string.IsNullOrEmpty(input))
                return string.Empty;

            // A null or empty input gives an empty string; a length at or above the input length
            // returns the input unchanged.
            if (input.Length > length)
                return Regex.Replace(input.Substring(0, length), @"\W+$", "") + '…';

            return input;
        }

        public static string TrimLength(this string input, int length)
        {
            if (string.IsNullOrEmpty(input))
                return string.Empty;

            // Cuts without any marker; a negative length makes Substring throw.
            if (input.Length > length)
                return input.Substring(0, length);

            return input;
        }

        public static string Tidy(this string input)
        {
            if (string.IsNullOrEmpty(input))
                return string.Empty;

            var tidy = new TidyNet.Tidy();
            tidy.Options.CharEncoding = TidyNet.CharEncoding.UTF8;
            tidy.Options.DocType = TidyNet.DocType.Strict;
            tidy.Options.TidyMark = false;
            tidy.Options.Xhtml = true;
            tidy.Options.SmartIndent = true;
            // The maximum wrap length keeps tidy from inserting line breaks into long lines.
            tidy.Options.WrapLen = Int32.MaxValue;
            tidy.Options.NumEntities = true;

            var input2 = new System.IO.MemoryStream(Encoding.UTF8.GetBytes(input));
            var output = new System.IO.MemoryStream();

            var messages = new TidyNet.TidyMessageCollection();

            tidy.Parse(input2, output, messages);

            // Any error-level message aborts with an exception; warnings are ignored and the
            // output is still used.
            if (messages.Errors > 0)
                foreach (TidyNet.TidyMessage msg in messages)
                    if (msg.Level == TidyNet.MessageLevel.Error)
                        throw new Exception(msg.ToString());
                    else if (msg.Level == TidyNet.MessageLevel.Warning)
                        continue;

            input = Encoding.UTF8.GetString(output.ToArray());

            if (!string.IsNullOrEmpty(input))
            {
                // trim out the junk HTML and BODY tags that tidy adds
                var x = input.IndexOf("<body>");
                var y = input.IndexOf("</body>");
                if (x != -1 && y != -1)
                {
                    // Six is the length of the body opening tag, so x now points just past it.
                    x = x + 6;
                    input = input.Substring(x, y - x).Trim();

                    if (input.Contains("<pre"))
                    {
                        // tidy indents the <pre> content, account for this
                        var sb = new StringBuilder();
                        var z = input.IndexOf("<pre");

                        while (z != -1)
                        {
                            // Text before each pre block loses tidy's four-space indent and
                            // doubled line breaks, while the pre content itself is kept as
                            // written.
                            sb.Append(_tidyindent.Replace(input.Left(z), string.Empty).Replace("\r\n\r\n", "\r\n"));
                            input = input.Substring(z);

                            // Inside pre, the br tags tidy emits are dropped so the preformatted
                            // line breaks are not doubled.
                            sb.Append(LeftBefore(input, "</pre>").Replace("<br />", string.Empty)).Append("</pre>");
                            input = RightAfter(input, "</pre>");
                            z = input.IndexOf("<pre");

                            // After the last pre block, the remaining tail gets the same
                            // unindenting as the text between blocks.
                            if (z == -1)
                                sb.Append(_tidyindent.Replace(RightAfter(input, "</pre>"), string.Empty).Replace("\r\n\r\n", "\r\n"));
                        }

                        input = sb.ToString().Trim();
                    }
                    else
                        input = _tidyindent.Replace(input, string.Empty).Trim().Replace("\r\n\r\n", "\r\n");
                }
            }

            return input;
        }

        /// <summary>
        /// Left returns a left portion of a string for a number of characters, specified by length parameter.
        /// </summary>
        /// <param name="str">Is the string which will be processed.</param>
        /// <param name="length">Is the number defining end of substring.</param>
        /// <returns>It returns substring.</returns>
        public static string Left(this string str, int length)
        {
            // Lengths at or past the end return the whole string; a negative length throws from
            // Substring, and a null str throws as well.
            if (length >= str.Length)
                return str;

            return str.Substring(0, length);
        }

        /// <summary>
        /// Returns a string with the rightmost <paramref name="length"/> characters
        /// from the <paramref name="original"/> string.
        /// </summary>
        /// <param name="original">The source string.</param>
        /// <param name="length">The number of characters to return.</param>
        /// <returns>The rightmost <paramref name="length"/> characters from the <paramref name="original"/> string.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="original"/> is <see langword="null"/>.</exception>
        /// <exception cref="ArgumentOutOfRangeException"><paramref name="length"/> is negative.</exception>
        public static string Right(this string original, int length)
        {
            if (original == null)
                throw new ArgumentNullException("original", "Right cannot be evaluated on a null string.");

            if (length < 0)
                throw new ArgumentOutOfRangeException("length", length, "Length must not be negative.");

            if (original.Length == 0 || length == 0)
                return string.Empty;

            if (length >= original.Length)
                return original;

            return original.Substring(original.Length - length);
        }

        public static string RightAfter(this string original, string search)
        {
            return RightAfter(original, search, StringComparison.InvariantCulture);
        }

        public static string RightAfter(this string original, string search, StringComparison comparisonType)
        {
            if (original == null)
            {
                throw new ArgumentNullException("original", "The original string may not be null.");
            }

            if (search == null)
            {
                throw new ArgumentNullException("search", "The searchString string may not be null.");
            }

            // An empty search, or one longer than the source, returns the source unchanged, just
            // as when the search is not found.
            if (search.Length > original.Length || search.Length == 0)
            {
                return original;
            }

            int i = original.IndexOf(search, 0, comparisonType);

            if (i < 0)
            {
                return original;
            }

            // The part after the first match; for "a</pre>b" and "</pre>" the match is at 1, so
            // Right takes 8 - 7 = 1 character, "b".
            return Right(original, original.Length - (i + search.Length));
        }

        public static string RightAfterLast(this string original, string search)
        {
            // The search starts from the last index and runs backwards; an empty original makes
            // this start index -1.
            return RightAfterLast(original, search, original.Length - 1, StringComparison.InvariantCulture);
        }

        public static string RightAfterLast(this string original, string search, int startIndex, StringComparison comparisonType)
        {
            if (original == null)
            {
                throw new ArgumentNullException("original", "The original string may not be null.");
            }

            if (search == null)
            {
                throw new ArgumentNullException("search", "The searchString string may not be null.");
            }

            if (search.Length > original.Length || search.Length == 0)
            {
                return original;
            }

            // Finds the last occurrence at or before startIndex.
            int i = original.LastIndexOf(search, startIndex, comparisonType);

            if (i < 0)
            {
                return original;
            }

            return Right(original, original.Length - (i + search.Length));
        }

        /// <summary>
        /// Gets the portion of a string before the first occurrence of the search string.
        /// </summary>
        /// <param name="str">The source string.</param>
        /// <param name="search">The string to search for.</param>
        public static string LeftBefore(this string str, string search)
        {
            return LeftBefore(str, search, StringComparison.InvariantCulture);
        }

        /// <summary>
        /// Returns the part of the <paramref name="original"/> string before the first
        /// occurrence of <paramref name="search"/>.
        /// </summary>
        /// <param name="original">The source string.</param>
        /// <param name="search">The string to search for.</param>
        /// <param name="comparisonType">The comparison used for the search.</param>
        /// <returns>The part before <paramref name="search"/>, or <paramref name="original"/> if it is not found.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="original"/> or <paramref name="search"/> is <see langword="null"/>.</exception>
        public static string LeftBefore(this string original, string search, StringComparison comparisonType)
        {
            if (original == null)
            {
                throw new ArgumentNullException("original", "The original string may not be null.");
            }

            if (search == null)
            {
                throw new ArgumentNullException("search", "Search string may not be null.");
            }

            // An empty or over-long search, or no match at all, returns the whole original string.
            if (search.Length > original.Length || search.Length == 0)
            {
                return original;
            }

            int i = original.IndexOf(search, 0, comparisonType);
            if (i < 0)
            {
                return original;
            }

            return Left(original, i);
        }

        /// <summary>
        /// The non-greedy match with Singleline removes each tag on its own, including tags that
        /// span line breaks.
        /// </summary>
        internal static Regex _tag = new Regex("<.*?>", RegexOptions.IgnoreCase | RegexOptions.Compiled | RegexOptions.Singleline);
        /// <summary>
        /// Multiline anchors ^ at every line start, so one four-space indent level comes off each
        /// line.
        /// </summary>
        internal static Regex _tidyindent = new Regex("^    ", RegexOptions.Compiled | RegexOptions.Multiline);
    }
}
