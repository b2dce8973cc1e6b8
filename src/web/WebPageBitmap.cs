/*
 * Renders a web page into a scaled bitmap using a Windows Forms WebBrowser sized to the
 * constructor's width and height. Call GetIt first; it loads the page and pumps messages until
 * loading completes or times out. Then call DrawBitmap, which captures the browser at full size,
 * scales it, and disposes the browser, so an instance yields one image.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Snap
{
	public class WebPageBitmap
	{
		private WebBrowser MyBrowser;
		private string URL;
		private int Height;
		private int Width;
		private static readonly TimeSpan LoadTimeout = TimeSpan.FromSeconds(30);
		public WebPageBitmap(string url,int width, int height)
		{
			URL = url;
			Width = width;
			Height = height;
			
			MyBrowser = new WebBrowser();
			MyBrowser.ScrollBarsEnabled = false;
			
			//set the browser size
			MyBrowser.Size = new Size(Width,Height);
			
		}//end of constructor

		//this loads the webpage
		public void GetIt()
		{
			Uri address;
			// Rejects relative addresses and schemes other than http or https, such as file,
			// before navigating.
			if (!Uri.TryCreate(URL, UriKind.Absolute, out address) ||
				(address.Scheme != Uri.UriSchemeHttp && address.Scheme != Uri.UriSchemeHttps))
			{
				throw new ArgumentException("Only http and https web addresses can be loaded.");
			}
			MyBrowser.Navigate(address);
			//wait until the page is done loading, for LoadTimeout at most
			DateTime giveUp = DateTime.Now + LoadTimeout;
			while(MyBrowser.ReadyState !=  WebBrowserReadyState.Complete)
			{
				if (DateTime.Now > giveUp)
				{
					MyBrowser.Dispose();
					throw new TimeoutException("The page did not finish loading.");
				}
				// Lets the browser process its queued messages so ReadyState can advance; the loop
				// polls without sleeping.
				Application.DoEvents();
			}
		}//end of GetIt method

		//this returns it
		public Bitmap DrawBitmap(int theight, int twidth)
		{			
			//create bitmap
			Bitmap bmp = new Bitmap(Width,Height);
			Rectangle DrawRect = new Rectangle(0, 0, Width, Height);
			MyBrowser.DrawToBitmap(bmp,DrawRect);
			
			// For example, a 1024x768 capture drawn into 320x240 is scaled by 0.3125 on both axes.
			Bitmap bmp2 = new Bitmap(twidth, theight, bmp.PixelFormat);
			Graphics gr = Graphics.FromImage(bmp2);
			gr.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
			gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
			gr.InterpolationMode=System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear;

			Rectangle sr = new Rectangle(0, 0, twidth, theight);
			gr.DrawImage(bmp, sr);
			gr.Dispose();

			try
			{
				return bmp2;
			} 
			catch 
			{return null;}
			finally 
			{
				//dispose!
				bmp.Dispose();
				// Runs after bmp2 is picked as the return value, so the caller owns bmp2 and must
				// dispose it.
				MyBrowser.Dispose();
				MyBrowser = null;}
		}


	}//end of class

}//end of namespace
