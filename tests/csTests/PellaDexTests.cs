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

        // Fairbanks (64.84 N, 147.72 W, UTC-8) on 21 June 2026: the sun is still up at local
        // midnight, sets at 00:48 and rises at 02:57 (its centre some ten minutes later); at Tromsø
        // (69.65 N, UTC+2) it never sets.
        [Fact]
        public void SunRiseWithTheSunUpAtMidnight()
        {
            sunCalc sun = new sunCalc();
            AssertNear("02:57", sun.SunRise(2026, 6, 21, 64.84, -147.72, -8, 3), 15.0);
            Assert.Equal("", sun.SunRise(2026, 6, 21, 69.65, 18.96, 2, 3));
        }

        // Nuku'alofa (21.14 S, 175.20 W) keeps UTC+13: the sun rises at 07:17 and sets at 18:08.
        [Fact]
        public void SunRiseAndSunSetInAZoneOfThirteenHours()
        {
            sunCalc sun = new sunCalc();
            AssertNear("07:17", sun.SunRise(2026, 6, 21, -21.14, -175.20, 13, 3));
            AssertNear("18:08", sun.SunSet(2026, 6, 21, -21.14, -175.20, 13, 3));
        }

        private static void AssertNear(string expected, string actual, double tolerance = 5.0)
        {
            Assert.Matches(@"^\d\d:\d\d:\d\d$", actual);
            double minutes = (TimeSpan.Parse(actual) - TimeSpan.Parse(expected)).TotalMinutes;
            Assert.InRange(minutes, -tolerance, tolerance);
        }
    }
}
