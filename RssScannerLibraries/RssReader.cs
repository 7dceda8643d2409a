using System;
using System.IO;
using System.Net;
using System.Xml;

namespace RssScannerLibraries
{
	/// <summary>
	/// Fetches a feed over HTTP (or from a file URL) and reads it as RSS 0.9x/2.0, or as RDF in
	/// RDF mode. A feed that can't be fetched or isn't XML raises Error and gives no feed.
	/// </summary>
	public class RssReader
	{
		private bool rdfMode = false;

		public event RssReaderErrorEventHandler Error;

		public bool RdfMode
		{
			get { return rdfMode; }
			set { rdfMode = value; }
		}

		/// <summary>
		/// Reads the feed once; the feed info keeps the ETag and last-modified time the server
		/// gave, and a feed unchanged since its ETag comes back with no items.
		/// </summary>
		public RssFeed Retrieve(RssFeedInfo feedInfo)
		{
			try
			{
				WebRequest request = WebRequest.Create(feedInfo.RssLink);
				HttpWebRequest httpRequest = request as HttpWebRequest;
				if (httpRequest != null && feedInfo.ETag != null && feedInfo.ETag.Trim().Length > 0)
				{
					httpRequest.Headers["If-None-Match"] = feedInfo.ETag;
				}
				using (WebResponse response = request.GetResponse())
				{
					HttpWebResponse httpResponse = response as HttpWebResponse;
					if (httpResponse != null)
					{
						feedInfo.ETag = httpResponse.Headers["ETag"];
						feedInfo.LastModified = httpResponse.LastModified;
					}
					using (Stream stream = response.GetResponseStream())
					{
						XmlDocument document = new XmlDocument();
						document.Load(stream);
						return this.ReadFeed(document);
					}
				}
			}
			catch (WebException ex)
			{
				HttpWebResponse httpResponse = ex.Response as HttpWebResponse;
				if (httpResponse != null && httpResponse.StatusCode == HttpStatusCode.NotModified)
				{
					return new RssFeed();
				}
				this.OnError(ex.Message);
			}
			catch (XmlException ex)
			{
				this.OnError("Xml error: " + ex.Message);
			}
			catch (Exception ex)
			{
				this.OnError(ex.Message);
			}
			return null;
		}

		/// <summary>
		/// Reads a feed; never null: a feed that could not be read carries the reason in ErrorMessage.
		/// </summary>
		public static RssFeed GetFeed(string url)
		{
			return RssReader.GetFeed(url, false);
		}

		public static RssFeed GetFeed(string url, bool rdfFormat)
		{
			RssReader reader = new RssReader();
			reader.RdfMode = rdfFormat;
			string errorMessage = null;
			reader.Error += delegate(object sender, RssReaderErrorEventArgs e) { errorMessage = e.Message; };
			RssFeed feed = null;
			try
			{
				feed = reader.Retrieve(new RssFeedInfo(null, url, null, null, rdfFormat));
			}
			catch (Exception ex)
			{
				errorMessage = ex.Message;
			}
			if (feed == null)
			{
				feed = new RssFeed();
				feed.ErrorMessage = errorMessage;
			}
			return feed;
		}

		private RssFeed ReadFeed(XmlDocument document)
		{
			RssFeed feed = new RssFeed();
			XmlElement root = document.DocumentElement;
			XmlElement channel = null;
			if (this.rdfMode)
			{
				// RDF (RSS 0.90/1.0): the items stand beside the channel under the root.
				if (root.LocalName != "RDF")
				{
					feed.ErrorMessage = "Unable to find root <rdf:RDF> node";
					return feed;
				}
				channel = ChildElement(root, "channel");
				foreach (XmlNode node in root.ChildNodes)
				{
					if (node.LocalName == "item")
					{
						feed.Items.Add(ReadItem((XmlElement)node));
					}
				}
			}
			else
			{
				if (root.LocalName != "rss")
				{
					feed.ErrorMessage = "Unable to find root <rss> node";
					return feed;
				}
				channel = ChildElement(root, "channel");
				if (channel != null)
				{
					foreach (XmlNode node in channel.ChildNodes)
					{
						if (node.LocalName == "item")
						{
							feed.Items.Add(ReadItem((XmlElement)node));
						}
					}
				}
			}
			if (channel != null)
			{
				feed.Title = ChildText(channel, "title");
				feed.Link = ChildText(channel, "link");
				feed.LastBuildDate = ChildText(channel, "lastBuildDate");
				if (feed.LastBuildDate == null)
				{
					feed.LastBuildDate = ChildText(channel, "pubDate");
				}
				if (feed.LastBuildDate == null)
				{
					feed.LastBuildDate = ChildText(channel, "date");
				}
			}
			return feed;
		}

		private static RssItem ReadItem(XmlElement element)
		{
			RssItem item = new RssItem();
			item.Title = ChildText(element, "title");
			item.Link = ChildText(element, "link");
			item.Guid = ChildText(element, "guid");
			item.Description = ChildText(element, "description");
			item.Pubdate = ChildText(element, "pubDate");
			if (item.Pubdate == null)
			{
				item.Pubdate = ChildText(element, "date");
			}
			return item;
		}

		private static XmlElement ChildElement(XmlElement parent, string localName)
		{
			foreach (XmlNode node in parent.ChildNodes)
			{
				if (node.LocalName == localName && node is XmlElement)
				{
					return (XmlElement)node;
				}
			}
			return null;
		}

		private static string ChildText(XmlElement parent, string localName)
		{
			XmlElement child = ChildElement(parent, localName);
			return child == null ? null : child.InnerText.Trim();
		}

		private void OnError(string message)
		{
			if (this.Error != null)
			{
				this.Error(this, new RssReaderErrorEventArgs(message));
			}
		}
	}

	public class RssReaderErrorEventArgs : EventArgs
	{
		private string message;

		public RssReaderErrorEventArgs(string message)
		{
			this.message = message;
		}

		public string Message
		{
			get { return message; }
		}
	}
}
