/*
 * Starts the snap.aspx host script on a free port and an HttpListener on another free port that
 * serves one small HTML page, then sends snap.aspx the address to thumbnail. The Host fixture is
 * shared by all three tests. Its PageRequests counter shows whether the host really fetched the
 * page. An http page must come back as a 320x240 JPEG, while an ftp address or a page that never
 * answers must give an empty non-JPEG reply.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

// The page snap.aspx as its host serves it (src/web/serve), asked for the thumbnail of a page
// that the test serves itself; all on this machine.
public class SnapPageTests : IClassFixture<SnapPageTests.Host>
{
	public class Host : IDisposable
	{
		public readonly string Address;
		public readonly string PageAddress;
		public int PageRequests;
		readonly Process Serve;
		readonly HttpListener Pages = new HttpListener();

		public Host()
		{
			int port = FreePort();
			Address = "http://127.0.0.1:" + port + "/snap.aspx";
			string root = AppDomain.CurrentDomain.BaseDirectory;
			// Walks up from the test's output folder until it finds the serve script, and that
			// folder becomes the script's working directory.
			while (!File.Exists(Path.Combine(root, "src/web/serve")))
				root = Path.GetDirectoryName(root);
			// setsid puts bash in a new session, so its process id is also its process group id,
			// which Dispose signals.
			var start = new ProcessStartInfo("setsid", "bash src/web/serve") { WorkingDirectory = root, UseShellExecute = false };
			start.EnvironmentVariables["PORT"] = port.ToString();
			Serve = Process.Start(start);

			PageAddress = "http://127.0.0.1:" + FreePort() + "/";
			Pages.Prefixes.Add(PageAddress);
			Pages.Start();
			Pages.BeginGetContext(Answer, null);
			// Polls once a second, up to 120 times, until the host accepts a TCP connection; if it
			// never does, the loop just ends.
			for (int waited = 0; waited < 120; waited++) {
				try {
					new TcpClient("127.0.0.1", port).Close();
					break;
				} catch (SocketException) {
					Thread.Sleep(1000);
				}
			}
		}

		void Answer(IAsyncResult asked)
		{
			HttpListenerContext context;
			try {
				context = Pages.EndGetContext(asked);
			} catch (Exception) {
				return;
			}
			// Callbacks run on pool threads, so the count is raised atomically.
			Interlocked.Increment(ref PageRequests);
			// Re-armed before answering, so a request left unanswered at /never does not block
			// later requests.
			Pages.BeginGetContext(Answer, null);
			if (context.Request.Url.AbsolutePath == "/never")
				return; // a page that never finishes loading
			byte[] page = Encoding.UTF8.GetBytes("<html><body><h1>Snap</h1></body></html>");
			context.Response.ContentType = "text/html";
			context.Response.OutputStream.Write(page, 0, page.Length);
			context.Response.Close();
		}

		static int FreePort()
		{
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return port;
		}

		public void Dispose()
		{
			Pages.Close();
			// The leading minus makes kill send SIGTERM to the whole process group started by
			// setsid.
			Process.Start("kill", "-TERM -- -" + Serve.Id).WaitForExit();
		}
	}

	readonly Host Site;
	static readonly HttpClient Client = new HttpClient { Timeout = TimeSpan.FromMinutes(2) };

	public SnapPageTests(Host site)
	{
		Site = site;
	}

	[Fact]
	public void AnHttpPageComesBackAsA320x240Jpeg()
	{
		HttpResponseMessage answer = Client.GetAsync(Site.Address + "?url=" + Uri.EscapeDataString(Site.PageAddress + "page.html")).Result;

		Assert.Equal("image/jpeg", answer.Content.Headers.ContentType.MediaType);
		using (var image = Image.FromStream(answer.Content.ReadAsStreamAsync().Result)) {
			Assert.Equal(new Size(320, 240), image.Size);
		}
		// Proves the host fetched the page from this listener rather than only drawing something.
		Assert.True(Site.PageRequests > 0);
	}

	[Fact]
	public void AnFtpAddressGetsNoImage()
	{
		HttpResponseMessage answer = Client.GetAsync(Site.Address + "?url=" + Uri.EscapeDataString("ftp://127.0.0.1/page.html")).Result;

		Assert.NotEqual("image/jpeg", answer.Content.Headers.ContentType?.MediaType);
		Assert.Empty(answer.Content.ReadAsByteArrayAsync().Result);
	}

	[Fact]
	public void APageThatNeverFinishesLoadingGetsNoImage()
	{
		HttpResponseMessage answer = Client.GetAsync(Site.Address + "?url=" + Uri.EscapeDataString(Site.PageAddress + "never")).Result;

		Assert.NotEqual("image/jpeg", answer.Content.Headers.ContentType?.MediaType);
		Assert.Empty(answer.Content.ReadAsByteArrayAsync().Result);
	}
}
