/*
 * Draws one snow-report screen onto a supplied Graphics in three passes that the form calls in
 * order: a background image, condition icons, then text. The constructor loads the data through
 * WetterDataReader, using the file name held in uWerte.uwert, and every drawing step pulls named
 * fields from it. Two lookup tables map condition texts to icon file names. Each icon sits at the
 * same height as the text row it illustrates. Images are loaded from a static/snowd folder next to
 * the executable.
 */
using System;
using System.IO;
using System.Drawing;
using System.Reflection;

namespace dwindows
{
    public class ScreenPainter
    {
        private Graphics g;
        private string pfad;
        private WetterDataReader wdr;

        /// <summary>
        /// If the read fails, the reader holds no table and later getDaten calls throw; the drawing
        /// methods' catch blocks or Form1_Paint then handle it.
        /// </summary>
        public ScreenPainter(Graphics graph)
        {            
            g = graph;            
            this.wdr = new WetterDataReader();
            this.wdr.readDaten(uWerte.uwert);           

            // The running assembly's directory gets a trailing separator so that relative image
            // paths can be appended directly.
            pfad = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            pfad += Path.DirectorySeparatorChar;
        }
        /// <summary>
        /// zeichnet den Hintergrund
        /// </summary>

        public void ZeichneBackground()
        {
            // Errors are swallowed here, so a missing or unreadable back.png leaves the background
            // unpainted while icons and text are still drawn.
            try
            {
                Bitmap b = new Bitmap(pfad + Path.Combine("static", "snowd", "back.png"));
                g.DrawImage(b, 0, 0);
                b.Dispose();
                
            }
            catch
            {
                
            }
        
        }

        /// <summary>
        /// zeichnet die Icons
        /// </summary>

        public void ZeichneIcons()
        {
            int iBase;
            Bitmap b;
            string pBase = pfad + Path.Combine("static", "snowd") + Path.DirectorySeparatorChar;
                        
            // This is the left edge of the icon column, with the snow icon shifted one pixel
            // right. The y positions 46, 80, 118 and 152 match the rows where ZeichneInfos writes
            // the snow, piste, skating and classic trail conditions.
            iBase = 120;

            // This method has no catch, so a missing icon file or data field propagates to
            // Form1_Paint, and the text pass does not run for that paint. Example: a snow_cond of
            // "Pulver" yields q2.png.
            b = new Bitmap(pBase + this.getSnowCondFile(this.wdr.getDaten("snow_cond")) + ".png");
            g.DrawImage(b, iBase+1, 46);
            // Each bitmap is disposed right after drawing, releasing the image and its file before
            // the next one is loaded.
            b.Dispose();
            
            b = new Bitmap(pBase + this.getRunsCondFile(this.wdr.getDaten("runs_cond")) + ".png");
            g.DrawImage(b, iBase, 80);        
            b.Dispose();

            // Both trail conditions use the piste mapping, so they share the z-prefixed icon set.
            b = new Bitmap(pBase + this.getRunsCondFile(this.wdr.getDaten("loipen_skating_cond")) + ".png");           
            g.DrawImage(b, iBase, 118);
            b.Dispose();
            
            b = new Bitmap(pBase + this.getRunsCondFile(this.wdr.getDaten("loipen_classic_cond")) + ".png");           
            g.DrawImage(b, iBase, 152);                            
            b.Dispose();

        }

        /// <summary>
        /// zeichnet die Wetter info
        /// </summary>

        public void ZeichneInfos()
        {
            // schrift schwarz
            System.Drawing.Font font;
            SolidBrush blackBrush = new SolidBrush(Color.Black); 

            // xpos holds the left column and xposMitte the right one. From the update line on,
            // xpos stays at 33 for every later left-column entry.
            float xpos, xposMitte, ypos;

            try
            {                
                // Skiregion                                
                xpos = 6; ypos = 2;
                font = new Font(FontFamily.GenericSerif, 8.5f, FontStyle.Bold);
                // The region title comes from the table name rather than from a field.
                g.DrawString(this.wdr.getSkiRegion(), font, blackBrush, xpos, ypos);  
                 
                
                // Update
                xpos = 33; ypos = 18;
                // hoehe mitte offen
                xposMitte = 150;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // Values are drawn exactly as getDaten returns them. An absent field throws and
                // switches to the error message in the catch below.
                g.DrawString(this.wdr.getDaten("update_date_local"), font, blackBrush, xpos, ypos);                                

                // offen
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("lifts_open") + " (" + this.wdr.getDaten("lifts_total") + ")", font, blackBrush, xposMitte, ypos);

                // Gletcher
                ypos = 33;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // Only the exact string "1" counts as yes; any other value prints "nein".
                if (this.wdr.getDaten("glacier") == "1")
                    g.DrawString("ja", font, blackBrush, xposMitte, ypos);
                else
                    g.DrawString("nein", font, blackBrush, xposMitte, ypos);
                                
                // Schnee
                ypos = 46;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // The raw condition text appears beside the icon that getSnowCondFile picked for
                // the same value.
                g.DrawString(this.wdr.getDaten("snow_cond"), font, blackBrush, xposMitte, ypos);

                // Hoehe oben

                ypos = 34;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // Snow heights go in the left column at 34 and 46, level with the glacier and snow
                // lines on the right.
                g.DrawString("Berg: "+ this.wdr.getDaten("snowheight_mountain") + "cm", font, blackBrush, xpos, ypos);                

                ypos = 46;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Tal: " + this.wdr.getDaten("snowheight_valley") + "cm", font, blackBrush, xpos, ypos);
                                                     
                // letztes Schneefall

                ypos = 60;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString(this.wdr.getDaten("snow_lastfall"), font, blackBrush, xpos, ypos);

                // Pisten

                ypos = 80;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Gesamt: " + this.wdr.getDaten("runs_km_total") + "km", font, blackBrush, xpos, ypos);

                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString(this.wdr.getDaten("runs_cond"), font, blackBrush, xposMitte, ypos);

                ypos = 92;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("runs_km_open") + "km", font, blackBrush, xpos, ypos);

                ypos = 98;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // This follows the same yes/no rule as the glacier line.
                if (this.wdr.getDaten("runs_valley") == "1")
                    g.DrawString("ja", font, blackBrush, xposMitte, ypos);
                else
                    g.DrawString("nein", font, blackBrush, xposMitte, ypos);

                // loipen skating

                ypos = 118;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Gesamt: " + this.wdr.getDaten("loipen_skating_km_total") + "km", font, blackBrush, xpos, ypos);

                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString(this.wdr.getDaten("loipen_skating_cond"), font, blackBrush, xposMitte, ypos);

                ypos = 130;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("loipen_skating_km_open") + "km", font, blackBrush, xpos, ypos);


                // loipen classic

                ypos = 152;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Gesamt: " + this.wdr.getDaten("loipen_classic_km_total") + "km", font, blackBrush, xpos, ypos);

                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString(this.wdr.getDaten("loipen_classic_cond"), font, blackBrush, xposMitte, ypos);

                ypos = 164;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("loipen_classic_km_open") + "km", font, blackBrush, xpos, ypos);


                // snowpark

                ypos = 185;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                // Snowpark counts have no unit. Parks use the left column and boardercross the
                // right; halfpipes follow below on the left.
                g.DrawString("Gesamt: " + this.wdr.getDaten("snowboard_parks_total"), font, blackBrush, xpos, ypos);
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Gesamt: " + this.wdr.getDaten("snowboard_boardercross_total"), font, blackBrush, xposMitte, ypos);

                ypos = 197;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("snowboard_parks_open"), font, blackBrush, xpos, ypos);
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("snowboard_boardercross_open"), font, blackBrush, xposMitte, ypos);


                ypos = 212;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Gesamt: " + this.wdr.getDaten("snowboard_halfpipes_total"), font, blackBrush, xpos, ypos);


                ypos = 224;
                font = new Font(FontFamily.GenericSerif, 7, FontStyle.Regular);
                g.DrawString("Offen: " + this.wdr.getDaten("snowboard_halfpipes_open"), font, blackBrush, xpos, ypos);                

            }
            catch
            {
                // Fehlermeldung falls XML misslungen
                xpos = 10; ypos=2;
                // This runs when a field is missing or no data was read. The message is drawn over
                // any text already written, because earlier DrawString calls stay on the surface.
                font = new Font(FontFamily.GenericSerif, 9, FontStyle.Bold);
                g.DrawString("FEHLER BEIM DARSTELLEN" , font, blackBrush, xpos, ypos);
            }       
                  
        }


        /// <summary>
        /// Maps a snow condition text to an icon name from q0 to q6 in two steps: the table turns
        /// the text into a case number, and the switch turns that number into a file name. Several
        /// descriptions share one icon; for example, pulver, hart and both mixed forms all give q2.
        /// </summary>
        private string getSnowCondFile(string text)
        {
            // The table is rebuilt on every call. Hashtable.Add throws ArgumentException for a
            // repeated key, so new entries must be distinct.
            System.Collections.Hashtable selectCase = new System.Collections.Hashtable(30);
            selectCase.Add("keine meldung",0);
	        selectCase.Add("keine angabe",1);
	        selectCase.Add("pulver",2);
	        selectCase.Add("hart",3);
	        selectCase.Add("pulver / hart",4);
	        selectCase.Add("hart / pulver",5);
	        selectCase.Add("pulver / nass",6);
	        selectCase.Add("gut",7);
	        selectCase.Add("mäßig",8);
	        selectCase.Add("m&auml &szlig ig",9);
	        selectCase.Add("fahrbar",10);
	        selectCase.Add("geschlossen",11);
	        selectCase.Add("schlecht",12);
	        selectCase.Add("sehr gut",13);
	        
	        // Because the input is trimmed and lowercased first, only lowercase keys can match.
	        // Example: " Sehr Gut " becomes "sehr gut", which is case 13 and icon q6.
	        text = text.Trim();
	        text = text.ToLower();
	
	        // Text not in the table skips the switch and reaches the default return below.
	        if (selectCase.ContainsKey(text))
	        switch((int)selectCase[text])
	        {
	
		        case 0:	
			        return "q0";
		      
		        case 1:
                           return "q0";
			        
	
		        case 2: 
                            return "q2";
			        
	
		        case 3: 
                            return "q2";
			        
	
		        case 4: 
                            return "q2";
			        
	
		        case 5: 
			        return "q2";
		     
		        case 6: 
                            return "q6";
			        

		        case 7: 
                            return "q5";
			        
	
		        case 8: 
			        return "q4";
			        
	
		        case 9: 
			        return "q4";
			       
	
		        case 10: 
			       return "q4";
			       
	
		        case 11: 
			       return "q1";
			       
	
		        case 12: 
			       return "q3";
			       
	
		        case 13: 
			        return "q6";			
	
	        }
	        
	        // Unknown conditions get the same icon as "keine meldung".
	        return "q0";
        }
        
        /// <summary>
        /// Does the same two-step lookup for piste and trail conditions, yielding z0 to z5.
        /// Example: "Gut-Fahrbar" becomes "gut-fahrbar", which is case 6 and icon z4, while
        /// "fahrbar-gut" gives z3.
        /// </summary>
        private string getRunsCondFile(string text)
        {
            System.Collections.Hashtable selectCase = new System.Collections.Hashtable(24);
            selectCase.Add("saisonschluss",0);
            selectCase.Add("fahrbar",1);
            selectCase.Add("keine Meldung",2);
            selectCase.Add("gut",3);
            selectCase.Add("geschlossen",4);
            selectCase.Add("sehr gut",5);
            selectCase.Add("gut-fahrbar",6);
            selectCase.Add("fahrbar-gut",7);
            selectCase.Add("mäßig",8);
            selectCase.Add("m&auml &szlig ig",9);
            selectCase.Add("schlecht",10);

            text = text.Trim();
            text = text.ToLower();

            if (selectCase.ContainsKey(text))
            switch((int)selectCase[text])
            {

                // Season closing and closed share icon z1.
                case 0:	
                        return "z1";
                    

                case 1:
                        return "z3";
                    

                case 2: 
                        return "z0";
                    

                case 3: 
                        return "z4";
                    

                case 4: 
                        return "z1";
                    

                case 5: 
                        return "z5";
                    

                case 6: 
                        return "z4";
                    

                case 7: 
                        return "z3";

                case 8: 
                        return "z3";
                           
                case 9: 
                        return "z3";
                           
                case 10: 
                        return "z2";
                        
            }

            // Unknown texts get z0, the same icon as case 2.
            return "z0";

        }

    }
}
