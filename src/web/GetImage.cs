using System;
using System.Drawing;
using System.Threading;

namespace Snap
{
	/// <summary>
	/// The thumbnail of a web page: loads it in a WebPageBitmap on a thread of its own, since the
	/// browser control needs a single-threaded apartment.
	/// </summary>
	public class GetImage
	{
		private string URL;
		private int BrowserWidth;
		private int BrowserHeight;
		private int ThumbnailWidth;
		private int ThumbnailHeight;
		private Bitmap Thumbnail;
		private Exception Failure;

		public GetImage(string url, int browserWidth, int browserHeight, int thumbnailWidth, int thumbnailHeight)
		{
			URL = url;
			BrowserWidth = browserWidth;
			BrowserHeight = browserHeight;
			ThumbnailWidth = thumbnailWidth;
			ThumbnailHeight = thumbnailHeight;
		}

		//loads the page and returns its thumbnail, or throws what stopped it
		public Bitmap GetBitmap()
		{
			Thread worker = new Thread(new ThreadStart(MakeBitmap));
			worker.SetApartmentState(ApartmentState.STA);
			worker.Start();
			worker.Join();
			if (Failure != null)
				throw Failure;
			return Thumbnail;
		}

		private void MakeBitmap()
		{
			try
			{
				WebPageBitmap page = new WebPageBitmap(URL, BrowserWidth, BrowserHeight);
				page.GetIt();
				Thumbnail = page.DrawBitmap(ThumbnailHeight, ThumbnailWidth);
			}
			catch (Exception e)
			{Failure = e;}
		}
	}
}
