using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using MetaDataExceptionManagement;
using Xunit;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// From the main window: new Outlook items, e-mail, web, desktop search and news,
	/// through the stand-ins. Each start gets a Mono registry of its own (MONO_REGISTRY_PATH, read
	/// by the program's application domain when it first opens the registry): the Outlook
	/// stand-in is installed into it by running its program, as the README says, or left out.
	/// </summary>
	public class OutlookMailWebNewsTests
	{
		private static string NewFolder(string name)
		{
			string folder = Path.Combine(Path.GetTempPath(), name + "-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			return folder;
		}

		/// <summary>
		/// Starts the program on a fresh SQL Server stand-in, with a registry and an Outlook store of
		/// its own, once for each of starts, and runs it (a static method: it crosses into the
		/// program's domain, where it asserts) on the main window.
		/// </summary>
		private static void Start(params Action<MetaDataExplorerMain>[] starts)
		{
			Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewFolder("registry"));
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", NewFolder("outlook-store"));
			try
			{
				using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
				{
					foreach (Action<MetaDataExplorerMain> atMainWindow in starts)
						sqlServer.Run(new AtMainWindow(atMainWindow).Run);
				}
			}
			finally
			{
				Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", null);
			}
		}

		[Serializable]
		private class AtMainWindow
		{
			private Action<MetaDataExplorerMain> job;

			public AtMainWindow(Action<MetaDataExplorerMain> job)
			{
				this.job = job;
			}

			public void Run(string server)
			{
				Exception failure = null;
				StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
				{
					try { job(main); }
					catch (Exception e) { failure = e; }
				});
				if (failure != null)
					throw new Exception(failure.ToString());
			}
		}

		/// <summary>Installs the Outlook stand-in into the registry of this start, by running its program.</summary>
		private static void InstallOutlook()
		{
			ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Microsoft.Office.Interop.Outlook.exe") + "\"");
			start.UseShellExecute = false;
			start.RedirectStandardOutput = true;
			Process install = Process.Start(start);
			install.StandardOutput.ReadToEnd();
			install.WaitForExit();
			Assert.True(OutlookLibraries.OutlookUtilityLibrary.IsOutlookInstalled());
		}

		private static object Member(MetaDataExplorerMain main, string name)
		{
			return typeof(MetaDataExplorerMain).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(main);
		}

		private static void Click(MetaDataExplorerMain main, string menuItem)
		{
			((MenuItem)Member(main, menuItem)).PerformClick();
		}

		/// <summary>
		/// Runs a job on the window's thread while another thread answers the windows it opens:
		/// answer gets each new window (on the window's thread) and says whether it answered it;
		/// other windows are closed. Returns each window's type and title, and a message box's text.
		/// </summary>
		private static List<string> Answering(Action job, Func<Form, bool> answer)
		{
			List<string> seen = new List<string>();
			bool done = false;
			Thread user = new Thread(delegate()
			{
				List<Form> handled = new List<Form>();
				while (!done)
				{
					Thread.Sleep(300);
					Form[] forms = new Form[Application.OpenForms.Count];
					try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); }
					catch (ArgumentException) { continue; }
					foreach (Form form in forms)
					{
						if (form == null || form is MetaDataExplorerMain || form is GettingStarted || handled.Contains(form) || !form.IsHandleCreated || !form.Visible)
							continue;
						handled.Add(form);
						Form shown = form;
						FieldInfo text = shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
						lock (seen)
							seen.Add(shown.GetType().Name + ": " + shown.Text + (text == null ? "" : ": " + text.GetValue(shown)));
						shown.BeginInvoke(new MethodInvoker(delegate() { if (!answer(shown)) shown.Close(); }));
					}
				}
			});
			user.Start();
			try
			{
				job();
			}
			finally
			{
				DateTime end = DateTime.Now.AddSeconds(2);
				while (DateTime.Now < end)
					Application.DoEvents();
				done = true;
				user.Join();
			}
			return seen;
		}

		private static List<string> Answering(Action job)
		{
			return Answering(job, delegate(Form form) { return false; });
		}

		// File > New > Outlook Item > Mail, Appointment, Contact, Task, Note each make an
		// item in Outlook and show it.
		[Fact]
		public void NewOutlookItemsAreCreatedAndShownInOutlook()
		{
			Start(NewOutlookItems);
		}

		private static void NewOutlookItems(MetaDataExplorerMain main)
		{
			InstallOutlook();
			List<string> windows = Answering(delegate()
			{
				foreach (string item in new string[] {"menuItemNewEmail", "menuItemNewAppt", "menuItemNewContact", "menuItemNewTask", "menuItemNewNote"})
					Click(main, item);
			});
			Assert.Equal(new string[] {"Form: IPM.Note", "Form: IPM.Appointment", "Form: IPM.Contact", "Form: IPM.Task", "Form: IPM.StickyNote"}, windows);
		}
	
		// Through Outlook: Help > Technical Support makes a mail to support with the log
		// file attached and shows it.
		[Fact]
		public void TechnicalSupportMailsTheLogFileThroughOutlook()
		{
			Start(TechnicalSupportThroughOutlook);
		}

		private static void TechnicalSupportThroughOutlook(MetaDataExplorerMain main)
		{
			InstallOutlook();
			List<string> windows = Answering(delegate() { Click(main, "menuItemTechSupport"); });
			Assert.Equal(new string[] {"Form: Jalrolio Organizer Support Request"}, windows);
			string[] drafts = Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "Personal Folders", "Drafts"), "*.item");
			Assert.Single(drafts);
			string mail = File.ReadAllText(drafts[0]);
			Assert.Contains("support@organizer.example", mail);
			Assert.Contains(ExceptionHandler.LogFile, mail);
		}

		// Without Outlook: the mail goes through Simple MAPI (the MAPI32 stand-in's mail
		// folder); where Simple MAPI can't log on (its mail folder can't be made), through the SMTP
		// server that the settings name, for Technical Support and Tell a Friend.
		[Fact]
		public void WithoutOutlookMailGoesThroughSimpleMapiThenSmtp()
		{
			Start(TechnicalSupportWithoutOutlook);
		}

		private static void TechnicalSupportWithoutOutlook(MetaDataExplorerMain main)
		{
			Assert.False(OutlookLibraries.OutlookUtilityLibrary.IsOutlookInstalled());
			File.AppendAllText(ExceptionHandler.LogFile, "");
			string mailFolder = NewFolder("mapi-mail");
			Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", mailFolder);
			Assert.Empty(Answering(delegate() { Click(main, "menuItemTechSupport"); }));
			string[] sent = Directory.GetFiles(mailFolder, "*.eml");
			Assert.Single(sent);
			string mapiMail = File.ReadAllText(sent[0]);
			Assert.Contains("To: <support@organizer.example>", mapiMail);
			Assert.Contains("filename=\"Jalrolio.log\"", mapiMail);

			Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", Path.Combine(sent[0], "unmade"));
			TcpListener listener = new TcpListener(IPAddress.Loopback, int.Parse(System.Configuration.ConfigurationSettings.AppSettings["SmtpServerPort"]));
			listener.Start();
			string smtpMail = null;
			Thread server = new Thread(delegate() { smtpMail = Receive(listener); });
			server.Start();
			Assert.Empty(Answering(delegate() { Click(main, "menuItemTechSupport"); }));
			Assert.True(server.Join(60000));
			Assert.Contains("MAIL FROM: <organizer@localhost>", smtpMail);
			Assert.Contains("RCPT TO: <support@organizer.example>", smtpMail);
			Assert.Contains("Subject: Jalrolio Organizer Support Request", smtpMail);
			Assert.Contains("Jalrolio.log", smtpMail);

			// Help > Tell a Friend goes the same way, from the same address to the same server; it
			// leaves the friend's address to the user, which SMTP can't ask for: the server refuses
			// the mail and the error is shown.
			server = new Thread(delegate() { smtpMail = Receive(listener); });
			server.Start();
			string refused = Assert.Single(Answering(delegate() { Click(main, "menuItemRefer"); }));
			Assert.StartsWith("MessageBoxForm: Jalrolio Error: Error sending email to contact: Server reponse: '503 no recipient", refused);
			Assert.True(server.Join(60000));
			listener.Stop();
			Assert.Contains("MAIL FROM: <organizer@localhost>", smtpMail);
			Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", null);
		}

		// Tools > Send Email on a company, made with File > New > Folder and known by two
		// addresses from the mail that was filed with it (as the Outlook scan files a sender's
		// company and address): both are offered in Select Email, ticked; the one left ticked goes
		// into a new Outlook mail.
		[Fact]
		public void SendEmailToACompanyOffersItsAddressesAndMailsTheChosenOne()
		{
			Start(SendEmailToCompany);
		}

		private static void SendEmailToCompany(MetaDataExplorerMain main)
		{
			InstallOutlook();
			Answering(delegate() { Click(main, "menuItemNewGroup"); }, delegate(Form form) { return NewGroup(form, "Acme", 0); });
			MetaDataServices.MetaDatabase db = (MetaDataServices.MetaDatabase)Member(main, "db");
			MetaDataServices.MetaDataManager manager = new MetaDataServices.MetaDataManager(db, MetaDataServices.MetaDataRuleServer.GetRuleServer(), 0);
			MetaDataServices.MetaDataAttr company = manager.CreateAttr("Acme", MetaDataServices.MetaDataAttr.AttrTypes.Company, MetaDataServices.AttrIndexRelevance.High);
			foreach (string address in new string[] {"info@acme.example", "sales@acme.example"})
			{
				MetaDataServices.MetaDataItem mail = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(), "mail:" + address, "From " + address, 0, DateTime.Now, "MAIL", null);
				db.InsertObject(mail);
				manager.AttachItemToIndex(db.GetIndexFromAttrs(new MetaDataServices.MetaDataAttr[] {company, manager.CreateAttr(address, MetaDataServices.MetaDataAttr.AttrTypes.EmailAddress, MetaDataServices.AttrIndexRelevance.Normal)}, true), mail);
			}
			TreeView tree = StartJobTests.Tree(main);
			TreeNode companies = null;
			foreach (TreeNode node in tree.Nodes[0].Nodes)
				if (node.Text == "Companies")
					companies = node;
			companies.Expand();
			Assert.Equal(new string[] {"Acme"}, StartJobTests.Names(companies.Nodes));
			tree.SelectedNode = companies.Nodes[0];
			List<string> windows = Answering(delegate() { Click(main, "menuItemSendMail"); }, delegate(Form form)
			{
				if (!(form is SelectEmail))
					return false;
				CheckedListBox list = (CheckedListBox)form.Controls.Find("checkedListBoxEmail", true)[0];
				list.SetItemChecked(list.Items.IndexOf("info@acme.example"), false);
				((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
				return true;
			});
			Assert.Equal(2, windows.Count);
			Assert.StartsWith("SelectEmail: ", windows[0]);
			Assert.StartsWith("Form: ", windows[1]);
			string[] drafts = Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "Personal Folders", "Drafts"), "*.item");
			Assert.Single(drafts);
			Assert.Contains("sales@acme.example", File.ReadAllText(drafts[0]));
			Assert.DoesNotContain("info@acme.example", File.ReadAllText(drafts[0]));
		}

		// Send Email to a contact and to a project, made with File > New > Folder and known
		// by the address of the mail filed with them: Tools > Send Email on the contact mails its
		// one address; the tree's context Send Email on the project offers the addresses of its
		// sub-folders in Select Email; the list's context Send Email, right-clicked below the
		// project's items, does the same for the list's folder, and so does it on the project's row
		// in the Projects list. Each mail is made in Outlook and shown.
		[Fact]
		public void SendEmailToAContactAndAProjectFromTheMenuTreeAndList()
		{
			Start(SendEmailToContactAndProject);
		}

		private static TreeNode Child(TreeNode parent, string text)
		{
			parent.Expand();
			foreach (TreeNode node in parent.Nodes)
				if (node.Text == text)
					return node;
			return null;
		}

		private static void SendEmailToContactAndProject(MetaDataExplorerMain main)
		{
			InstallOutlook();
			foreach (string[] group in new string[][] {new string[] {"Lee, Ann", "1"}, new string[] {"Launch", "3"}})
				Answering(delegate() { Click(main, "menuItemNewGroup"); }, delegate(Form form) { return NewGroup(form, group[0], int.Parse(group[1])); });
			MetaDataServices.MetaDatabase db = (MetaDataServices.MetaDatabase)Member(main, "db");
			MetaDataServices.MetaDataManager manager = new MetaDataServices.MetaDataManager(db, MetaDataServices.MetaDataRuleServer.GetRuleServer(), 0);
			MetaDataServices.MetaDataAttr person = manager.CreateAttr("Lee, Ann", MetaDataServices.MetaDataAttr.AttrTypes.Person, MetaDataServices.AttrIndexRelevance.High);
			MetaDataServices.MetaDataAttr project = manager.CreateAttr("Launch", MetaDataServices.MetaDataAttr.AttrTypes.Project, MetaDataServices.AttrIndexRelevance.High);
			MetaDataServices.MetaDataAttr address = manager.CreateAttr("ann@lee.example", MetaDataServices.MetaDataAttr.AttrTypes.EmailAddress, MetaDataServices.AttrIndexRelevance.Normal);
			MetaDataServices.MetaDataItem mail = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(), "mail:ann@lee.example", "From Ann", 0, DateTime.Now, "MAIL", null);
			db.InsertObject(mail);
			manager.AttachItemToIndex(db.GetIndexFromAttrs(new MetaDataServices.MetaDataAttr[] {project, person, address}, true), mail);
			TreeView tree = StartJobTests.Tree(main);
			TreeNode contact = Child(Child(tree.Nodes[0], "Contacts"), "Lee, Ann");
			TreeNode launch = Child(Child(tree.Nodes[0], "Projects"), "Launch");
			ListView list = (ListView)Member(main, "listViewMain");
			List<string> pickers = new List<string>();
			List<string> windows = Answering(delegate()
			{
				tree.SelectedNode = contact;
				Click(main, "menuItemSendMail");
				typeof(MetaDataExplorerMain).GetField("contextMenuPos", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, launch.Bounds.Location);
				Click(main, "menuItemContextTVSendEmail");
				// A right click below the project's items: the list's current folder is mailed.
				tree.SelectedNode = launch;
				list.Focus();
				typeof(MetaDataExplorerMain).GetMethod("listViewMain_MouseDown", BindingFlags.NonPublic | BindingFlags.Instance)
					.Invoke(main, new object[] {list, new MouseEventArgs(MouseButtons.Right, 1, 5, list.ClientSize.Height - 5, 0)});
				Click(main, "menuItemContextSendEmail");
				// A right click on the project's row in the Projects list.
				tree.SelectedNode = launch.Parent;
				list.Focus();
				System.Drawing.Point row = list.FindItemWithText("Launch").Bounds.Location;
				typeof(MetaDataExplorerMain).GetMethod("listViewMain_MouseDown", BindingFlags.NonPublic | BindingFlags.Instance)
					.Invoke(main, new object[] {list, new MouseEventArgs(MouseButtons.Right, 1, row.X + 2, row.Y + 2, 0)});
				Click(main, "menuItemContextSendEmail");
			}, delegate(Form form)
			{
				if (!(form is SelectEmail))
					return false;
				List<string> offers = new List<string>();
				foreach (object offered in ((CheckedListBox)form.Controls.Find("checkedListBoxEmail", true)[0]).Items)
					offers.Add((string)offered);
				pickers.Add(string.Join(" ", offers.ToArray()));
				((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
				return true;
			});
			Assert.Equal(new string[] {"Form: IPM.Note", "SelectEmail: Select Email Addresses", "Form: IPM.Note", "SelectEmail: Select Email Addresses", "Form: IPM.Note",
				"SelectEmail: Select Email Addresses", "Form: IPM.Note"}, windows);
			Assert.Equal(3, pickers.Count);
			Assert.All(pickers, delegate(string offered) { Assert.Equal(pickers[0], offered); });
			Assert.All(pickers[0].Split(' '), delegate(string offered) { Assert.Equal("ann@lee.example", offered); });
			string[] drafts = Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "Personal Folders", "Drafts"), "*.item");
			Assert.Equal(4, drafts.Length);
			foreach (string draft in drafts)
				Assert.Contains("ann@lee.example", File.ReadAllText(draft));
		}

		/// <summary>An SMTP server for one mail: returns what the client said, or null when no client came within 30 s.</summary>
		private static string Receive(TcpListener listener)
		{
			for (DateTime end = DateTime.Now.AddSeconds(30); !listener.Pending() && DateTime.Now < end; )
				Thread.Sleep(100);
			if (!listener.Pending())
				return null;
			using (TcpClient client = listener.AcceptTcpClient())
			{
				client.ReceiveTimeout = 20000;
				StreamReader reader = new StreamReader(client.GetStream());
				StreamWriter writer = new StreamWriter(client.GetStream());
				writer.AutoFlush = true;
				writer.Write("220 test\r\n");
				System.Text.StringBuilder said = new System.Text.StringBuilder();
				bool data = false;
				string line;
				while ((line = reader.ReadLine()) != null)
				{
					said.Append(line + "\n");
					if (data)
					{
						if (line == ".")
						{
							data = false;
							writer.Write("250 OK\r\n");
						}
					}
					else if (line.StartsWith("DATA"))
					{
						// As a mail server does, a mail without a recipient is refused.
						data = said.ToString().Contains("RCPT TO");
						writer.Write(data ? "354 go on\r\n" : "503 no recipient\r\n");
					}
					else if (line.StartsWith("QUIT"))
					{
						writer.Write("221 bye\r\n");
						break;
					}
					else
						writer.Write("250 OK\r\n");
				}
				return said.ToString();
			}
		}
	
		/// <summary>An executable at path (made with its folders) that, run, writes its name to the file ran beside the folder given.</summary>
		private static string Browser(string folder, string path)
		{
			string file = Path.Combine(folder, path);
			Directory.CreateDirectory(Path.GetDirectoryName(file));
			File.WriteAllText(file, "#!/bin/sh\necho \"$0\" >> '" + Path.Combine(folder, "ran") + "'\n");
			Process.Start("chmod", "+x '" + file + "'").WaitForExit();
			return file;
		}

		private static string[] Ran(string folder, int count)
		{
			string ran = Path.Combine(folder, "ran");
			for (int wait = 0; wait < 50 && (!File.Exists(ran) || File.ReadAllLines(ran).Length < count); wait++)
				Thread.Sleep(100);
			string[] lines = File.Exists(ran) ? File.ReadAllLines(ran) : new string[0];
			// The programs started run side by side, so they write in no fixed order.
			Array.Sort(lines, StringComparer.Ordinal);
			return lines;
		}

		// The Web Search button opens the web search site of the preferences; Search the Web
		// on a folder hands the search URL for the folder and its parent to the shell, on a list
		// item the URL for the item; Add News
		// opens the news lookup site of the preferences; Online
		// Documentation hands on its address, which Mono's shell can't open: the error is shown.
		// The shell starts an executable: here one that stands at the site's path, or, for the
		// search URL, at its path below the current folder.
		[Fact]
		public void WebSearchesAndOnlineHelpGoToTheShell()
		{
			Start(Web);
		}

		private static void Web(MetaDataExplorerMain main)
		{
			string folder = NewFolder("browser");
			MetaDataServices.MetaDataPref.GetMetaDataPref().SetPref("WEB SEARCH SITE", Browser(folder, "search-site"));
			MetaDataServices.MetaDataPref.GetMetaDataPref().SetPref("RSS FEEDS LOOKUP SITE", Browser(folder, "lookup-site"));
			string searchUrl = "www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=%22Workspace%22+%22Jalrolio%22";
			Browser(folder, searchUrl);
			string itemSearchUrl = "www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=%22Home%22";
			Browser(folder, itemSearchUrl);
			string current = Environment.CurrentDirectory;
			Environment.CurrentDirectory = folder;
			List<string> windows;
			try
			{
				windows = Answering(delegate()
				{
					ToolBar toolBar = (ToolBar)Member(main, "tbTreeView");
					typeof(MetaDataExplorerMain).GetMethod("tbTreeView_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance)
						.Invoke(main, new object[] {toolBar, new ToolBarButtonClickEventArgs((ToolBarButton)Member(main, "tbWebSearch"))});
					TreeView tree = StartJobTests.Tree(main);
					foreach (TreeNode node in tree.Nodes[0].Nodes)
						if (node.Text == "Workspace")
							typeof(MetaDataExplorerMain).GetField("contextMenuPos", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, node.Bounds.Location);
					Click(main, "menuItemContextTVSearchWeb");
					// Search the Web on the item right-clicked in the list of Projects (a category
					// folder at the root: its name isn't added).
					tree.SelectedNode = Child(tree.Nodes[0], "Projects");
					ListView list = (ListView)Member(main, "listViewMain");
					list.Focus();
					foreach (ListViewItem item in list.Items)
						if (item.Text == "Home")
							typeof(MetaDataExplorerMain).GetMethod("listViewMain_MouseDown", BindingFlags.NonPublic | BindingFlags.Instance)
								.Invoke(main, new object[] {list, new MouseEventArgs(MouseButtons.Right, 1, item.Bounds.X + 2, item.Bounds.Y + 2, 0)});
					Click(main, "menuItemContextSearchWeb");
					typeof(MetaDataExplorerMain).GetMethod("tbTreeView_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance)
						.Invoke(main, new object[] {toolBar, new ToolBarButtonClickEventArgs((ToolBarButton)Member(main, "tbAddNews"))});
					Click(main, "menuItemHelpOnline");
				});
			}
			finally
			{
				Environment.CurrentDirectory = current;
			}
			string[] ran = Ran(folder, 4);
			string[] expected = new string[] {Path.Combine(folder, "lookup-site"), Path.Combine(folder, "search-site"), Path.Combine(folder, searchUrl), Path.Combine(folder, itemSearchUrl)};
			Array.Sort(expected, StringComparer.Ordinal);
			Assert.Equal(expected, ran);
			Assert.Equal(new string[] {"MessageBoxForm: Jalrolio Error: Error opening online help (this is probably not an internet connection problem): Cannot find the specified file"}, windows);
		}
	
		// The toolbar's desktop search starts the stand-in, which isn't running, once the
		// user says OK; searches the files and the Outlook mail page by page; filters by type and
		// by text; a double-click opens the result clicked (an executable here, which the shell
		// runs); the result clicked, dropped on Workspace, a grouping or a project, is filed in its
		// index; a mail dropped on Companies files its sender under Contacts and the sender's
		// company under Companies.
		[Fact]
		public void DesktopSearchPaneFindsFiltersOpensAndFilesResults()
		{
			Start(DesktopSearch);
		}

		/// <summary>Runs the desktop search stand-in over folder on port, as the README says: it writes the registry values the program reads.</summary>
		private static void StartDesktopSearch(string folder, int port)
		{
			ProcessStartInfo server = new ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GoogleDesktop.exe"), "\"" + folder + "\" " + port);
			server.UseShellExecute = false;
			server.RedirectStandardOutput = true;
			Process.Start(server).StandardOutput.ReadLine();
		}

		private static void DesktopSearch(MetaDataExplorerMain main)
		{
			InstallOutlook();
			AddContentTests.MailFromAnn(new Microsoft.Office.Interop.Outlook.ApplicationClass(), subject: "The budget");
			string folder = NewFolder("desktop");
			// Listed newest first: minutes.doc, budget.txt, the mail, open-budget.
			string open = Browser(folder, "open-budget");
			File.SetLastWriteTime(open, DateTime.Now.AddDays(-1));
			File.WriteAllText(Path.Combine(folder, "budget.txt"), "The acme budget.");
			File.WriteAllText(Path.Combine(folder, "minutes.doc"), "The budget was approved.");
			TcpListener free = new TcpListener(IPAddress.Loopback, 0);
			free.Start();
			int port = ((IPEndPoint)free.LocalEndpoint).Port;
			free.Stop();
			StartDesktopSearch(folder, port);
			StopDesktopSearch();
			MetaDataServices.MetaDataPref.GetMetaDataPref().SetPref("GOOGLE RESULT CHUNK SIZE", 2);
			MetaDataServices.MetaDataPref.GetMetaDataPref().SetPref("LIMIT EMAILS TO OUTLOOK CONTACTS", false);
			GoogleSearchLibraries.GoogleSearchResultDataGrid grid = (GoogleSearchLibraries.GoogleSearchResultDataGrid)Member(main, "dataGridGoogle");
			Label label = (Label)Member(main, "labelHold");
			List<string> labels = new List<string>();
			List<string> dropped = new List<string>();
			try
			{
				Assert.Equal(new string[] {"MessageBoxForm: Google Desktop Not Running: Google Desktop does not appear to be running.  Jalrolio will try and start it before proceeding."}, Answering(delegate()
				{
					typeof(MetaDataExplorerMain).GetMethod("tbTreeView_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance)
						.Invoke(main, new object[] {Member(main, "tbTreeView"), new ToolBarButtonClickEventArgs((ToolBarButton)Member(main, "tbGoogle"))});
				}, delegate(Form form)
				{
					form.DialogResult = DialogResult.OK;
					return true;
				}));
				// The program started the server over the user's documents; the test's folder is searched instead.
				for (int wait = 0; wait < 100 && Process.GetProcessesByName("GoogleDesktop").Length == 0; wait++)
					Thread.Sleep(100);
				Thread.Sleep(1000);
				StopDesktopSearch();
				StartDesktopSearch(folder, port);
				((TextBox)Member(main, "textBoxGoogle")).Text = "budget";
				typeof(MetaDataExplorerMain).GetMethod("buttonGoogleSearch_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(main, new object[] {main, EventArgs.Empty});
				for (DateTime end = DateTime.Now.AddSeconds(30); Member(main, "googleThread") != null && DateTime.Now < end; )
					Application.DoEvents();
				Application.DoEvents();
				labels.Add(label.Text);
				ComboBox types = (ComboBox)Member(main, "comboBoxGoogleTypes");
				types.SelectedIndex = 5;
				labels.Add(label.Text);
				types.SelectedIndex = 4;
				labels.Add(label.Text);
				((TextBox)Member(main, "textBoxGoogleFilter")).Text = "open";
				labels.Add(label.Text);
				types.SelectedIndex = 3;
				((TextBox)Member(main, "textBoxGoogleFilter")).Text = "";
				labels.Add(label.Text);
				types.SelectedIndex = 0;
				// The last row clicked and double-clicked is opened.
				Click(grid, 3);
				Assert.Empty(Answering(delegate()
				{
					typeof(GoogleSearchLibraries.GoogleSearchResultDataGrid).GetMethod("OnDoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(grid, new object[] {EventArgs.Empty});
				}));

				// Each row clicked is dropped on a folder: the files on Workspace, a grouping and a
				// project, the mail on Companies, where it is filed through Outlook.
				Answering(delegate() { Click(main, "menuItemNewGroup"); }, delegate(Form form) { return NewGroup(form, "Trips", 2); });
				Answering(delegate() { Click(main, "menuItemNewGroup"); }, delegate(Form form) { return NewGroup(form, "Launch", 3); });
				TreeView tree = StartJobTests.Tree(main);
				foreach (object[] drop in new object[][] {new object[] {1, Child(tree.Nodes[0], "Workspace")}, new object[] {0, Child(Child(tree.Nodes[0], "Groupings"), "Trips")}, new object[] {3, Child(Child(tree.Nodes[0], "Projects"), "Launch")}, new object[] {2, Child(tree.Nodes[0], "Companies")}})
				{
					Click(grid, (int)drop[0]);
					DataObject data = new DataObject();
					GoogleSelectedClipboardCollection selection = new GoogleSelectedClipboardCollection();
					selection.SelectedRows = (GoogleSearchLibraries.GoogleResults.GoogleResultRow[])new ArrayList(grid.GetSelectedRows()).ToArray(typeof(GoogleSearchLibraries.GoogleResults.GoogleResultRow));
					foreach (GoogleSearchLibraries.GoogleResults.GoogleResultRow row in selection.SelectedRows)
						dropped.Add(row.ResultTitle);
					data.SetData(selection.GetType(), selection);
					TreeNode target = (TreeNode)drop[1];
					System.Drawing.Point at = tree.PointToScreen(new System.Drawing.Point(target.Bounds.X + 2, target.Bounds.Y + 2));
					Assert.Empty(Answering(delegate()
					{
						typeof(MetaDataExplorerMain).GetMethod("treeViewMain_DragDrop", BindingFlags.NonPublic | BindingFlags.Instance)
							.Invoke(main, new object[] {tree, new DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.Copy)});
					}));
				}
			}
			finally
			{
				StopDesktopSearch();
			}
			Assert.Equal(new string[] {"Results from Google Desktop Search - 4 items", "Results from Google Desktop Search - 0 items", "Results from Google Desktop Search - 3 items", "Results from Google Desktop Search - 1 items", "Results from Google Desktop Search - 1 items"}, labels);
			Assert.Equal(new string[] {open}, Ran(folder, 1));
			foreach (System.Data.DataRow row in ((System.Data.DataTable)grid.DataSource).Rows)
				Assert.InRange((int)row["ResultIcon"], 0, grid.GridImageList.Images.Count - 1);
			Assert.Equal(new string[] {"budget.txt", "minutes.doc", "open-budget", "The budget"}, dropped);
			MetaDataServices.MetaDatabase db = (MetaDataServices.MetaDatabase)Member(main, "db");
			List<string> filed = new List<string>();
			foreach (string path in new string[] {@"Jalrolio\Workspace", @"Jalrolio\Groupings\Trips", @"Jalrolio\Projects\Launch", @"Jalrolio\Contacts\Lee, Ann", @"Jalrolio\Companies\Example\Contacts\Lee, Ann"})
			{
				MetaDataServices.MetaDataFolder found = db.GetFolderByPath("ROOT", path);
				if (found == null)
					filed.Add(path + ": no folder");
				else
					foreach (MetaDataServices.MetaDataItem item in db.GetAllIndexItems(found.IndexId))
						filed.Add(path + ": " + item.ItemName);
			}
			Assert.Equal(new string[] {@"Jalrolio\Workspace: budget.txt", @"Jalrolio\Groupings\Trips: minutes.doc", @"Jalrolio\Projects\Launch: open-budget", @"Jalrolio\Contacts\Lee, Ann: Ann Lee", @"Jalrolio\Companies\Example\Contacts\Lee, Ann: Ann Lee"}, filed);
		}

		/// <summary>Clicks the row of the desktop search grid, as the mouse does.</summary>
		private static void Click(GoogleSearchLibraries.GoogleSearchResultDataGrid grid, int row)
		{
			System.Drawing.Rectangle cell = grid.GetCellBounds(row, 1);
			MouseEventArgs mouse = new MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, cell.Y + 2, 0);
			typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(grid, new object[] {mouse});
			typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(grid, new object[] {mouse});
		}

		/// <summary>Fills File > New > Folder: the name and the type, by its place in the list.</summary>
		private static bool NewGroup(Form form, string name, int type)
		{
			((TextBox)form.Controls.Find("textBoxName", true)[0]).Text = name;
			((ComboBox)form.Controls.Find("comboBoxType", true)[0]).SelectedIndex = type;
			((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
			return true;
		}

		/// <summary>Ends the desktop search servers of this start: those that run with its registry.</summary>
		private static void StopDesktopSearch()
		{
			foreach (Process server in Process.GetProcessesByName("GoogleDesktop"))
				if (File.ReadAllText("/proc/" + server.Id + "/environ").Contains(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")))
					server.Kill();
			for (int wait = 0; wait < 100 && Process.GetProcessesByName("GoogleDesktop").Length > 0; wait++)
				Thread.Sleep(100);
		}

		// Receive News checks the subscribed sites on a thread of its own and files a
		// loopback feed's items (read through a file URL) under its folder in News Sites; feeds
		// dropped on News Sites are subscribed to.
		[Fact]
		public void ReceiveNewsFilesTheSubscribedFeed()
		{
			Start(ReceiveNews);
		}

		private static void ReceiveNews(MetaDataExplorerMain main)
		{
			// The start's own check of the subscribed sites would share the window's connection.
			((System.Timers.Timer)Member(main, "newsTimer")).Stop();
			string feed = Path.Combine(NewFolder("feed"), "feed.xml");
			File.WriteAllText(feed, "<?xml version=\"1.0\"?><rss version=\"2.0\"><channel><title>Loopback News</title><link>http://news.invalid/</link>"
				+ "<item><title>First</title><link>http://news.invalid/1</link><pubDate>Tue, 10 Jun 2003 04:00:00 GMT</pubDate></item>"
				+ "<item><title>Second</title><link>http://news.invalid/2</link><pubDate>Wed, 11 Jun 2003 04:00:00 GMT</pubDate></item></channel></rss>");
			MetaDataServices.MetaDatabase db = (MetaDataServices.MetaDatabase)Member(main, "db");
			MetaDataServices.MetaDataManager manager = new MetaDataServices.MetaDataManager(db, MetaDataServices.MetaDataRuleServer.GetRuleServer(), 0);
			RssScannerLibraries.RssWatcher.SubscribeToRssFeed(new RssScannerLibraries.RssFeedInfo("Loopback News", new Uri(feed).AbsoluteUri, null, null, false), MetaDataServices.MetaDataPref.GetMetaDataPref(), manager);
			Assert.Empty(Answering(delegate()
			{
				typeof(MetaDataExplorerMain).GetMethod("tbTreeView_ButtonClick", BindingFlags.NonPublic | BindingFlags.Instance)
					.Invoke(main, new object[] {Member(main, "tbTreeView"), new ToolBarButtonClickEventArgs((ToolBarButton)Member(main, "tbCheckNews"))});
				Assert.True(((Thread)Member(main, "holdingThread")).Join(120000));
			}));
			MetaDataServices.MetaDataFolder newsSites = db.GetSubFolderByName(db.GetFolderByPath("ROOT", "Jalrolio").FolderId, "News Sites");
			List<string> items = new List<string>();
			foreach (MetaDataServices.MetaDataItem item in db.GetAllIndexItems(db.GetSubFolderByName(newsSites.FolderId, "Loopback News").IndexId))
				items.Add(item.ItemName);
			items.Sort();
			Assert.Equal(new string[] {"First", "Second"}, items);

			// An OPML file that lists a second feed, dropped on News Sites, subscribes to it and
			// files its items; its folder, emptied, fetches the feed again when the list shows it
			// with all its items.
			string listed = Path.Combine(Path.GetDirectoryName(feed), "listed.xml");
			File.WriteAllText(listed, File.ReadAllText(feed).Replace("news.invalid/", "news.invalid/listed/"));
			string opml = Path.Combine(Path.GetDirectoryName(feed), "feeds.opml");
			File.WriteAllText(opml, "<opml version=\"1.0\"><body><outline text=\"Second Feed\" xmlUrl=\"" + new Uri(listed).AbsoluteUri + "\"/></body></opml>");
			DataObject files = new DataObject();
			files.SetData(DataFormats.FileDrop, new string[] {opml});
			Assert.Equal(new string[] {"StatusForm: Jalrolio Status"}, Answering(delegate() { DropOnNewsSites(main, files); }));
			MetaDataServices.MetaDataFolder second = db.GetSubFolderByName(newsSites.FolderId, "Second Feed");
			foreach (MetaDataServices.MetaDataItem item in db.GetAllIndexItems(second.IndexId))
				db.DeleteObject(new MetaDataServices.MetaDataIndexItem(second.IndexId, item.ItemId));
			ListViewHandler list = (ListViewHandler)Member(main, "listViewHandler");
			list.Refresh(new ExplorerNode(second.FolderName, second.FolderId, second.IndexId, second.FolderType, VirtualFolders.News), true);
			Assert.Equal(new string[] {"First", "Second"}, ListTexts((ListView)Member(main, "listViewMain")));

			// A feed link dragged from a browser (a link file's descriptor and the address) asks
			// whether to subscribe; Yes files its items.
			string linked = Path.Combine(Path.GetDirectoryName(feed), "link.xml");
			File.WriteAllText(linked, File.ReadAllText(feed).Replace("Loopback News", "Link News").Replace("news.invalid/", "news.invalid/link/"));
			DataObject link = FeedLink("Third.url", linked);
			Assert.Equal(new string[] {"MessageBoxForm: News Feed Detected: Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to Link News?"},
				Answering(delegate() { DropOnNewsSites(main, link); }, delegate(Form form) { form.DialogResult = DialogResult.Yes; return true; }));
			items.Clear();
			foreach (MetaDataServices.MetaDataItem item in db.GetAllIndexItems(db.GetSubFolderByName(newsSites.FolderId, "Link News").IndexId))
				items.Add(item.ItemName);
			items.Sort();
			Assert.Equal(new string[] {"First", "Second"}, items);

			// The tree's News Sites shows the subscribed sites.
			List<string> sites = StartJobTests.Names(NewsSitesNode(StartJobTests.Tree(main)).Nodes);
			foreach (string site in new string[] {"Loopback News", "Second Feed", "Link News"})
				Assert.Contains(site, sites);
		}

		// A feed link dropped on News Sites subscribes to it; the next start checks the
		// subscribed sites 5 s after it opens (Options' "check news on startup") and then every
		// interval chosen in Options (one minute here, shortened by the test once it is seen).
		[Fact]
		public void NewsIsCheckedAfterTheStartAndOnTheIntervalOfTheOptions()
		{
			Environment.SetEnvironmentVariable("NEWS_FEED", Path.Combine(NewFolder("feed"), "feed.xml"));
			Start(SubscribeAndChooseInterval, NewsCheckedAtStartAndOnTimer);
		}

		private static void WriteFeed(params string[] titles)
		{
			string items = "";
			foreach (string title in titles)
				items += "<item><title>" + title + "</title><link>http://news.invalid/" + title + "</link><pubDate>" + DateTime.UtcNow.ToString("r") + "</pubDate></item>";
			File.WriteAllText(Environment.GetEnvironmentVariable("NEWS_FEED"), "<?xml version=\"1.0\"?><rss version=\"2.0\"><channel><title>Timed News</title><link>http://news.invalid/</link>" + items + "</channel></rss>");
		}

		/// <summary>The items filed under News Sites\Timed News, read on a connection of their own.</summary>
		private static List<string> TimedNews(MetaDataExplorerMain main)
		{
			MetaDataServices.MetaDatabase window = (MetaDataServices.MetaDatabase)Member(main, "db");
			MetaDataServices.MetaDatabase db = new MetaDataServices.MetaDatabase(window.Server, window.Database, window.DbType);
			db.Open();
			List<string> items = new List<string>();
			foreach (MetaDataServices.MetaDataItem item in db.GetAllIndexItems(db.GetSubFolderByName(db.GetSubFolderByName(db.GetFolderByPath("ROOT", "Jalrolio").FolderId, "News Sites").FolderId, "Timed News").IndexId))
				items.Add(item.ItemName);
			db.Close();
			items.Sort();
			return items;
		}

		private static bool WaitFor(Func<bool> done)
		{
			for (DateTime end = DateTime.Now.AddSeconds(60); !done(); Thread.Sleep(200))
			{
				if (DateTime.Now > end)
					return false;
				Application.DoEvents();
			}
			return true;
		}

		private static void SubscribeAndChooseInterval(MetaDataExplorerMain main)
		{
			// This start's own check of the sites the wizard subscribed to ends first.
			Assert.True(WaitFor(delegate() { return !((System.Timers.Timer)Member(main, "newsTimer")).Enabled; }));
			WriteFeed("First");
			DataObject link = FeedLink("Timed.url", Environment.GetEnvironmentVariable("NEWS_FEED"));
			Answering(delegate() { DropOnNewsSites(main, link); }, delegate(Form form) { form.DialogResult = DialogResult.Yes; return true; });
			Answering(delegate() { Click(main, "menuItemOptions"); }, delegate(Form form)
			{
				((CheckBox)form.Controls.Find("checkBoxNewsOnStartup", true)[0]).Checked = true;
				((NumericUpDown)form.Controls.Find("numericUpDownNewsInterval", true)[0]).Value = 1;
				((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
				return true;
			});
			Assert.Equal(new string[] {"First"}, TimedNews(main));
		}

		private static void NewsCheckedAtStartAndOnTimer(MetaDataExplorerMain main)
		{
			WriteFeed("First", "Second");
			Assert.True(WaitFor(delegate() { return TimedNews(main).Count == 2; }));
			System.Timers.Timer interval = (System.Timers.Timer)typeof(RssScannerLibraries.RssWatcher).GetField("processTimer", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Member(main, "rssWatcher"));
			Assert.True(interval.Enabled);
			Assert.Equal(60000, interval.Interval);
			WriteFeed("First", "Second", "Third");
			interval.Interval = 1000;
			Assert.True(WaitFor(delegate() { return TimedNews(main).Count == 3; }));
			((RssScannerLibraries.RssWatcher)Member(main, "rssWatcher")).Stop();
			Assert.Equal(new string[] {"First", "Second", "Third"}, TimedNews(main));
		}

		/// <summary>A link to the feed file, dragged from a browser: a link file's descriptor and the address.</summary>
		private static DataObject FeedLink(string name, string feed)
		{
			DataObject link = new DataObject();
			byte[] descriptor = new byte[512];
			System.Text.Encoding.ASCII.GetBytes(name).CopyTo(descriptor, 76);
			link.SetData("FileGroupDescriptor", new MemoryStream(descriptor));
			link.SetData("UniformResourceLocator", new MemoryStream(System.Text.Encoding.ASCII.GetBytes(new Uri(feed).AbsoluteUri)));
			link.SetData(DataFormats.Text, new Uri(feed).AbsoluteUri);
			return link;
		}

		private static TreeNode NewsSitesNode(TreeView tree)
		{
			foreach (TreeNode node in tree.Nodes[0].Nodes)
				if (node.Text == "News Sites")
				{
					node.Expand();
					return node;
				}
			return null;
		}

		private static void DropOnNewsSites(MetaDataExplorerMain main, DataObject data)
		{
			TreeView tree = StartJobTests.Tree(main);
			TreeNode newsSites = NewsSitesNode(tree);
			System.Drawing.Point at = tree.PointToScreen(new System.Drawing.Point(newsSites.Bounds.X + 2, newsSites.Bounds.Y + 2));
			typeof(MetaDataExplorerMain).GetMethod("treeViewMain_DragDrop", BindingFlags.NonPublic | BindingFlags.Instance)
				.Invoke(main, new object[] {tree, new DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.Copy)});
		}

		private static string[] ListTexts(ListView list)
		{
			List<string> texts = new List<string>();
			foreach (ListViewItem item in list.Items)
				texts.Add(item.Text);
			texts.Sort();
			return texts.ToArray();
		}
	}
}
