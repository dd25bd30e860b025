/*
 * Computes the sun's azimuth and elevation in degrees from a date, a local clock time, latitude,
 * longitude and a time-zone offset, using one of three formula sets, and derives sunrise and
 * sunset clock strings from them. The position routines return nothing; each writes its result
 * into the two private fields. SunRise and SunSet read SunHeight right after every SunPosition
 * call. They step through the day in 900-second steps to bracket a horizon crossing, then narrow
 * it by halving steps to about one second.
 */
using System;

namespace pellaDex
{
    public class sunCalc
    {
        /// <summary>
        /// Azimuth in degrees from the last position call. Every call of algorithm 1, 2 or 3
        /// overwrites it; any other algorithm number leaves it unchanged.
        /// </summary>
        private double SunAzimuth;
        /// <summary>
        /// Elevation in degrees from the last position call, including a refraction term for
        /// algorithms 1 and 3. SunRise and SunSet test only its sign.
        /// </summary>
        private double SunHeight;
        public sunCalc()
        {
            SunAzimuth = 0.0;
            SunHeight = 0.0;
        }

        /// <summary>
        /// Asks the machine's current time zone whether daylight saving time is in effect at this
        /// moment. The answer depends on the clock and the system settings, not on any date passed
        /// to the position methods.
        /// </summary>
        public bool isSommer()
        {
            System.TimeZone zone = System.TimeZone.CurrentTimeZone;
            DateTime d = System.DateTime.Now;
            return zone.IsDaylightSavingTime(d);
        }

        /// <summary>
        /// Gives 2 while daylight saving is in effect, otherwise 1.
        /// </summary>
        public int timeWert()
        {
            if (isSommer()) return 2; else return 1;
        }

        private static double roundnum(double num, int place)
        {
            /* round number to given decimal place */
            double w = num * Math.Pow(10, place);
            // This works out to Math.Floor(w + 0.5), so halves round upward: w = 2.5 gives 3, w =
            // -2.5 gives -2 and w = -2.7 gives -3.
            w = Math.Sign(w) * Math.Abs(Math.Floor(w + 0.5)); //fix bugs in floor-function
            return w / Math.Pow(10, place);
        }

        /// <summary>
        /// Because roundnum(x - 0.5, 0) equals Math.Floor(x), this rounds toward negative infinity,
        /// not toward zero: trunc(2.9) is 2 and trunc(-1.2) is -2. The modulo reductions in SolPos
        /// depend on that. The checked cast throws OverflowException outside the int range.
        /// </summary>
        private int trunc(double x)
        {
            return checked((int)roundnum(x - 0.5, 0));
        }

        private double atan2(double y, double x)
        {
            /* my atan2 function using atan */
            double halfPi = 1.57079632679490;

            /* special cases */
            if (x == 0.0)
            {
                // A vertical vector's angle is pi/2.
                if (y > 0.0) { return halfPi; }
                else if (y < 0.0) { return -halfPi; }
                else
                    return 0.0;
            }
            // Math.Atan only spans -pi/2..pi/2, so a vector with negative x is moved into the left
            // half-plane by adding or subtracting pi. For example, y = 1 and x = -1 gives -pi/4 +
            // pi = 3pi/4.
            double w = Math.Atan(y / x);
            if (x > 0.0) { return w; }
            else if (y >= 0.0) { return w + Math.PI; }
            else
                return w - Math.PI;
        }

        private double rad(double grad)
        {
            return (grad * Math.PI / 180.0);
        }

        private double grad(double rad)
        {
            return (rad * 180.0 / Math.PI);
        }

        /// <summary>
        /// Returns the day number within the year, 1 to 366. DateTime throws
        /// ArgumentOutOfRangeException for an impossible date such as month 13, so all three
        /// position methods, and SunRise and SunSet with them, throw as well.
        /// </summary>
        private double DayOfYear(int year, int month, int day)
        {
            return new DateTime(year, month, day).DayOfYear;
        }

        /// <summary>
        /// timezone is the number of hours subtracted from the clock time to get universal time.
        /// Latitude and longitude are in degrees, and the result goes to SunAzimuth and SunHeight.
        /// </summary>
        private void SunPositionSUNAE(int year, int month, int day, double hour, double min, double sec, double lat, double lon, int timezone)
        {
            /* start main */
            double twopi = 2.0 * Math.PI;
            double yearl = year - 1980;

            /* number of leap days since 1980.0 */
            double leaps = Math.Truncate(yearl / 4.0);

            /* time of day in universal time */
            double uthour = hour + 1.0 * (min + sec / 60.0) / 60 - timezone;

            /* Julian day number since 1980.0 is needed for calculations */
            double julnum = yearl * 365.0 + leaps + DayOfYear(year, month, day) - 1.0 + uthour / 24.0;
            // These corrections give consecutive years the right spacing. At 0 h UT on day 1,
            // yearl 3, 4 and 5 give julnum 1095, 1460 and 1826, which are 365 and 366 days apart.
            if (yearl == leaps * 4) julnum -= 1.0;
            // For negative yearl, Math.Truncate rounds leaps toward zero, so a year that is not a
            // multiple of 4 loses one more day. On day 1, yearl -4 and -3 give -1462 and -1096,
            // which are 366 days apart.
            if (yearl < 0 && yearl != leaps * 4) julnum -= 1.0;

            /* Epoch time in radians */
            double  epoch = rad(360.0 * julnum / 365.25);

            /* Mean anomaly in radians */
            double m = -0.031271 - 0.000000453963 * julnum + epoch;

            /* Mean longitude in radians */
            double l = 4.900968 + 0.000000367474 * julnum + (0.033434 - 0.0000000023 * julnum) * Math.Sin(m) + 0.000349 * Math.Sin(2.0 * m) + epoch;

            /* obliquity of the ecliptic */
            double obleps = 0.409140 - 0.0000000062149 * julnum;

            /* right ascension */
            double ra = Math.Atan2(Math.Sin(l) * Math.Cos(obleps), Math.Cos(l));
            // Math.Atan2 returns -pi..pi, so a negative right ascension is moved into 0..2pi.
            if (ra < 0.0) ra = ra + twopi;

            /* declination */
            double dec = Math.Asin(Math.Sin(l) * Math.Sin(obleps));

            /* compute Greenwich mean sidereal time */
            double gmst = 1.759335 + twopi * (julnum / 365.25 - yearl) + 0.000000369400 * julnum;
            // Only one turn is removed, and lmst and ha are not fully reduced either. That does
            // not change the result, because they reach the output only through sin and cos.
            if (gmst > twopi) gmst = gmst - twopi;

            /* compute local mean sidereal time */
            double lmst = gmst + rad(uthour * 15.0 + lon);
            if (lmst > twopi) lmst = lmst - twopi;

            /* compute hour angle in radians */
            double ha = ra - lmst;

            double apparentElevation, azimuth;

            /* convert latitude to radians */
            double latsun = rad(lat);

            /* azimuth and elevation */
            double el = Math.Sin(latsun) * Math.Sin(dec) + Math.Cos(latsun) * Math.Cos(dec) * Math.Cos(ha);
            // Rounding can push the cosine formula slightly past ±1, where Math.Asin would return
            // NaN. Clamping keeps the elevation defined.
            if (el > 1.0) { el = 1.0; }
            if (el < -1.0) { el = -1.0; }
            double elv = grad(Math.Asin(el));
            // The refraction term is in degrees and is added to the geometric elevation. At elv =
            // 0 it is 3.51561 * 0.1594, about 0.56 degrees.
            double atmosrefrac = 3.51561 * (0.1594 + 0.0196 * elv + 0.00002 * elv * elv) / (1.0 + 0.505 * elv + 0.0845 * elv * elv);
            apparentElevation = elv + atmosrefrac;
            // Math.Asin of this ratio only yields -90..90 degrees, so the test below decides
            // whether the angle is mirrored.
            double az = Math.Cos(dec) * Math.Sin(ha) / Math.Cos(rad(elv));
            if (az > 1.0) { az = 1.0; }
            if (az < -1.0) { az = -1.0; }
            azimuth = grad(Math.Asin(az));
            // Worked values: an arcsine of 60 gives SunAzimuth 120 when this test fails and 60
            // when it holds, and -30 gives 210 or 330. At latitude 0 the ratio becomes infinite,
            // so for a nonzero declination only its sign decides.
            if (Math.Sin(rad(apparentElevation)) <= Math.Sin(dec) / Math.Sin(latsun))
            {
                if (azimuth < 0.0) azimuth += 360.0;
                azimuth = 180.0 - azimuth;
            }
            SunAzimuth = 180.0 - azimuth;
            SunHeight = apparentElevation;
        }

        private void SunPositionSolPos(int year, int month, int day, double hour, double min, double sec, double lat, double lon, double timezone)
        {
            double p, q;

            double iyear = year;

            double daynum, pressure, tempVal;
            double elapseconds, elapsedays;
            double solarZenith, geometricElevation, refractionCorrection;
            double cosazimuth = 0;

            // Offsets beyond plus or minus 12 hours are folded by a whole day, which keeps the
            // time of day.
            if (timezone < -12.0)
            {
                timezone = timezone + 24.0;
            }
            if (timezone > 12.0)
            {
                timezone = timezone - 24.0;
            }

            // The fixed temperature and pressure are used only in the refraction scale factor p
            // near the end.
            tempVal = 25.0;
            pressure = 1013.0;

            // calculate daynum
            daynum = DayOfYear(year, month, day);

            // A two-digit year is counted as 19xx (85 becomes 1985) for the elapsed-day sum.
            // daynum above was already taken from the year as passed.
            if (iyear < 0) iyear = 2001; else if (iyear < 100) iyear = 1900 + iyear;

            // calculate sun position
            // calculate elapseday, elapsecent
            // extended elapseday:  number of days, including fraction, since noon Jan 1, 1949
            // add 2415018.5 to get Julian day; add 2415018.5 + 2400000.5 to get astro Jday

            elapseconds = hour * 3600 + min * 60 + sec;
            // From here the variable holds universal time in hours: 14:30:00 at timezone 2 gives
            // 14.5 - 2 = 12.5.
            elapseconds = elapseconds / 3600 - timezone;  // convert from local time zone to greenwich mean time
            double numleapyrs = iyear - 1949;
            // trunc floors, so before 1949 the leap count rounds down; numleapyrs -1 gives -1.
            double leaps = trunc(numleapyrs / 4.0);           // leap days since noon, Jan 1, 1949
            elapsedays = 32916.5 + numleapyrs * 365 + leaps + daynum + elapseconds / 24.0;
            // Only years divisible by 100 but not by 400 lose a day here; iyear 2000 keeps it.
            if (iyear % 100 == 0 && iyear % 400 != 0) elapsedays--;   // long century adjustment

            // calculate mean longitude and anomaly using formulas of minimum accuracy (deg)

            double meanlong = 280.46 + 0.9856474 * (elapsedays - 51545.0);
            // Because trunc floors, this already lands in 0..360 for negative values: -10 gives
            // -10 - 360 * (-1) = 350. The following check matters only if a negative value still
            // remains.
            meanlong = meanlong - 360 * trunc(meanlong / 360);
            if (meanlong < 0.0) meanlong += 360;
            double meananom = 357.528 + 0.9856003 * (elapsedays - 51545.0);
            meananom = meananom - 360 * trunc(meananom / 360);
            if (meananom < 0.0) meananom += 360;

            // calculate equation of center and true longitude and anomaly
            // equation of center good to .01 deg; good enough for solpos

            double sunlongT = meanlong + 1.915 * Math.Sin(rad(meananom)) + 0.020 * Math.Sin(2 * rad(meananom));
            sunlongT = sunlongT - 360 * trunc(sunlongT / 360);
            if (sunlongT < 0.0) sunlongT += 360;

            // calculate obliquity of the ecliptic
            // only good to .01 deg use eq. 21-4c if better solution is needed
            // solpos (Michalsky) uses .409167 - 6.2140e-9 * elapsdays

            double obliquityT = 23.439 + 0.0000004 * (elapsedays - 51545.0);
            // Declination in degrees, from sin(dec) = sin(obliquity) * sin(true longitude).
            double declination = grad(Math.Asin(Math.Sin(rad(obliquityT)) * Math.Sin(rad(sunlongT))));

            // calculate right ascension
            // solpos method

            double y = Math.Cos(rad(obliquityT)) * Math.Sin(rad(sunlongT));
            double x = Math.Cos(rad(sunlongT));
            double rightascensionT = grad(Math.Atan2(y, x));
            // Math.Atan2 keeps the quadrant, and a negative right ascension is shifted into
            // 0..360.
            if (rightascensionT < 0) rightascensionT = rightascensionT + 360;

            // calculate Greenwich hourangle using methods of minimum accuracy
            // convert greenwich sidereal time to degrees by multiplying by 15
            // calculate Greenwich sidereal time at Greenwich meridian at zero GMT,
            // modulus 24    0.0657098242 = 360deg/365.2422days/24hrs
            // add elapseconds since 12 noon Jan 1, 1949, modulus 24
            // convert greenwich sidereal time to degrees by multiplying by 15
            // Greenwich hourly angle = GST - right ascension (mod 360)

            double gmst = 6.697375 + 0.0657098242 * (elapsedays - 51545.0) + elapseconds;
            // gmst is in hours here, because elapseconds holds universal time in hours. Flooring
            // by 24 brings it into 0..24 before it is turned into degrees.
            gmst = gmst - (24 * trunc(gmst / 24.0));
            if (gmst < 0) gmst = gmst + 24.0;
            double localsidereal = gmst * 15 + lon;  // local sidereal time = Greenwich sidereal time + longitude
            localsidereal = localsidereal - 360 * trunc(localsidereal / 360.0);
            if (localsidereal < 0) localsidereal = localsidereal + 360;
            // The hour angle is wrapped into -180..180 so that its sign can choose the azimuth
            // half further down.
            double hourangle = localsidereal - rightascensionT;  // local hour angle = local sidereal time - right ascension
            if (hourangle < -180)
                hourangle = hourangle + 360;
            else if (hourangle > 180)
                hourangle = hourangle - 360;

            double cosdec = Math.Cos(rad(declination));
            double cosha = Math.Cos(rad(hourangle));
            double coslat = Math.Cos(rad(lat));
            double sindec = Math.Sin(rad(declination));
            double sinlat = Math.Sin(rad(lat));
            double coszenith = sindec * sinlat + cosdec * coslat * cosha;
            if (coszenith > 1)
                coszenith = 1;
            else if (coszenith < -1)
                coszenith = -1;
            solarZenith = grad(Math.Acos(coszenith));      // 90 deg - solarZenith = elevation
            // Capping the zenith angle at 99 keeps the geometric elevation at -9 or above, so the
            // refraction bands below get bounded input.
            if (solarZenith > 99) solarZenith = 99;

            // calculate solar azimuth

            double sinzen = Math.Sin(rad(solarZenith));
            double coszen = Math.Cos(rad(solarZenith));
            double denom = sinzen * coslat;
            // Near the zenith or a pole the denominator falls below 0.001 and cosazimuth stays 0.
            // The azimuth then comes out as 90, or 270 when the hour angle is positive.
            if (Math.Abs(denom) >= 0.001) { cosazimuth = (coszen * sinlat - sindec) / denom; }
            if (cosazimuth > 1.0)
            {
                cosazimuth = 1.0;
            }
            else
            {
                if (cosazimuth < -1.0)
                {
                    cosazimuth = -1.0;
                }
            }
            // cosazimuth 1 gives 180 and -1 gives 0. A positive hour angle then replaces the value
            // with 360 minus it, so 120 becomes 240.
            double azimuth = 180.0 - grad(Math.Acos(cosazimuth));
            if (hourangle > 0.0) azimuth = 360.0 - azimuth;

            // correct solar elevation at low sun angles for atmospheric refraction

            geometricElevation = 90.0 - solarZenith;
            // Refraction is computed in arcseconds by elevation band: none above 85, a tangent
            // series from 5 up, a polynomial down to -0.575, and -20.774 / tan below that.
            if (geometricElevation > 85.0) { refractionCorrection = 0.0; }
            else
            {
                q = Math.Tan(rad(geometricElevation));
                if (geometricElevation >= 5.0)
                {
                    refractionCorrection = 58.1 / q - 0.07 / (q * q * q) + 0.000086 / (q * q * q * q * q);
                }
                else
                {
                    if (geometricElevation >= -0.575)
                    {
                        refractionCorrection = 1735.0 + geometricElevation *
                            (-518.2 + geometricElevation * (103.4 + geometricElevation * (-12.79 + geometricElevation * 0.711)));
                    }
                    else
                    {
                        refractionCorrection = -20.774 / q;
                    }
                }
            }
            // With 1013 and 25, p is 283/298, about 0.95. Dividing by 3600 converts arcseconds to
            // degrees, so the 1735 arcseconds at elevation 0 add about 0.458 degrees.
            p = pressure * 283.0 / (1013.0 * (273 + tempVal));
            refractionCorrection = (refractionCorrection * p) / 3600;

            SunAzimuth = azimuth;
            SunHeight = geometricElevation + refractionCorrection;

        }


        /// <summary>
        /// This form has no refraction term and rounds both outputs to three decimals.
        /// </summary>
        private void SunPositionDIN(int year, int month, int day, double hour, double min, double sec, double lat, double lon, double timezone)
        {
            double iyear = year;
            double theta_0;
            double hourAngle, sinElevation, elevation, azimuth;
            double declination;

            double number_daynum = 365;
            // Leap years are decided here only by divisibility by 4.
            if (iyear % 4 == 0) number_daynum += 1.0;


            theta_0 = DayOfYear(year, month, day);

            double Td;
            Td = hour + 0.01666666666666666666 * min + 0.0002777777777777778 * sec - timezone + 1.0;
            // Together with the previous line this gives universal time plus lon / 15 hours. For
            // hour 12, timezone 1 and lon 15, Td is 12 - 1 + 1 - 0 = 12.
            Td = Td - 4.0 * (15.0 - lon) / 60;

            // The day angle is in degrees, and Td / 24, a fraction of the day, is added to it
            // directly.
            theta_0 = theta_0 * 360.0 / number_daynum + Td / 24.0;

            declination = 0.3948 - 23.2559 * Math.Cos(rad(theta_0 + 9.1))
                        - 0.3915 * Math.Cos(rad(2.0 * theta_0 + 5.4))
                        - 0.1764 * Math.Cos(rad(3.0 * theta_0 + 26.0));


            double E;
            // E is in minutes; it is added as E / 60 hours to get the solar time below.
            E = 0.0066 + 7.3525 * Math.Cos(rad(theta_0 + 85.9)) +
                    9.9359 * Math.Cos(rad(2.0 * theta_0 + 108.9))
                    + 0.3387 * Math.Cos(rad(3.0 * theta_0 + 105.2));

            double solarTime = Td + E / 60;
            // The hour angle is positive before solar noon: solarTime 9 gives 45 and solarTime 15
            // gives -45.
            hourAngle = (12.0 - solarTime) * 15.0;

            sinElevation = Math.Cos(rad(hourAngle)) * Math.Cos(rad(lat))
                                     * Math.Cos(rad(declination)) +
                   Math.Sin(rad(lat)) * Math.Sin(rad(declination));

            if (sinElevation > 1.0) sinElevation = 1.0;
            if (sinElevation < -1.0) sinElevation = -1.0;

            elevation = grad(Math.Asin(sinElevation));

            // Math.Acos returns 0..180, so the time test below picks the half of the sky. For
            // example, dez 0 gives 90 before solar noon and 270 after it.
            double dez = (Math.Sin(rad(elevation)) * Math.Sin(rad(lat)) -
                              Math.Sin(rad(declination))) / (Math.Cos(rad(elevation)) * Math.Cos(rad(lat)));
            if (dez > 1.0) dez = 1.0;
            if (dez < -1.0) dez = -1.0;

            azimuth = grad(Math.Acos(dez));


            // A negative solarTime, which can occur just after midnight, is handled like the
            // afternoon case.
            if (solarTime > 12.0 || solarTime < 0.0)
            {
                azimuth = 180 + azimuth;
            }
            else
            {
                azimuth = 180.0 - azimuth;
            }
            SunAzimuth = Math.Round(azimuth * 1000.0) / 1000.0;
            SunHeight = Math.Round(elevation * 1000.0) / 1000.0;
        }

        /// <summary>
        /// Algorithm 1 runs SUNAE, 2 runs DIN and 3 runs SolPos. Any other value runs nothing, so
        /// the fields keep what the previous call set, or 0 on a fresh instance. The int timezone
        /// is widened to double for the DIN and SolPos forms.
        /// </summary>
        private void SunPosition(int year, int month, int day, double hour, double min, double sec, double lat, double lon, int timezone, int algorithm)
        {
            if (algorithm == 1)
            {
                SunPositionSUNAE(year, month, day, hour, min, sec, lat, lon, timezone);
            }
            if (algorithm == 2)
            {
                SunPositionDIN(year, month, day, hour, min, sec, lat, lon, timezone);
            }
            if (algorithm == 3)
            {
                SunPositionSolPos(year, month, day, hour, min, sec, lat, lon, timezone);
            }
        }
        private string TimeToStr(double hour, double min, double sec)
        {
            string text = "";
            // A whole minute is carried when seconds exceed 59, and a whole hour when minutes
            // exceed 59. So 6, 5, 59.6 prints as 06:06:00. Hour 24 is kept, because only values
            // above 24 are reduced.
            if (sec > 59)
            {
                min = min + 1;
                sec = 0;
            }
            if (min > 59)
            {
                hour = hour + 1;
                min = 0;
            }
            if (hour > 24) hour -= 24;

            if (hour < 10) text = "0";
            text = text + hour + ":";
            if (min < 10) text = text + "0";
            text = text + min + ":";
            // Padding is decided on the rounded seconds, so 9.6 prints as 10 with no leading zero.
            if (Math.Round(sec) < 10) text += "0";
            text = text + Math.Round(sec);

            return text;
        }

        /// <summary>
        /// Works in clock seconds since local midnight. It first finds the earliest 900-second step
        /// at or below the horizon, then the next step from there at or above it, and then runs a
        /// halving search between the two. The result is an HH:MM:SS string from TimeToStr, or an
        /// empty string.
        /// </summary>
        public string SunRise(int year, int month, int day, double lat, double lon, int timezone, int algorithm)
        {
            // sunrise
            double interval, druf, druf_alt, maxsec, hour1, min1, sec1;

            interval = 900;

            druf = 0 - interval;

            maxsec = 24 * 60 * 60;
            do
            {
                druf = druf + interval;
                hour1 = trunc(druf / 3600);
                min1 = trunc((druf % 3600) / 60);
                sec1 = (druf % 60);

                SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                // This usually stops at 0 seconds, where the sun is down. When the sun stays up,
                // the loop runs to 86400 seconds.
                if (SunHeight <= 0 || druf >= maxsec) break;
            }
            while (true);

            druf_alt = druf - interval;
            do
            {
                druf_alt = druf_alt + interval;
                hour1 = trunc(druf_alt / 3600);
                min1 = trunc((druf_alt % 3600) / 60);
                sec1 = (druf_alt % 60);

                SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                // druf_alt starts at druf itself, so the first pass re-tests that step. The while
                // condition stops the scan at 86400.
                if (SunHeight >= 0 && druf_alt >= druf) break;
            } while (druf_alt < maxsec);

            // An empty string is returned when the sun stays up all day, or when no crossing is
            // bracketed within the day.
            if (druf < maxsec && druf_alt <= maxsec)
            {
                // For a 900-second bracket the steps are 450, 225 and so on down to about 0.88,
                // which is ten evaluations. The search moves earlier while the sun is above the
                // horizon and later otherwise, ending within about a second of the crossing.
                interval = druf_alt - druf;
                druf = druf + interval / 2;
                do
                {
                    interval = interval / 2;
                    hour1 = trunc(druf / 3600);
                    min1 = trunc((druf % 3600) / 60);
                    sec1 = (druf % 60);
                    SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                    if (SunHeight > 0)
                    {
                        druf -= interval;
                    }
                    else
                    {
                        druf += interval;
                    }
                } while (interval > 1);
                // druf is fractional by now; the seconds come from % 60 and are rounded in
                // TimeToStr.
                hour1 = trunc(druf / 3600);
                min1 = trunc((druf % 3600) / 60);
                sec1 = (druf % 60);

                return TimeToStr(hour1, min1, sec1);
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Mirrors SunRise but scans backward, starting at 86400 seconds, which is passed as clock
        /// hour 24 of the same date. It finds the latest step at or below the horizon, then steps
        /// further back to the step where the sun is at or above it, and bisects between the two.
        /// </summary>
        public string SunSet(int year, int month, int day, double lat, double lon, int timezone, int algorithm)
        {
            // sunset 
            double interval, druf, druf_alt, maxsec, hour1, min1, sec1;

            interval = 900;
            maxsec = 24 * 60 * 60;
            druf = maxsec + interval;
            do
            {
                druf = druf - interval;
                hour1 = trunc(druf / 3600);
                min1 = trunc((druf % 3600) / 60);
                sec1 = (druf % 60);

                SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                // When the sun stays up, the scan runs down to 0 seconds.
                if (SunHeight <= 0 || druf <= 0) break;
            } while (true);

            druf_alt = druf + interval;
            do
            {
                druf_alt = druf_alt - interval;
                hour1 = trunc(druf_alt / 3600);
                min1 = trunc((druf_alt % 3600) / 60);
                sec1 = (druf_alt % 60);

                SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                if (SunHeight >= 0 && druf_alt <= druf) break;
            } while (druf_alt > 0);

            if (druf >= 0 && druf_alt >= 0)
            {
                // Here druf_alt is the earlier, sunlit end. A result above the horizon therefore
                // moves it later, and a result below moves it earlier.
                interval = druf - druf_alt;
                druf_alt = druf_alt + interval / 2;
                do
                {
                    interval = interval / 2;
                    hour1 = trunc(druf_alt / 3600);
                    min1 = trunc((druf_alt % 3600) / 60);
                    sec1 = (druf_alt % 60);
                    SunPosition(year, month, day, hour1, min1, sec1, lat, lon, timezone, algorithm);
                    if (SunHeight > 0)
                    {
                        druf_alt += interval;
                    }
                    else
                    {
                        druf_alt -= interval;
                    }
                } while (interval > 1);
                // The fractional druf_alt is split the same way as in SunRise, and TimeToStr
                // rounds the seconds.
                hour1 = trunc(druf_alt / 3600);
                min1 = trunc((druf_alt % 3600) / 60);
                sec1 = (druf_alt % 60);

                return TimeToStr(hour1, min1, sec1);
            }
            else
            {
                return "";
            }
        }
    }
}
