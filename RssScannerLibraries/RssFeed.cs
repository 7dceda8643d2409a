using System.Collections;

namespace RssScannerLibraries
{
	/// <summary>
	/// A feed as read by RssReader: its channel and items, or the reason it could not be read.
	/// </summary>
	public class RssFeed
	{
		private string errorMessage;
		private string lastBuildDate;
		private string title;
		private string link;
		private RssItems items = new RssItems();

		public string ErrorMessage
		{
			get { return errorMessage; }
			set { errorMessage = value; }
		}

		public string LastBuildDate
		{
			get { return lastBuildDate; }
			set { lastBuildDate = value; }
		}

		public string Title
		{
			get { return title; }
			set { title = value; }
		}

		public string Link
		{
			get { return link; }
			set { link = value; }
		}

		public RssItems Items
		{
			get { return items; }
		}
	}

	public class RssItems : CollectionBase
	{
		public void Add(RssItem item)
		{
			this.List.Add(item);
		}
	}

	public class RssItem
	{
		private string link;
		private string guid;
		private string title;
		private string pubdate;
		private string description;

		public string Link
		{
			get { return link; }
			set { link = value; }
		}

		public string Guid
		{
			get { return guid; }
			set { guid = value; }
		}

		public string Title
		{
			get { return title; }
			set { title = value; }
		}

		public string Pubdate
		{
			get { return pubdate; }
			set { pubdate = value; }
		}

		public string Description
		{
			get { return description; }
			set { description = value; }
		}
	}
}
