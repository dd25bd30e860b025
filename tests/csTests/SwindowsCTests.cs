/*
 * Each test writes day files into fdv beside the test assembly and sets the static field uwert of
 * swindowsC.uWerte by reflection. It then paints through ScreenPainter in the order background,
 * infos, icons, and passes three AnimateCtl controls for the icons. Pixels are checked with Bild,
 * and the controls' Bitmap and Size are checked afterwards. The fdv folder and the static field
 * are shared between the tests.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using swindowsC;
using Xunit;

namespace csTests
{
    // The weather details window's own painter and reader, drawing onto a bitmap of the window's
    // size. Its art comes from the shipped data beside the tests.
    public class SwindowsCTests
    {
        // fdv\NN.xml as FastDetailViewWriter writes it: one row, the table named after the city.
        private static void WriteFdv(string nn, string maxTemp, string nachmittag)
        {
            DataTable dt = new DataTable("Berlin");
            string[,] werte = {
                { "Datum", "Mi, 16.12.2026" }, { "WetterVormittag_neu", "wolkig" },
                { "WetterNachmittag_neu", nachmittag }, { "WetterNacht_neu", "bedeckt" },
                { "Temperatur_Max", maxTemp }, { "Temperatur_Min", "-1" }, { "Regen", "70" },
                { "Windrichtung", "Nord-West" }, { "Niederschlagsmenge", "3" },
                { "max_gefuehlte_Temperatur", "1" }, { "min_gefuehlte_Temperatur", "-5" },
                { "relative_Feuchte_nachmittags", "85" }, { "Windspeed_kmh", "20" },
                { "sunrise", "08:14" }, { "sunset", "15:53" } };
            DataRow row = dt.NewRow();
            for (int i = 0; i < werte.GetLength(0); i++)
            {
                dt.Columns.Add(werte[i, 0]);
                row[i] = werte[i, 1];
            }
            dt.Rows.Add(row);
            DataSet ds = new DataSet("fdv" + nn);
            ds.Tables.Add(dt);
            Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fdv"));
            ds.WriteXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fdv", nn + ".xml"));
        }

        // Paints day NN the way the window's Paint does, with three icon controls.
        private static Bitmap Paint(string nn, AnimateCtl[] ani)
        {
            // The field is static and is set with no instance; it keeps this day until the next
            // Paint.
            typeof(Form1).Assembly.GetType("swindowsC.uWerte").GetField("uwert").SetValue(null, nn);
            Bitmap bild = new Bitmap(236, 179);
            using (Graphics g = Graphics.FromImage(bild))
            {
                // The bitmap is cleared to the non-white Leer so that a spot the background misses
                // fails the checks for white.
                g.Clear(Bild.Leer);
                ScreenPainter sc = new ScreenPainter(g);
                sc.ZeichneBackground();
                sc.ZeichneInfos();
                // The icons are drawn last, after the infos; the controls receive their bitmaps
                // here.
                sc.ZeichneIcons(ani[0], ani[1], ani[2]);
            }
            return bild;
        }

        private static AnimateCtl[] Icons()
        {
            return new[] { new AnimateCtl(), new AnimateCtl(), new AnimateCtl() };
        }

        [Fact]
        public void ADayIsDrawnOverTheBackgroundWithItsValuesAndIcons()
        {
            // Days 10 and 11 differ only in Temperatur_Max, 4 against 27.
            WriteFdv("10", "4", "regen");
            WriteFdv("11", "27", "regen");
            AnimateCtl[] ani = Icons();
            Bitmap tag10 = Paint("10", ani);
            // Day 11 gets fresh controls, so ani keeps only day 10's icons for the checks below.
            Bitmap tag11 = Paint("11", Icons());

            Assert.Equal(Color.White.ToArgb(), tag10.GetPixel(230, 100).ToArgb());
            Assert.False(Bild.Gezeichnet(tag10, 60, 0, 140, 17));
            Assert.True(Bild.Gezeichnet(tag10, 5, 1, 60, 17));
            // The only differing input is the maximum temperature, so the changed field at (16,
            // 127) shows that value drawn there.
            Assert.NotEqual(Bild.Ausschnitt(tag10, 16, 127), Bild.Ausschnitt(tag11, 16, 127));

            foreach (AnimateCtl a in ani)
            {
                // Each strip is 126 x 42, three 42-pixel frames side by side (126 / 42 = 3).
                Assert.Equal(new Size(126, 42), a.Bitmap.Size);
                a.StartAnimation(42, 750);
                // After StartAnimation with frame width 42, the control is one frame in size.
                Assert.Equal(new Size(42, 42), a.Size);
                a.StopAnimation();
            }
        }

        [Fact]
        public void AnUnknownDayShowsTheErrorTextAndAMissingIconStopsTheIcons()
        {
            AnimateCtl[] ani = Icons();
            // No test writes fdv/99.xml. Text then appears in the title area that stays white for
            // a known day, and none of the three controls gets a bitmap.
            Bitmap fehler = Paint("99", ani);
            Assert.True(Bild.Gezeichnet(fehler, 60, 0, 140, 17));
            Assert.All(ani, a => Assert.Null(a.Bitmap));

            // The afternoon icon's name is "unbekannt" and has no art of its own.
            WriteFdv("12", "4", "unbekannt");
            ani = Icons();
            Bitmap tag = Paint("12", ani);
            // The title area stays white, so unlike the snow report window, a missing icon does
            // not end the paint with an exception.
            Assert.False(Bild.Gezeichnet(tag, 60, 0, 140, 17));
            Assert.NotNull(ani[0].Bitmap);
            // The afternoon control and the night control after it both stay empty, although the
            // night's name differs: the icons stop at the first missing one.
            Assert.Null(ani[1].Bitmap);
            Assert.Null(ani[2].Bitmap);
        }
    }
}
