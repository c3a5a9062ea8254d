/*
 * Loads WhiteList configs and checks the skip count that Lookup returns for each name. It also
 * checks that a repeated entry throws and that the options UI's saved output loads back.
 */
using System;
using System.Net;
using WelviLix.SimpleDNS.Plugin;
using Xunit;

namespace DomWhitelist.Tests
{
    public class WhiteListTests
    {
        /// <summary>
        /// Returns the skip count WhiteList gives an A query from loopback; the tests expect 0 for
        /// names the list does not match.
        /// </summary>
        private static int Skip(WhiteList list, string name)
        {
            return list.Lookup(IPAddress.Loopback, DomainName.Parse(name), DNSRRType.A);
        }

        [Fact]
        public void SkipsForExactAndWildcardEntriesOnly()
        {
            var list = new WhiteList();
            list.LoadConfig(modPipeEncoder.PipeEncode(new[] { "1", "3", "exact.org", "*.wild.net" }));
            Assert.Equal(3, Skip(list, "EXACT.org"));
            // An exact entry covers only that name, not the names below it.
            Assert.Equal(0, Skip(list, "sub.exact.org"));
            // A wildcard entry covers its own name as well as names at any depth below it.
            Assert.Equal(3, Skip(list, "wild.net"));
            Assert.Equal(3, Skip(list, "a.b.wild.net"));
            Assert.Equal(0, Skip(list, "other.net"));
        }

        [Fact]
        public void RepeatedEntryFailsTheLoad()
        {
            Assert.Throws<ArgumentException>(() => new WhiteList().LoadConfig("1|1|a.org|A.org"));
        }

        [Fact]
        public void OptionsUISavesAConfigThatLoads()
        {
            var ui = new WhiteList().GetOptionsUI();
            // Skip count 2, with x.org exact and y.org wildcard, so z.y.org matches and z.x.org
            // does not.
            ui.LoadData("1|2|x.org|*.y.org");
            var list = new WhiteList();
            list.LoadConfig(ui.SaveData());
            Assert.Equal(2, Skip(list, "z.y.org"));
            Assert.Equal(0, Skip(list, "z.x.org"));
        }
    }
}
