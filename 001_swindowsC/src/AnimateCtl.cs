/*
 * Plays a strip of frames laid side by side in one bitmap as an animation inside a control.
 * StartAnimation cuts the strip into frame-wide columns, sizes the control to one frame and starts
 * a timer. Each tick advances a frame index and copies that column to the control's top-left
 * corner. The Bitmap property must be set before StartAnimation, which reads its width and height.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace swindowsC
{
    public enum FrameLayouts
	{
		Horisontal,
		Vertical
	}

    public class AnimateCtl : Control
    {
        private Bitmap bitmap;
        private int frameCount;
        private int frameWidth;
        private int frameHeight;
        private Timer fTimer;
        private int currentFrame = 0;
        
        public AnimateCtl()
        {
            fTimer = new Timer();
            fTimer.Tick += new EventHandler(fTimer_Tick);
            
        } 
        
        private void fTimer_Tick(object sender, EventArgs e)
        {
            DrawFrame();
        }
        
        public void StartAnimation(int frWidth, int DelayInterval)
        {
            frameWidth = frWidth;
            // Integer division: a 168-pixel strip with frWidth 42 gives 4 frames, and any narrower
            // leftover column is never shown; a frWidth of 0 throws.
            frameCount = bitmap.Width/frameWidth;
            frameHeight = bitmap.Height;
            Size = new Size(frameWidth, frameHeight);
            fTimer.Interval = DelayInterval; 
            fTimer.Enabled = true;            
        }
        
        public void StopAnimation()
        {
            fTimer.Enabled = false;            
        }
        
        private void DrawFrame()
        {
            // With 4 frames the index runs 1, 2, 3, 0, 1…, so the first tick shows frame 1, not
            // frame 0.
            if (currentFrame < frameCount - 1)
                currentFrame++;
            else
                currentFrame = 0;  
            
            Draw(currentFrame);
            
        }
        
        private void Draw(int iframe)
        {
            // The source column starts at frame × width, so frame 2 of 42-pixel frames is taken
            // from x = 84.
            int x = iframe * frameWidth;
           
            Rectangle frame = new Rectangle(x, 0, frameWidth, frameHeight);
            
            // Each frame draws through a Graphics of its own, disposed after it.
            using (Graphics graphics = this.CreateGraphics())
                graphics.DrawImage(bitmap, 0, 0, frame, GraphicsUnit.Pixel);
        }
        
        public Bitmap Bitmap 
		{
			get
			{
				return bitmap;
			}
			set
			{
				// The strip it replaces is no longer drawn.
				if (bitmap != null && bitmap != value) bitmap.Dispose();
				bitmap = value;
			}
		}
    }
}
