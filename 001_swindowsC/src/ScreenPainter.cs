/*
 * Draws the weather screen onto a Graphics owned by the caller. The constructor loads the data set
 * named by uWerte.uwert through WetterDataReader and records the assembly folder. The three
 * Zeichne methods then paint the background image, place text values at fixed pixel positions, and
 * give day or night icon strips to the three animation controls. Each method catches its own
 * exceptions: a failed background leaves the area blank, failed text adds an error line over
 * whatever was drawn, and failed icons leave any strips assigned so far in place.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.IO;

namespace swindowsC
{
	public class ScreenPainter
  	{
  		private Graphics g; 
  		private string pfad;
  		private WetterDataReader wdr;
  		
  		public ScreenPainter(Graphics graph)  	
  		{ 
      		g     = graph;
			wdr   = new WetterDataReader();
			// The result is ignored. If reading fails the reader has no table, and the getDaten
			// calls below throw inside the drawing methods' catch blocks.
			wdr.readDaten(uWerte.uwert);			
			pfad  = Path.GetDirectoryName( Assembly.GetExecutingAssembly().Location);
      		pfad += Path.DirectorySeparatorChar;
  		} 
  		
  		public void ZeichneBackground()
  		{
  			try 
  			{
  				// The image is drawn at its own size from the top-left corner and is then
  				// disposed.
  				Bitmap background = new Bitmap(pfad + "wr.png");
			    g.DrawImage(background, 0, 0);
			    background.Dispose();
  			}
  			catch
  			{
  			}
  		}
  		
  		public void ZeichneInfos()
  		{
  			SolidBrush brush = new SolidBrush(Color.Black);  //Farbwert1
  			Font font;
  			float x, y;
  				
		  	try
    		{
			  	// Layout: the city and date sit on the top row at y = 1. Labels at y = 19 and 33
			  	// are followed by their values further right. Two rows of figures run at y = 127
			  	// and 154.
			  	x=5; y=1;
			  	font = new Font (FontFamily.GenericSerif, 9, FontStyle.Bold);  
			  	g.DrawString (wdr.getStadt(),font,brush, x,y);		  	
		  	
		  	    x=145; y=1;  
		  		font = new Font (FontFamily.GenericSerif, 9, FontStyle.Regular); 
			  	g.DrawString (wdr.getDaten("Datum"),font,brush, x,y);
				
			    x=5; y=19;  
		  		font = new Font (FontFamily.GenericSerif, 7, FontStyle.Regular); 
			  	g.DrawString ("Sonnenaufgang ",font,brush, x,y);			  	
			  	
			  	x=120; 
			  	g.DrawString ("Sonnenuntergang ",font,brush, x,y);
			  		  	
			  	y=33;
			  	x=65; 
			  	g.DrawString ("Windrichtung ",font,brush, x,y);	
			  	    		    
			  	font = new Font (FontFamily.GenericSerif, 7.5F, FontStyle.Bold);  
			  	x=73; y=19;
			  	g.DrawString (wdr.getDaten("sunrise"),font,brush,x,y);				  	
			  	
			  	x=194; 
			 	g.DrawString (wdr.getDaten("sunset"),font,brush,x,y);
			  	
			  	y=33; x=120; 			  	
			  	g.DrawString (wdr.getDaten("Windrichtung"), font, brush, x,y);
	
				x=16; y=127;
			  	font = new Font (FontFamily.GenericSerif, 8.5F, FontStyle.Bold);  
			  	
			  	g.DrawString (wdr.getDaten("Temperatur_Max")+"°",font,brush,x,y);
			  	x=65; 
			  	g.DrawString (wdr.getDaten("max_gefuehlte_Temperatur")+"°",font,brush,x,y);
			  	
				x=112; 
			  	g.DrawString (wdr.getDaten("Niederschlagsmenge")+" mm",font,brush,x,y);				  	
				  	
				x=202; g.DrawString (wdr.getDaten("Regen")+"%",font,brush,x,y);
				  	

			  	x=16; y=154;		  		
			  	font = new Font (FontFamily.GenericSerif, 8.5F, FontStyle.Bold);  
			  	
			  	g.DrawString (wdr.getDaten("Temperatur_Min")+"°",font,brush,x,y);			  		
			  	
				x=65; 
			  	g.DrawString (wdr.getDaten("min_gefuehlte_Temperatur")+"°",font,brush,x,y);
			  	
			  	x=112; 
			  	g.DrawString (wdr.getDaten("relative_Feuchte_nachmittags")+"%",font,brush,x,y);
				
				x=182; 
			  	g.DrawString (wdr.getDaten("Windspeed_kmh")+" km/h",font,brush,x,y);

			}
			catch
			{
			  	// This line is drawn over any text already painted before the failure.
			  	x=10; y=2;
			  	font = new Font (FontFamily.GenericSerif, 9, FontStyle.Bold);  
			  	g.DrawString ("FEHLER BEIM DARSTELLEN",font,brush, x,y);	
			}
	
  		}
  		
  		public void ZeichneIcons(AnimateCtl ani, AnimateCtl ani1, AnimateCtl ani2)
  		{
  			try
  			{  			
  			  	// Each value becomes an icon file name, for example x maps to the folder, then
  			  	// ani/day/x.bmp.
  			  	String wv  = wdr.getDaten("WetterVormittag_neu");
  				String wn  = wdr.getDaten("WetterNachmittag_neu");
		  	    String wnt = wdr.getDaten("WetterNacht_neu");
			         
  				wv = pfad + aniPfad(wv, 0);
  			    // Assigning Bitmap disposes the strip the control held before, so repeated paints
  			    // do not pile up bitmaps.
  			    ani.Bitmap= new Bitmap(wv);
  			    wn = pfad + aniPfad(wn, 0);
				ani1.Bitmap= new Bitmap(wn);
				wnt = pfad + aniPfad(wnt, 1);
				ani2.Bitmap= new Bitmap(wnt);				
				}
  			catch
  			{
  			}
  		}
  		
  		/// <summary>
  		/// Any nacht other than 0 picks the night folder. The relative path is appended to pfad,
  		/// which already ends with a separator.
  		/// </summary>
  		private string aniPfad(string fpfad, int nacht)
  		{
  			if (nacht==0)
  				return Path.Combine("ani", "day", fpfad+".bmp");
  			else
  			  	return Path.Combine("ani", "night", fpfad+".bmp");
  		
  		}
  	}
}
