using System.Collections.Generic;
using Evdavik.GlobalRes;
using Xunit;

namespace Evdavik.Tests
{
    public class GlobalResTests
    {
        [Fact]
        public void LocalizedStringsReadTheTableAndFollowNoMissingKeyException()
        {
            LocalizedStrings s = new LocalizedStrings();
            Assert.Equal("Öffnen", s["FileOpen.Text"]);
            Assert.Throws<KeyNotFoundException>(() => s["No.Such.Key"]);
            s.NoMissingKeyException = true;
            Assert.Equal("No.Such.Key", s["No.Such.Key"]);
        }
    }
}
