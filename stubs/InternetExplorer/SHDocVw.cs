// Stand-in for the Internet Explorer automation types (SHDocVw), a browser that is not to be had
// here: only the members GoogleSearchLibraries calls. The browser loads nothing; after Navigate it
// is at once idle and its Document is an empty page at the requested address.
namespace SHDocVw
{
	public interface IWebBrowserApp
	{
		void Navigate(string URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers);
		bool Busy { get; }
		object Document { get; }
		bool Visible { get; set; }
		void Stop();
		void Quit();
	}

	public class InternetExplorerClass : IWebBrowserApp
	{
		private mshtml.HTMLDocumentClass document = new mshtml.HTMLDocumentClass();
		private bool visible;

		public void Navigate(string URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers)
		{
			document = new mshtml.HTMLDocumentClass();
			document.url = URL;
		}

		public bool Busy
		{
			get { return false; }
		}

		public object Document
		{
			get { return document; }
		}

		public bool Visible
		{
			get { return visible; }
			set { visible = value; }
		}

		public void Stop()
		{
		}

		public void Quit()
		{
		}
	}
}
