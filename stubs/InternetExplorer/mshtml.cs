// Stand-in for the MSHTML document types (mshtml), the HTML engine of Internet Explorer, which is not
// to be had here: only the members GoogleSearchLibraries calls. A document keeps the text written to
// it as its body's HTML and text; its links are the anchors of that HTML, each with its text and
// address; it builds no other element tree, so it has no forms or children.
using System.Collections;
using System.Net;
using System.Text.RegularExpressions;

namespace mshtml
{
	public interface IHTMLElementCollection : IEnumerable
	{
		int length { get; }
		object item(object name, object index);
	}

	public interface IHTMLElement
	{
		string innerText { get; set; }
		string innerHTML { get; set; }
		string tagName { get; }
		object children { get; }
		void click();
		object getAttribute(string strAttributeName, int lFlags);
	}

	public interface IHTMLAnchorElement
	{
		string href { get; set; }
	}

	public interface IHTMLFormElement
	{
		string name { get; set; }
		string action { get; set; }
	}

	public interface IHTMLDocument2
	{
		IHTMLElementCollection links { get; }
		IHTMLElementCollection forms { get; }
		IHTMLElement body { get; }
		string url { get; set; }
		void write(params object[] psarray);
		void close();
	}

	public class HTMLDocumentClass : IHTMLDocument2
	{
		private HTMLBodyClass bodyElement = new HTMLBodyClass();
		private string address = "about:blank";

		/// <summary>The anchors with an href, in the order of the HTML; their text without tags.</summary>
		public IHTMLElementCollection links
		{
			get
			{
				ArrayList anchors = new ArrayList();
				foreach (Match anchor in Regex.Matches(bodyElement.innerHTML, @"<a\s[^>]*?href\s*=\s*(?:""([^""]*)""|'([^']*)')[^>]*>(.*?)</a\s*>", RegexOptions.IgnoreCase | RegexOptions.Singleline))
				{
					string text = WebUtility.HtmlDecode(Regex.Replace(anchor.Groups[3].Value, "<[^>]*>", ""));
					anchors.Add(new HTMLAnchorElementClass(WebUtility.HtmlDecode(anchor.Groups[1].Value + anchor.Groups[2].Value), text));
				}
				return new HTMLElementCollection(anchors);
			}
		}

		public IHTMLElementCollection forms
		{
			get { return new HTMLElementCollection(new ArrayList()); }
		}

		public IHTMLElement body
		{
			get { return bodyElement; }
		}

		public string url
		{
			get { return address; }
			set { address = value; }
		}

		public void write(params object[] psarray)
		{
			foreach (object text in psarray)
				bodyElement.innerHTML += text;
		}

		public void close()
		{
		}
	}

	public class HTMLBodyClass : IHTMLElement
	{
		private string html = "";

		public string innerText
		{
			get { return html; }
			set { html = value; }
		}

		public string innerHTML
		{
			get { return html; }
			set { html = value; }
		}

		public string tagName
		{
			get { return "BODY"; }
		}

		public object children
		{
			get { return new HTMLElementCollection(new ArrayList()); }
		}

		public void click()
		{
		}

		public object getAttribute(string strAttributeName, int lFlags)
		{
			return null;
		}
	}

	/// <summary>An anchor of a document's HTML: its text and its address as written.</summary>
	public class HTMLAnchorElementClass : IHTMLElement, IHTMLAnchorElement
	{
		private string address;
		private string text;

		internal HTMLAnchorElementClass(string address, string text)
		{
			this.address = address;
			this.text = text;
		}

		public string href
		{
			get { return address; }
			set { address = value; }
		}

		public string innerText
		{
			get { return text; }
			set { text = value; }
		}

		public string innerHTML
		{
			get { return text; }
			set { text = value; }
		}

		public string tagName
		{
			get { return "A"; }
		}

		public object children
		{
			get { return new HTMLElementCollection(new ArrayList()); }
		}

		public void click()
		{
		}

		public object getAttribute(string strAttributeName, int lFlags)
		{
			return strAttributeName.ToLower() == "href" ? address : null;
		}
	}

	internal class HTMLElementCollection : IHTMLElementCollection
	{
		private ArrayList elements;

		internal HTMLElementCollection(ArrayList elements)
		{
			this.elements = elements;
		}

		public int length
		{
			get { return elements.Count; }
		}

		public object item(object name, object index)
		{
			return index is int && (int)index < elements.Count ? elements[(int)index] : null;
		}

		public IEnumerator GetEnumerator()
		{
			return elements.GetEnumerator();
		}
	}
}
