// Stand-in for the MSHTML document types (mshtml), the HTML engine of Internet Explorer, which is not
// to be had here: only the members GoogleSearchLibraries calls. A document keeps the text written to
// it as its body's HTML and text; it builds no element tree, so it has no links, forms or children.
using System.Collections;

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

		public IHTMLElementCollection links
		{
			get { return new HTMLElementCollection(); }
		}

		public IHTMLElementCollection forms
		{
			get { return new HTMLElementCollection(); }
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
			get { return new HTMLElementCollection(); }
		}

		public void click()
		{
		}

		public object getAttribute(string strAttributeName, int lFlags)
		{
			return null;
		}
	}

	internal class HTMLElementCollection : IHTMLElementCollection
	{
		public int length
		{
			get { return 0; }
		}

		public object item(object name, object index)
		{
			return null;
		}

		public IEnumerator GetEnumerator()
		{
			return new object[0].GetEnumerator();
		}
	}
}
