/*
 * Each test writes snow reports into fdv1 beside the test assembly, puts the report number into
 * the static field uwert of dwindows.uWerte by reflection, paints that report through
 * ScreenPainter onto a bitmap, and checks pixels with Bild. Both tests share the fdv1 folder, that
 * static field and the art under static, so a report written by one test stays for the other. The
 * second test renames static/snowd/q2.png and puts it back in a finally block; a run that stops
 * between the two moves leaves q2.png.weg behind, and File.Move then throws on the next run.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using dwindows;
using Xunit;

namespace csTests
{
    // The snow report window's own painter and reader, drawing onto a bitmap of the window's
    // size. Its art comes from the shipped data beside the tests.
    public class DwindowsTests
    {
        private static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;

        // fdv1\N.xml as syncSnow.FastDetailViewWriter writes it: one row, the table named after
        // the resort, the DataSet after the zero-based index.
        private static void WriteFdv1(string n, string berg)
        {
            DataTable dt = new DataTable("Zugspitze");
            string[,] werte = {
                { "snowheight_mountain", berg }, { "snowheight_valley", "40" },
                { "lifts_open", "8" }, { "lifts_total", "10" }, { "snow_lastfall", "14.12.26" },
                { "update_date_local", "16.12.26" }, { "snow_cond", "Pulver" }, { "runs_cond", "gut" },
                { "glacier", "1" }, { "runs_km_total", "20" }, { "runs_km_open", "18" },
                { "runs_valley", "0" }, { "loipen_skating_km_total", "12" },
                { "loipen_skating_km_open", "10" }, { "loipen_skating_cond", "fahrbar" },
                { "loipen_classic_km_total", "15" }, { "loipen_classic_km_open", "15" },
                { "loipen_classic_cond", "sehr gut" }, { "snowboard_parks_total", "2" },
                { "snowboard_parks_open", "1" }, { "snowboard_boardercross_total", "1" },
                { "snowboard_boardercross_open", "1" }, { "snowboard_halfpipes_total", "1" },
                { "snowboard_halfpipes_open", "0" } };
            DataRow row = dt.NewRow();
            for (int i = 0; i < werte.GetLength(0); i++)
            {
                dt.Columns.Add(werte[i, 0]);
                row[i] = werte[i, 1];
            }
            dt.Rows.Add(row);
            // The name is one less than the file's number, so fdv1/1.xml is DataSet "0" and
            // fdv1/2.xml is DataSet "1"; a non-numeric n throws here before anything is written.
            DataSet ds = new DataSet((int.Parse(n) - 1).ToString());
            ds.Tables.Add(dt);
            Directory.CreateDirectory(Path.Combine(Bin, "fdv1"));
            // WriteXml replaces any earlier file of the same number, so each call leaves exactly
            // this one row.
            ds.WriteXml(Path.Combine(Bin, "fdv1", n + ".xml"));
        }

        // Paints report N the way the window's Paint does; an exception reaches the caller, as it
        // reaches the window's catch.
        private static Bitmap Paint(string n, Bitmap bild)
        {
            // uwert is static and is passed no instance, so the value holds until the next Paint
            // sets it.
            typeof(Form1).Assembly.GetType("dwindows.uWerte").GetField("uwert").SetValue(null, n);
            using (Graphics g = Graphics.FromImage(bild))
            {
                // White is what the checks look for, so the clear uses the magenta Leer. Any pixel
                // the background does not cover then fails a test for white.
                g.Clear(Bild.Leer);
                ScreenPainter sc = new ScreenPainter(g);
                // Background, icons, then infos: each later step draws over the earlier ones.
                sc.ZeichneBackground();
                sc.ZeichneIcons();
                sc.ZeichneInfos();
            }
            return bild;
        }

        [Fact]
        public void AReportIsDrawnOverTheBackgroundWithItsValuesAndIcons()
        {
            // The two reports differ only in snowheight_mountain, 180 against 95.
            WriteFdv1("1", "180");
            WriteFdv1("2", "95");
            Bitmap eins = Paint("1", new Bitmap(236, 245));
            Bitmap zwei = Paint("2", new Bitmap(236, 245));

            // The corner pixel is white, not Leer, so the background covered the bitmap out to its
            // far corner.
            Assert.Equal(Color.White.ToArgb(), eins.GetPixel(230, 240).ToArgb());
            // Each test samples column 130 at one row of each of four blocks, y = 56, 90, 128 and
            // 162, and expects light grey (211, 211, 211).
            foreach (int y in new[] { 46, 80, 118, 152 })
                Assert.Equal(Color.FromArgb(211, 211, 211).ToArgb(), eins.GetPixel(130, y + 10).ToArgb());
            Assert.False(Bild.Gezeichnet(eins, 80, 0, 140, 15));
            Assert.True(Bild.Gezeichnet(eins, 6, 2, 60, 15));
            // The only differing input is the mountain snow height, so a different 44 x 18 field
            // at (33, 34) shows that value is drawn there from the report.
            Assert.NotEqual(Bild.Ausschnitt(eins, 33, 34), Bild.Ausschnitt(zwei, 33, 34));
        }

        [Fact]
        public void AnUnknownReportOrAMissingIconEndsThePaintWithAnError()
        {
            Bitmap bild = new Bitmap(236, 245);
            // No test writes fdv1/9.xml.
            Assert.ThrowsAny<Exception>(() => Paint("9", bild));

            string q2 = Path.Combine(Bin, "static", "snowd", "q2.png");
            File.Move(q2, q2 + ".weg");
            try
            {
                // Report 3 holds the same values as report 1, which painted without error, so the
                // exception is tied to the missing q2.png.
                WriteFdv1("3", "180");
                Assert.ThrowsAny<Exception>(() => Paint("3", bild));
            }
            finally
            {
                File.Move(q2 + ".weg", q2);
            }
        }
    }
}
