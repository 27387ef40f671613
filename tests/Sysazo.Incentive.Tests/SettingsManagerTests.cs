/*
 * Runs settings under a fresh prefix through insert, a repeated insert, lookup by key and by
 * prefix, and removal, so that only the rows this test writes match.
 */
using System.Linq;
using Sysazo.Incentive.Logic;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Settings through SettingsManager.
    /// </summary>
    public class SettingsManagerTests
    {
        [Fact]
        public void Settings_AreInsertedUpdatedFoundByPrefixAndRemoved()
        {
            string prefix = UserManagerTests.Unique("set.");
            SettingsManager.Insert(prefix + "a", "1");
            // The second Insert under the same key replaces its value, so the prefix lookup below
            // yields two settings, not three.
            SettingsManager.Insert(prefix + "a", "2");
            SettingsManager.Insert(prefix + "b", "3");

            Assert.Equal("2", SettingsManager.Get(prefix + "a"));
            Assert.Equal(new[] { prefix + "a=2", prefix + "b=3" }, SettingsManager.GetStartingWith(prefix).Select(s => s.Key + "=" + s.Value).OrderBy(s => s));

            SettingsManager.Remove(prefix + "a");
            Assert.Equal("none", SettingsManager.Get(prefix + "a", "none"));
            Assert.NotEmpty(SettingsManager.GetDatabaseVersion());
        }
    }
}
