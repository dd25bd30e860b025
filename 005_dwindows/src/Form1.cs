/*
 * Runs a borderless window that paints a snow report. Main stores the first command-line argument
 * in a static field. On each Paint, the form builds a ScreenPainter, which reads the data named by
 * that argument and then draws the background, icons and text in that order. Any exception
 * escaping those steps reveals a hidden error label instead, and a mouse release closes the
 * window.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace dwindows
{
    public class Form1 : Form
    {
        private System.Windows.Forms.Label label1;
        private ScreenPainter sc;
        
      	public Form1()
        {
            this.InitializeComponent();
          
            
        }

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(0, 128);
            this.label1.Size = new System.Drawing.Size(232, 20);
            this.label1.Visible = false;
            // 
            // Form1 
            // 
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.ClientSize = new System.Drawing.Size(236, 245);
            this.Controls.Add(this.label1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Text = "DetailAnsicht";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.Form1_MouseUp);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.Form1_Paint);
        }

        #endregion

        /// <summary>
        /// The argument names the data file to read; with no argument, uwert stays null.
        /// </summary>
        static void Main(string[] args)
        {
            if (args.Length > 0)
            {
                uWerte.uwert = args[0];
            }
            Application.Run(new Form1());
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            this.Location = new System.Drawing.Point(2, 40);                     
        }    

        private void Form1_Paint(object sender, PaintEventArgs e)
        {
            try
            {
                // Each paint draws through its own Graphics; the painter reads the XML while
                // being constructed.
                sc = new ScreenPainter(e.Graphics);
                sc.ZeichneBackground();
                sc.ZeichneIcons();
                sc.ZeichneInfos();
            }
            catch
            {
                // Label1 is laid out hidden at (0,128). It appears when the data read leaves no
                // table or ZeichneIcons throws, and in that case ZeichneInfos is skipped for this
                // paint.
                this.label1.Visible = true;
                this.label1.Text = "Fehler 001 Snow";
            }
        }

        private void Form1_MouseUp(object sender, MouseEventArgs e)
        {           
            // Closing the main form ends Application.Run, so any mouse release on the window quits
            // the program.
            this.Close();
            this.Dispose();
        }               
    }

    /// <summary>
    /// Main stores the first argument in uwert, and the painter's constructor passes it on as the
    /// data file name.
    /// </summary>
    class uWerte
    {
        static public string uwert;
        static public bool load = false;
    }   
}
