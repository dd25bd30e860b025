using System;
using pellaDex;
using Xunit;

namespace csTests
{
    public class PellaDexTests
    {
        // Berlin (52.52 N, 13.40 E) on 21 June 2026, in summer time (UTC+2), with algorithm 3 as
        // autoSync's sonne calls it: the sun rises at 04:43 and sets at 21:33 there.
        [Fact]
        public void SunRiseAndSunSetOfBerlinAtMidsummer()
        {
            sunCalc sun = new sunCalc();
            AssertNear("04:43", sun.SunRise(2026, 6, 21, 52.52, 13.40, 2, 3));
            AssertNear("21:33", sun.SunSet(2026, 6, 21, 52.52, 13.40, 2, 3));
        }

        private static void AssertNear(string expected, string actual)
        {
            Assert.Matches(@"^\d\d:\d\d:\d\d$", actual);
            double minutes = (TimeSpan.Parse(actual) - TimeSpan.Parse(expected)).TotalMinutes;
            Assert.InRange(minutes, -5.0, 5.0);
        }
    }
}
