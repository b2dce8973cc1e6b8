using System;
using System.Web;
using System.Web.UI;
using Snap;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Snap
{
	/// <summary>
	/// Summary description for snap.
	/// </summary>
	public class Snap : System.Web.UI.Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			string url = string.Empty;
			//get the URL
			url = Request.QueryString[0];
			//now get image bitmap
			try
			{GetImage img = new GetImage(url,1024,768,320,240);
				Bitmap b = img.GetBitmap();
				b.Save(Response.OutputStream, ImageFormat.Jpeg); 
				Response.ContentType = "image/jpeg";
				b.Dispose();}
			catch (ArgumentException)
			{Response.StatusCode = 400;} //not an http or https address
			catch
			{Response.StatusCode = 500;} //the page could not be loaded or drawn
		}//end of page load
	}//end of class 
}//end of namespace 
