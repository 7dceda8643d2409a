/*
 * Holds one feed's scan settings: display name, link, entity tag, last-modified time and whether
 * it uses RDF. The constructor rejects a blank link and turns the time string into a DateTime with
 * the scanner's date parser.
 */
using System;

namespace RssScannerLibraries
{
	/// <summary>
	/// Describes an rss feed to be scanned.
	/// </summary>
	public class RssFeedInfo
	{
		private string name;
		private string rssLink;
		private string eTag;
		private DateTime lastModified;
		private bool rdf;

		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		public string RssLink
		{
			get { return rssLink; }
			set { rssLink = value; }
		}

		public string ETag
		{
			get { return eTag; }
			set { eTag = value; }
		}

		public DateTime LastModified
		{
			get { return lastModified; }
			set { lastModified = value; }
		}

		public bool RDF
		{
			get { return rdf; }
			set { rdf = value; }
		}

		public RssFeedInfo(string feedName, string rssFeedLink, string eTagValue, string lastModifiedTime, bool rdfFormat)
		{
			try
			{
				// A null, empty or whitespace-only link throws before any field is set.
				if (rssFeedLink == null || rssFeedLink.Trim().Length == 0)
				{
					throw new ArgumentNullException("rssFeedLink");
				}

				this.name = feedName;
				this.rssLink = rssFeedLink;
				this.eTag = eTagValue;
				// If the time string will not parse, the current local time is used instead.
				try
				{
					this.lastModified = RssScanner.ParseRssDate(lastModifiedTime);
				}
				catch
				{
					this.lastModified = DateTime.Now;
				}
				this.rdf = rdfFormat;
			}
			catch(Exception ex)
			{
				// Construction errors are logged, then rethrown to the caller.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new rss feed info", ex);
				throw ex;
			}
		}
	}
}
