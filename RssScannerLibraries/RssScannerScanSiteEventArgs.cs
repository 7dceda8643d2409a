using MetaDataExceptionManagement;

using System;

namespace RssScannerLibraries
{
	/// <summary>
	/// Event args passed when a rss scanner begins scanning a news site
	/// </summary>
	public class RssScannerScanSiteEventArgs : EventArgs
	{
		private string siteName;

		public string NewsSite
		{
			get { return siteName; }
			set { siteName = value; }
		}

		/// <summary>
		/// Holds the configured feed name as given, which can be null or a link. The scanner raises
		/// this event before it fetches each feed.
		/// </summary>
		public RssScannerScanSiteEventArgs(string newsSiteName) : base()
		{
			try
			{
				this.siteName = newsSiteName;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss scanner start scan site args", ex);
				throw ex;
			}
		}
	}
}
