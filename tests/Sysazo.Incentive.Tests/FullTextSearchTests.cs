using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    public class FullTextSearchTests
    {
        [Fact]
        public void PhraseStaysOneTermAndEveryTermBecomesAPrefix()
        {
            var fts = new FullTextSearch("  wiki \"start   page\" (draft)* ", FullTextSearchOptions.TrimPrefixAll);

            Assert.Equal(new[] { "wiki", "start page", "draft" }, fts.SearchTerms);
            Assert.Equal("\"wiki*\" AND \"start page*\" AND \"draft*\"", fts.NormalForm);
        }

        [Fact]
        public void TextWithoutTermsGivesAnEmptyCondition()
        {
            var fts = new FullTextSearch("\"\" * ()", FullTextSearchOptions.TrimPrefixAll);

            Assert.Empty(fts.SearchTerms);
            Assert.Equal("", fts.NormalForm);
        }
    }
}
