/*
 * Checks that LocalizedStrings returns the table's text for a known key and throws
 * KeyNotFoundException for an unknown one, unless NoMissingKeyException is set, in which case the
 * key itself comes back. It also checks that an object stored in a SettingsStore and written with
 * Save is read back by a second store opened on the same file.
 */
using System.Collections.Generic;
using System.IO;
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

        /// <summary>
        /// A public type with a public list field, so the store has an object of its own type to
        /// write and restore.
        /// </summary>
        public class Liste
        {
            public List<string> Dateien = new List<string>();
        }

        [Fact]
        public void SettingsStoreKeepsItsObjectsAcrossASave()
        {
            // A fresh GUID directory makes sure the file does not exist yet, which is why the
            // first lookup must be null.
            string file = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("N"), "s.xml");
            SettingsStore s = new SettingsStore(file);
            Assert.Null(s["MRU"]);
            s["MRU"] = new Liste { Dateien = { "a.xml", "b.xml" } };
            s.Save();

            // The key is read as "mru" although it was stored as "MRU", so the lookup must not
            // depend on case.
            Liste back = (Liste)new SettingsStore(file)["mru"];
            Assert.Equal(new[] { "a.xml", "b.xml" }, back.Dateien);
            Directory.Delete(Path.GetDirectoryName(file), true);
        }
    }
}
