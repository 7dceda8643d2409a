// Stand-in for the public SOAP news web service that WebServiceLibraries' proxy GetCustomNewsClass calls, which is
// not to be had here. Started as NewsService.exe <folder> <port>, it answers SOAP 1.1 requests
// (document/literal, namespace http://xmlme.com/WebServices, action
// http://xmlme.com/WebServices/GetCustomNews) on http://127.0.0.1:<port>/ under any path, such as
// /WSCustNews.asmx. GetCustomNews(Topic) looks through the news feeds (RSS or RDF files) in the
// folder for the items whose title or description holds the topic, and returns them as the XML
// string that WebServiceManager.Consume reads into a DataSet:
// <News><Item><Title/><Link/><Description/><Date/><Source/></Item>...</News>.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;

namespace NewsService
{
	public class NewsServiceServer
	{
		private const string SoapNamespace = "http://schemas.xmlsoap.org/soap/envelope/";
		private const string ServiceNamespace = "http://xmlme.com/WebServices";

		public static void Main(string[] args)
		{
			string folder = Path.GetFullPath(args[0]);
			string address = "http://127.0.0.1:" + int.Parse(args[1]) + "/";
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add(address);
			listener.Start();
			Console.WriteLine("Serving the news of " + folder + " at " + address + "WSCustNews.asmx");
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try
				{
					Answer(context, folder);
				}
				catch (Exception e)
				{
					Console.Error.WriteLine(e);
					Reply(context, "soap:Server", e.Message);
				}
				context.Response.Close();
			}
		}

		private static void Answer(HttpListenerContext context, string folder)
		{
			string action = (context.Request.Headers["SOAPAction"] ?? "").Trim('"');
			XmlDocument request = new XmlDocument();
			request.Load(context.Request.InputStream);
			XmlNamespaceManager names = new XmlNamespaceManager(request.NameTable);
			names.AddNamespace("soap", SoapNamespace);
			names.AddNamespace("news", ServiceNamespace);
			XmlNode topic = request.SelectSingleNode("/soap:Envelope/soap:Body/news:GetCustomNews/news:Topic", names);
			if (action != ServiceNamespace + "/GetCustomNews" || topic == null)
				Reply(context, "soap:Client", "Unknown operation " + action);
			else
				Reply(context, null, Find(folder, topic.InnerText));
		}

		// The items of every feed in the folder whose title or description holds the topic.
		private static string Find(string folder, string topic)
		{
			StringWriter text = new StringWriter();
			XmlWriter news = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true });
			news.WriteStartElement("News");
			XmlReaderSettings settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
			foreach (string file in Directory.GetFiles(folder))
			{
				XmlDocument feed = new XmlDocument();
				try
				{
					using (XmlReader reader = XmlReader.Create(file, settings))
						feed.Load(reader);
				}
				catch (XmlException)
				{
					continue;
				}
				string source = Child(feed.SelectSingleNode("//*[local-name()='channel']"), "title");
				foreach (XmlNode item in feed.SelectNodes("//*[local-name()='item']"))
				{
					string title = Child(item, "title");
					string description = Child(item, "description");
					if (title.IndexOf(topic, StringComparison.OrdinalIgnoreCase) < 0 && description.IndexOf(topic, StringComparison.OrdinalIgnoreCase) < 0)
						continue;
					news.WriteStartElement("Item");
					news.WriteElementString("Title", title);
					news.WriteElementString("Link", Child(item, "link"));
					news.WriteElementString("Description", description);
					news.WriteElementString("Date", Child(item, "pubDate", "date"));
					news.WriteElementString("Source", source);
					news.WriteEndElement();
				}
			}
			news.WriteEndElement();
			news.Close();
			return text.ToString();
		}

		// The text of the node's first child with one of the local names, or "".
		private static string Child(XmlNode node, params string[] localNames)
		{
			if (node != null)
			{
				foreach (XmlNode child in node.ChildNodes)
				{
					if (Array.IndexOf(localNames, child.LocalName) >= 0)
						return child.InnerText.Trim();
				}
			}
			return "";
		}

		// A SOAP envelope whose body holds GetCustomNewsResponse with its GetCustomNewsResult, or
		// (code given) a fault with its code and message.
		private static void Reply(HttpListenerContext context, string code, string text)
		{
			MemoryStream body = new MemoryStream();
			XmlWriter soap = XmlWriter.Create(body, new XmlWriterSettings { Encoding = new UTF8Encoding(false) });
			soap.WriteStartElement("soap", "Envelope", SoapNamespace);
			soap.WriteStartElement("soap", "Body", SoapNamespace);
			if (code == null)
			{
				soap.WriteStartElement("GetCustomNewsResponse", ServiceNamespace);
				soap.WriteElementString("GetCustomNewsResult", ServiceNamespace, text);
			}
			else
			{
				soap.WriteStartElement("soap", "Fault", SoapNamespace);
				soap.WriteElementString("faultcode", code);
				soap.WriteElementString("faultstring", text);
			}
			soap.WriteEndDocument();
			soap.Close();
			context.Response.StatusCode = code == null ? 200 : 500;
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.OutputStream.Write(body.ToArray(), 0, (int)body.Length);
		}
	}
}
