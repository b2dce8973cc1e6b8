// Stand-in page engine for System.Windows.Forms.WebBrowser under Mono, which has no engine here.
// Mono loads it when MONO_BROWSER_ENGINE=webkit. It really fetches the page that it is sent to, in
// the background as an engine does, and raises the load events on the control's thread, so that
// the control's ReadyState reaches Complete; it lays out and draws nothing of its own, so the
// control shows its plain background.
using System;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
	public class WebBrowser : IWebBrowser, INavigation
	{
		bool initialized;
		Control owner;

		public bool Load (IntPtr handle, int width, int height)
		{
			owner = Control.FromHandle (handle);
			initialized = true;
			return true;
		}

		public bool Initialized { get { return initialized; } }
		public INavigation Navigation { get { return this; } }
		public IWindow Window { get { return null; } }
		public IDocument Document { get { return null; } }
		public bool Offline { get; set; }

		public void Go (string url)
		{
			Go (url, LoadFlags.None);
		}

		// Fetches the page; one that cannot be fetched still ends its load, as an error page does,
		// and one that does not answer keeps it loading.
		public void Go (string url, LoadFlags flags)
		{
			LoadStarted?.Invoke (this, new LoadStartedEventArgs (url, ""));
			ThreadPool.QueueUserWorkItem (state => {
				try {
					using (var client = new WebClient ())
						client.DownloadData (url);
				} catch (WebException) {
				}
				try {
					owner.BeginInvoke (new MethodInvoker (() => {
						LoadCommited?.Invoke (this, new LoadCommitedEventArgs (url));
						LoadFinished?.Invoke (this, new LoadFinishedEventArgs (url));
					}));
				} catch (InvalidOperationException) {
					// the control was closed before the page answered
				}
			});
		}

		public void Shutdown () { }
		public void FocusIn (FocusOption focus) { }
		public void FocusOut () { }
		public void Activate () { }
		public void Deactivate () { }
		public void Resize (int width, int height) { }
		public void Render (byte[] data) { }
		public void Render (string html) { }
		public void Render (string html, string uri, string contentType) { }
		public void ExecuteScript (string script) { }

		public bool CanGoBack { get { return false; } }
		public bool CanGoForward { get { return false; } }
		public int HistoryCount { get { return 0; } }
		public bool Back () { return false; }
		public bool Forward () { return false; }
		public void Home () { }
		public void Reload () { }
		public void Reload (ReloadOption option) { }
		public void Stop () { }
		public void Go (int index) { }
		public void Go (int index, bool relative) { }

		public event NodeEventHandler KeyDown, KeyPress, KeyUp, MouseClick, MouseDoubleClick, MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
		public event EventHandler Focus;
		public event CreateNewWindowEventHandler CreateNewWindow;
		public event AlertEventHandler Alert;
		public event LoadStartedEventHandler LoadStarted;
		public event LoadCommitedEventHandler LoadCommited;
		public event ProgressChangedEventHandler ProgressChanged;
		public event LoadFinishedEventHandler LoadFinished;
		public event StatusChangedEventHandler StatusChanged;
		public event SecurityChangedEventHandler SecurityChanged;
		public event ContextMenuEventHandler ContextMenuShown;
		public event NavigationRequestedEventHandler NavigationRequested;
	}
}
