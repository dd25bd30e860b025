/*
 * Shows a borderless weather-detail window with three animated icons and text taken from a data
 * file named by the first command-line argument. Main keeps that argument in the static
 * uWerte.uwert, which ScreenPainter reads. Every paint builds a new ScreenPainter, which rereads
 * the data, and draws the background, text and icons. The first paint that gets through also
 * starts the animations and sets uWerte.load, so later paints skip that step. Releasing a mouse
 * button closes the window.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace swindowsC
{
	internal class uWerte
	{
		public static string uwert;
		public static bool load = false;
	}
	
	public class Form1 : Form
	{
		private Label label1;
		public string t;
		private AnimateCtl animCtl, animCtl1, animCtl2;
		private ScreenPainter sc;

		public Form1()
		{
			InitializeComponent();
			animCtl   = new AnimateCtl();
			animCtl1  = new AnimateCtl();
			animCtl2  = new AnimateCtl();
					
			// The three icons sit in one row at y = 55.
			animCtl.Location  = new Point(16, 55);				
			animCtl1.Location = new Point(98, 55);
			animCtl2.Location = new Point(177, 55);
			
			Controls.Add(animCtl);
			Controls.Add(animCtl1);
			Controls.Add(animCtl2);
		}
		
		protected override void Dispose(bool disposing)
		{
			base.Dispose( disposing );
		}
		
		private void InitializeComponent()
		{			
			label1 = new Label();
			
			label1.Font = new Font("Microsoft Sans Serif", 12F,          (FontStyle.Bold));
         	label1.ForeColor = Color.Green;
			label1.Location = new Point(4, 3);
			label1.Size = new Size(232, 20);
			label1.TextAlign = ContentAlignment.MiddleCenter; 
			
			
			FormBorderStyle = FormBorderStyle.None;			
			ClientSize = new Size(236, 179);	
			ControlBox = false;
			Controls.Add(label1);
			MaximizeBox = false;
			MinimizeBox = false;
			Text = "Wetterdetails"; 
			Load += new EventHandler(Form1_Load);
			MouseUp += new MouseEventHandler(Form1_MouseUp);
			Paint += new PaintEventHandler(Form1_Paint);					
		}
		
		
		static void Main(string[] args)
		{
		
			if (args.Length > 0)
				uWerte.uwert = args[0];
			
			Application.Run(new Form1());
		}
		
		private void Form1_Load(object sender, EventArgs e)
		{
			Location = new Point(2, 60);	    
		}
		
		private void Form1_Paint(object sender, PaintEventArgs e)
		{
			try
			{
				// Each paint draws through its own Graphics.
				sc = new ScreenPainter( e.Graphics );
				if (uWerte.load)
				{
					sc.ZeichneBackground();
				    sc.ZeichneInfos();
				    
					sc.ZeichneIcons(animCtl, animCtl1, animCtl2);	    
				}
				else 
				{
					sc.ZeichneBackground();
				    sc.ZeichneInfos();
				    
					sc.ZeichneIcons(animCtl, animCtl1, animCtl2);
					label1.Visible = false;
				    
			        // Frames are 42 pixels wide and change every 750 ms.
			        animCtl.StartAnimation(42, 750);
				    animCtl1.StartAnimation(42, 750);
				    animCtl2.StartAnimation(42, 750);
				    uWerte.load=true;
				}
			}
			catch
			{
				label1.Visible = true;
				label1.Text = "Fehler 001";
			}
		}

		private void Form1_MouseUp(object sender, MouseEventArgs e)
		{
			Close();		
			Dispose();		
		}
	}
}
