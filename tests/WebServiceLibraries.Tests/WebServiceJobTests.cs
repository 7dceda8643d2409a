using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using WebServiceLibraries;
using Xunit;

namespace WebServiceLibraries.Tests
{
	public class WebServiceJobTests : IDisposable
	{
		private string folder = Path.Combine(Path.GetTempPath(), "NewsService" + Guid.NewGuid().ToString("N"));
		private Process server;

		public WebServiceJobTests()
		{
			Directory.CreateDirectory(folder);
			File.WriteAllText(Path.Combine(folder, "tech.rss"),
				"<rss version=\"2.0\"><channel><title>Tech Daily</title>" +
				"<item><title>Mono 6.8 released</title><link>http://news.test/mono</link><description>A new runtime.</description><pubDate>Tue, 10 Mar 2020 09:00:00 GMT</pubDate></item>" +
				"<item><title>Garden tips</title><link>http://news.test/garden</link><description>Roses in spring.</description></item>" +
				"</channel></rss>");
			File.WriteAllText(Path.Combine(folder, "linux.rdf"),
				"<rdf:RDF xmlns:rdf=\"http://www.w3.org/1999/02/22-rdf-syntax-ns#\" xmlns=\"http://purl.org/rss/1.0/\" xmlns:dc=\"http://purl.org/dc/elements/1.1/\">" +
				"<channel><title>Linux Weekly</title></channel>" +
				"<item><title>Desktop apps</title><link>http://news.test/desktop</link><description>WinForms programs run under MONO.</description><dc:date>2020-03-11</dc:date></item>" +
				"</rdf:RDF>");
			File.WriteAllText(Path.Combine(folder, "notes.txt"), "Mono is not news.");
		}

		public void Dispose()
		{
			if (server != null && !server.HasExited)
				server.Kill();
			Directory.Delete(folder, true);
		}

		// Web Service: the Web Services folder's topic sent to the news service that the
		// manager's URL names (the stand-in on this machine), its answer read into a DataSet.
		[Fact]
		public void ConsumeAsksTheServiceAtTheGivenUrlForTheTopic()
		{
			TcpListener free = new TcpListener(IPAddress.Loopback, 0);
			free.Start();
			int port = ((IPEndPoint)free.LocalEndpoint).Port;
			free.Stop();
			ProcessStartInfo start = new ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NewsService.exe"), "\"" + folder + "\" " + port);
			start.UseShellExecute = false;
			start.RedirectStandardOutput = true;
			server = Process.Start(start);
			Assert.StartsWith("Serving", server.StandardOutput.ReadLine());

			DataSet news = new WebServiceManager("http://127.0.0.1:" + port + "/WSCustNews.asmx").Consume("mono");

			DataTable items = news.Tables["Item"];
			Assert.Equal(2, items.Rows.Count);
			DataRow[] released = items.Select("Title = 'Mono 6.8 released'");
			Assert.Equal("http://news.test/mono", released[0]["Link"]);
			Assert.Equal("Tech Daily", released[0]["Source"]);
			Assert.Equal("Tue, 10 Mar 2020 09:00:00 GMT", released[0]["Date"]);
			DataRow desktop = items.Select("Title = 'Desktop apps'")[0];
			Assert.Equal("Linux Weekly", desktop["Source"]);
			Assert.Equal("2020-03-11", desktop["Date"]);
		}
	}
}
