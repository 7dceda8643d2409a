// Stand-in for the Google Desktop search server, which is not to be had here. Started as
// GoogleDesktop.exe [folder [port]], it serves the XML search API on the loopback by searching the
// names and text of the files under the folder (the user's documents folder by default) and, where
// the Outlook stand-in is installed, the subject, sender and text of the mail in its store; a mail
// hit's page (cache?id=<EntryID>) shows the mail with a "View in Outlook" link whose address carries
// id=<EntryID>_<StoreID>. It writes the registry values the search library looks for:
// Software\Google\Google Desktop install_dir (this program's folder) and its API key's search_url.
// The port is the given one, else the one of the last start while it is free, else any free port.
// The search library finds the server by the process name GoogleDesktop; Mono names a process after
// its runtime's file, so the server runs under a copy of the Mono runtime named GoogleDesktop, made
// beside this program on its first start, and a start under any other name hands over to it.
using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Microsoft.Office.Interop.Outlook;
using Microsoft.Win32;

namespace GoogleDesktop
{
	public class GoogleDesktopServer
	{
		private const string DesktopKey = @"Software\Google\Google Desktop";
		private const string OutlookKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE";
		private static readonly string[] TypeIcons = { "doc", "xls", "ppt", "pdf", "txt", "html", "jpg" };

		public static void Main(string[] args)
		{
			string runtime = AppDomain.CurrentDomain.BaseDirectory + "GoogleDesktop";
			string current = Process.GetCurrentProcess().MainModule.FileName;
			if (Path.GetFileName(current) != "GoogleDesktop")
			{
				if (!File.Exists(runtime))
					File.Copy(current, runtime);
				string arguments = "\"" + typeof(GoogleDesktopServer).Assembly.Location + "\"";
				foreach (string arg in args)
					arguments += " \"" + arg + "\"";
				Process.Start(new ProcessStartInfo(runtime, arguments) { UseShellExecute = false });
				return;
			}
			string folder = Path.GetFullPath(args.Length > 0 ? args[0] : Environment.GetFolderPath(Environment.SpecialFolder.Personal));
			string address;
			HttpListener listener = Listen(args.Length > 1 ? int.Parse(args[1]) : LastPort(), out address);
			RegistryKey desktopKey = Registry.CurrentUser.CreateSubKey(DesktopKey);
			desktopKey.SetValue("install_dir", AppDomain.CurrentDomain.BaseDirectory);
			RegistryKey apiKey = desktopKey.CreateSubKey("API");
			apiKey.SetValue("search_url", address + "search?q=");
			apiKey.Close();
			desktopKey.Close();
			Console.WriteLine("Searching " + folder + " at " + address);
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try
				{
					if (context.Request.Url.AbsolutePath == "/cache")
						Page(context, address);
					else
						Answer(context, folder, address);
				}
				catch (Exception e)
				{
					Console.Error.WriteLine(e);
				}
				context.Response.Close();
			}
		}

		private static int LastPort()
		{
			RegistryKey apiKey = Registry.CurrentUser.OpenSubKey(DesktopKey + @"\API");
			Match port = Regex.Match(apiKey == null ? "" : (string)apiKey.GetValue("search_url", ""), @":(\d+)/");
			return port.Success ? int.Parse(port.Groups[1].Value) : 0;
		}

		private static HttpListener Listen(int port, out string address)
		{
			if (port == 0)
			{
				TcpListener free = new TcpListener(IPAddress.Loopback, 0);
				free.Start();
				port = ((IPEndPoint)free.LocalEndpoint).Port;
				free.Stop();
			}
			address = "http://127.0.0.1:" + port + "/";
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add(address);
			try
			{
				listener.Start();
				return listener;
			}
			catch (SocketException)
			{
				return Listen(0, out address);
			}
			catch (HttpListenerException)
			{
				return Listen(0, out address);
			}
		}

		/// <summary>
		/// q: the words, all of which a file's name or text, or a mail's subject, sender or text must
		/// hold; start (-1 for the first page) and num page the hits, newest first; count is the
		/// number of all hits.
		/// </summary>
		private static void Answer(HttpListenerContext context, string folder, string address)
		{
			string query = context.Request.QueryString["q"] ?? "";
			string[] words = query.Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
			int start = Math.Max(0, int.Parse(context.Request.QueryString["start"] ?? "0"));
			int num = int.Parse(context.Request.QueryString["num"] ?? "10");

			ArrayList hits = new ArrayList();
			if (words.Length > 0)
			{
				Find(folder, words, hits);
				if (Registry.LocalMachine.OpenSubKey(OutlookKey) != null)
					FindMail(new ApplicationClass().Session.Folders, words, hits);
			}
			hits.Sort(new NewestFirst());

			context.Response.ContentType = "text/xml; charset=utf-8";
			XmlWriter xml = XmlWriter.Create(context.Response.OutputStream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) });
			xml.WriteStartElement("results");
			xml.WriteAttributeString("count", hits.Count.ToString());
			for (int i = start; i < hits.Count && i < start + num; i++)
			{
				MailItemClass mail = hits[i] as MailItemClass;
				if (mail != null)
				{
					xml.WriteStartElement("result");
					xml.WriteElementString("category", "email");
					xml.WriteElementString("cache_url", address + "cache?id=" + mail.EntryID);
					xml.WriteElementString("title", mail.Subject);
					xml.WriteElementString("from", mail.SenderName);
					xml.WriteElementString("snippet", Snippet(mail.Body, words));
					xml.WriteElementString("icon", "/email.gif");
					xml.WriteElementString("time", mail.ReceivedTime.ToFileTimeUtc().ToString());
					xml.WriteEndElement();
					continue;
				}
				FileInfo file = (FileInfo)hits[i];
				string type = Path.GetExtension(file.Name).ToLower().TrimStart('.');
				if (type == "htm")
					type = "html";
				xml.WriteStartElement("result");
				xml.WriteElementString("category", "file");
				xml.WriteElementString("url", file.FullName);
				xml.WriteElementString("title", file.Name);
				xml.WriteElementString("snippet", Snippet(Text(file), words));
				xml.WriteElementString("icon", "/" + (Array.IndexOf(TypeIcons, type) >= 0 ? type : "file") + ".gif");
				xml.WriteElementString("time", file.LastWriteTimeUtc.ToFileTimeUtc().ToString());
				xml.WriteEndElement();
			}
			xml.WriteEndElement();
			xml.Close();
		}

		private static void Find(string folder, string[] words, ArrayList hits)
		{
			DirectoryInfo directory = new DirectoryInfo(folder);
			try
			{
				foreach (FileInfo file in directory.GetFiles())
				{
					string name = file.Name.ToLower();
					string text = null;
					bool all = true;
					foreach (string word in words)
					{
						if (name.Contains(word.ToLower()))
							continue;
						if (text == null)
							text = Text(file).ToLower();
						if (!text.Contains(word.ToLower()))
						{
							all = false;
							break;
						}
					}
					if (all)
						hits.Add(file);
				}
				foreach (DirectoryInfo sub in directory.GetDirectories())
				{
					if (!sub.Name.StartsWith("."))
						Find(sub.FullName, words, hits);
				}
			}
			catch (UnauthorizedAccessException)
			{
			}
			catch (IOException)
			{
			}
		}

		private static void FindMail(Folders folders, string[] words, ArrayList hits)
		{
			for (int i = 1; i <= folders.Count; i++)
			{
				Items items = folders[i].Items;
				for (int j = 1; j <= items.Count; j++)
				{
					MailItemClass mail = items[j] as MailItemClass;
					if (mail == null)
						continue;
					string text = (mail.Subject + " " + mail.SenderName + " " + mail.Body).ToLower();
					bool all = true;
					foreach (string word in words)
						all = all && text.Contains(word.ToLower());
					if (all)
						hits.Add(mail);
				}
				FindMail(folders[i].Folders, words, hits);
			}
		}

		/// <summary>A mail hit's page: the mail, and the link that opens it in Outlook.</summary>
		private static void Page(HttpListenerContext context, string address)
		{
			MailItemClass mail = (MailItemClass)new ApplicationClass().Session.GetItemFromID(context.Request.QueryString["id"], null);
			string link = address + "outlook?id=" + mail.EntryID + "_" + ((MAPIFolder)mail.Parent).StoreID;
			byte[] page = Encoding.UTF8.GetBytes("<html><head><title>" + WebUtility.HtmlEncode(mail.Subject) + "</title></head><body><b>"
				+ WebUtility.HtmlEncode(mail.Subject) + "</b><br>From: " + WebUtility.HtmlEncode(mail.SenderName) + "<pre>" + WebUtility.HtmlEncode(mail.Body)
				+ "</pre><a href=\"" + WebUtility.HtmlEncode(link) + "\">View in Outlook</a></body></html>");
			context.Response.ContentType = "text/html; charset=utf-8";
			context.Response.OutputStream.Write(page, 0, page.Length);
		}

		private static string Text(FileInfo file)
		{
			try
			{
				return File.ReadAllText(file.FullName);
			}
			catch (IOException)
			{
				return "";
			}
			catch (UnauthorizedAccessException)
			{
				return "";
			}
		}

		/// <summary>
		/// Up to 160 characters of the text from a little before the first word found, with the
		/// words in bold, as the search pane's preview column shows them.
		/// </summary>
		private static string Snippet(string text, string[] words)
		{
			text = Regex.Replace(text, @"[\s\p{C}]+", " ").Trim();
			int at = -1;
			foreach (string word in words)
			{
				at = text.IndexOf(word, StringComparison.OrdinalIgnoreCase);
				if (at >= 0)
					break;
			}
			text = text.Substring(Math.Max(0, at - 40));
			if (text.Length > 160)
				text = text.Substring(0, 160);
			foreach (string word in words)
				text = Regex.Replace(text, Regex.Escape(word), "<b>$0</b>", RegexOptions.IgnoreCase);
			return text;
		}

		private class NewestFirst : IComparer
		{
			public int Compare(object x, object y)
			{
				int newer = Time(y).CompareTo(Time(x));
				return newer != 0 ? newer : string.CompareOrdinal(Name(x), Name(y));
			}

			private static DateTime Time(object hit)
			{
				return hit is FileInfo ? ((FileInfo)hit).LastWriteTimeUtc : ((MailItemClass)hit).ReceivedTime.ToUniversalTime();
			}

			private static string Name(object hit)
			{
				return hit is FileInfo ? ((FileInfo)hit).FullName : ((MailItemClass)hit).EntryID;
			}
		}
	}
}
