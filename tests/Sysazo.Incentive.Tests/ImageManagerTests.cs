/*
 * Checks that ParseThumbnail splits a name into slug, size and alignment, with null for any part
 * that is absent.
 */
using Sysazo.Incentive.Logic;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    public class ImageManagerTests
    {
        [Theory]
        [InlineData("report-2024-200", "report-2024", "200", null)]
        [InlineData("photo-60x80-top", "photo", "60x80", "top")]
        [InlineData("photo", "photo", null, null)]
        public void ParseThumbnail_SplitsSlugSizeAndAlignment(string name, string slug, string size, string alignment)
        {
            Assert.Equal(new[] { slug, size, alignment }, ImageManager.ParseThumbnail(name));
        }
    }
}
