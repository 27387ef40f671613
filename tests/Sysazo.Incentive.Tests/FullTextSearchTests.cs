/*
 * Checks how FullTextSearch with TrimPrefixAll splits a query into terms and rewrites it as quoted
 * prefix terms joined by AND, OR and NOT.
 */
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    public class FullTextSearchTests
    {
        [Fact]
        public void PhraseStaysOneTermAndEveryTermBecomesAPrefix()
        {
            // Runs of spaces shrink, so "start   page" becomes "start page". The parentheses and
            // the star around "draft" are dropped. Each term is quoted with a trailing star, and
            // the terms are joined by AND.
            var fts = new FullTextSearch("  wiki \"start   page\" (draft)* ", FullTextSearchOptions.TrimPrefixAll);

            Assert.Equal(new[] { "wiki", "start page", "draft" }, fts.SearchTerms);
            Assert.Equal("\"wiki*\" AND \"start page*\" AND \"draft*\"", fts.NormalForm);
        }

        [Fact]
        public void OrGroupAndNotKeepTheirMeaning()
        {
            // The OR right after the opening parenthesis is dropped while the group stays. NOT
            // becomes AND NOT.
            var fts = new FullTextSearch("\"exact words\" all ( OR one OR two) NOT none", FullTextSearchOptions.TrimPrefixAll);

            Assert.Equal("\"exact words*\" AND \"all*\" AND (\"one*\" OR \"two*\") AND NOT \"none*\"", fts.NormalForm);
        }

        [Fact]
        public void TextWithoutTermsGivesAnEmptyCondition()
        {
            // Empty quotes, a lone star and empty parentheses yield no terms and an empty normal
            // form.
            var fts = new FullTextSearch("\"\" * ()", FullTextSearchOptions.TrimPrefixAll);

            Assert.Empty(fts.SearchTerms);
            Assert.Equal("", fts.NormalForm);
        }
    }
}
