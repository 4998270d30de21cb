/*
 * Checks that each Checks guard rejects the input it exists to catch (null, an empty string with
 * its parameter name reported, or an object of the wrong type) with the exact exception type
 * asserted, and lets valid input pass without throwing.
 */
using System;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    public class ChecksTests {
        [Fact]
        public void EachCheckTurnsAwayWhatItIsFor() {
            Assert.Throws<ArgumentNullException>(() => Checks.CheckString(null, "name"));
            Assert.Equal("name", Assert.Throws<ArgumentException>(() => Checks.CheckString("", "name")).ParamName);
            Assert.Throws<ArgumentNullException>(() => Checks.CheckNotNull(null, "group"));
            Assert.Throws<ArgumentNullException>(() => Checks.CheckCollection(null, "samples"));
            Assert.Throws<ArgumentException>(() => Checks.CheckType("text", typeof(SampleControl), "value"));

            // An empty string passes CheckNotNull, which turns away only null, while CheckString
            // rejects it.
            Checks.CheckString("Overview", "name");
            Checks.CheckNotNull("", "hint");
            Checks.CheckCollection(new[] { "a" }, "samples");
            Checks.CheckType(new SampleControl(), typeof(SampleControl), "value");
        }
    }
}
