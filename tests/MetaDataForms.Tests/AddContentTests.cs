using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using ApplicationClass = Microsoft.Office.Interop.Outlook.ApplicationClass;
using ContactItemClass = Microsoft.Office.Interop.Outlook.ContactItemClass;
using MailItemClass = Microsoft.Office.Interop.Outlook.MailItemClass;
using AppointmentItemClass = Microsoft.Office.Interop.Outlook.AppointmentItemClass;
using OlItemType = Microsoft.Office.Interop.Outlook.OlItemType;
using Xunit;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// Tools → Add Content: the wizard taken through by its own buttons and timer, over a
	/// disk folder and an Outlook store that the test fills. One class, so that no two tests share
	/// the store setting at once.
	/// </summary>
	public class AddContentTests
	{
		/// <summary>
		/// A fresh Outlook store, installed as the stand-in's start installs it, with a contact, a
		/// mail from her in the Inbox and an appointment, both of today.
		/// </summary>
		private static void FillOutlook()
		{
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			typeof(ApplicationClass).Assembly.EntryPoint.Invoke(null, null);
			ApplicationClass outlook = new ApplicationClass();
			ContactItemClass contact = (ContactItemClass)outlook.CreateItem(OlItemType.olContactItem);
			contact.FirstName = "Ann";
			contact.LastName = "Lee";
			contact.FullName = "Ann Lee";
			contact.Email1Address = "ann@example.org";
			contact.CompanyName = "Lee Ltd";
			contact.Save();
			MailFromAnn(outlook);
			MailFrom(outlook, "Zed Nobody", "zed@acme.example");
			AppointmentItemClass appointment = (AppointmentItemClass)outlook.CreateItem(OlItemType.olAppointmentItem);
			appointment.Subject = "Dentist";
			appointment.Start = DateTime.Now;
			appointment.End = DateTime.Now.AddHours(1);
			appointment.Save();
		}

		/// <summary>A mail from Ann Lee, received now, in the store's Inbox (or the folder named).</summary>
		internal static void MailFromAnn(ApplicationClass outlook, string folder = "Inbox", string subject = "Roses")
		{
			MailFrom(outlook, "Ann Lee", "ann@example.org", folder, subject);
		}

		/// <summary>A mail from the sender, received now, in the store's Inbox.</summary>
		internal static void MailFrom(ApplicationClass outlook, string sender, string address, string folder = "Inbox", string subject = "Roses")
		{
			MailItemClass mail = (MailItemClass)outlook.CreateItem(OlItemType.olMailItem);
			mail.Subject = subject;
			mail.SenderName = sender;
			mail.SenderEmailAddress = address;
			mail.ReceivedTime = DateTime.Now;
			mail.Save();
			string store = Path.Combine(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "Personal Folders");
			File.Move(Path.Combine(store, "Drafts", mail.EntryID + ".item"), Path.Combine(store, folder, mail.EntryID + ".item"));
		}

		/// <summary>A disk folder with documents in sub folders.</summary>
		internal static string FillFolder(params string[] files)
		{
			string folder = Path.Combine(Path.GetTempPath(), "content-" + Guid.NewGuid().ToString("N"));
			foreach (string file in files)
			{
				Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(folder, file)));
				File.WriteAllText(Path.Combine(folder, file), "text of " + file);
			}
			return folder;
		}

		private static object Field(object owner, string name)
		{
			FieldInfo field = owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
			return field == null ? null : field.GetValue(owner);
		}

		private static TreeNode Find(TreeNodeCollection nodes, string text)
		{
			foreach (TreeNode node in nodes)
				if (node.Text == text)
					return node;
			return null;
		}

		/// <summary>
		/// A fresh SQL Server stand-in, and a Mono registry of the test's own (MONO_REGISTRY_PATH,
		/// read by the program's domain when it first opens the registry), so that the Outlook
		/// stand-in and store that a test installs stay out of the other tests.
		/// </summary>
		internal static void Run(Action<string> job)
		{
			string registry = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), store = Environment.GetEnvironmentVariable("OUTLOOK_STORE");
			Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "registry-" + Guid.NewGuid().ToString("N")));
			try
			{
				using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
					sqlServer.Run(job);
			}
			finally
			{
				Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
				Environment.SetEnvironmentVariable("OUTLOOK_STORE", store);
			}
		}

		/// <summary>
		/// The user, while command (a menu item's click) runs: every 300 ms each window shown but
		/// the main window and Getting Started goes to atForm on the window's thread, once what it
		/// did there before has ended (a question that it raised is a window of its own), until
		/// finished says so. After four minutes the test fails and the user closes the windows,
		/// answering Yes to what they ask; a window thread that doesn't answer for two minutes
		/// more ends the test run, which would hang.
		/// </summary>
		private static void User(MetaDataExplorerMain main, MethodInvoker command, Func<bool> finished, Action<Form> atForm)
		{
			string failure = null;
			bool done = false;
			DateTime deadline = DateTime.Now.AddMinutes(4);
			Dictionary<Form, IAsyncResult> acting = new Dictionary<Form, IAsyncResult>();
			Thread user = new Thread(delegate()
			{
				while (!done && !finished())
				{
					Thread.Sleep(300);
					if (DateTime.Now > deadline.AddMinutes(2))
						Environment.FailFast("Add Content test: the windows still answer nothing after " + failure);
					Form[] forms = new Form[Application.OpenForms.Count];
					try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); }
					catch (ArgumentException) { continue; }
					foreach (Form form in forms)
					{
						IAsyncResult before;
						if (form == null || form == main || form is GettingStarted || !form.IsHandleCreated || !form.Visible
							|| acting.TryGetValue(form, out before) && !before.IsCompleted)
							continue;
						Form shown = form;
						try
						{
							acting[shown] = shown.BeginInvoke(new MethodInvoker(delegate()
							{
								try
								{
									if (DateTime.Now <= deadline)
									{
										atForm(shown);
										return;
									}
									failure = failure ?? "still open after 4 minutes: " + shown.Text;
									foreach (Control button in shown.Controls)
										if (button.Text == "Yes")
										{
											((Button)button).PerformClick();
											return;
										}
									shown.Close();
								}
								catch (Exception e)
								{
									failure = failure ?? shown.Text + ": " + e;
									shown.Close();
								}
							}));
						}
						catch (InvalidOperationException)
						{
							// closed in the meantime
						}
					}
				}
			});
			user.Start();
			command();
			done = true;
			user.Join();
			Assert.True(failure == null, failure);
		}

		/// <summary>
		/// Tools → Add Content from the main window, the user acting on each page of the wizard
		/// (atPage gets the wizard and its page's name) and going on with Next, then Finished.
		/// Any other window (an error message) fails the test, but for the questions (or notes, answered
		/// OK) titled answerYesTo.
		/// </summary>
		internal static void AddContent(MetaDataExplorerMain main, Action<Form, string> atPage, params string[] answerYesTo)
		{
			User(main, ((MenuItem)Field(main, "menuItemFirstScan")).PerformClick, () => false, delegate(Form shown)
			{
				if (Array.IndexOf(answerYesTo, shown.Text) >= 0)
				{
					foreach (Control button in shown.Controls)
						if (button.Text == "Yes" || button.Text == "OK")
							((Button)button).PerformClick();
					return;
				}
				if (!(shown is StartupScannerForm))
					throw new InvalidOperationException(string.Join(" ", Array.ConvertAll(new ArrayList(shown.Controls).ToArray(), c => ((Control)c).Text)));
				atPage(shown, ((TabControl)shown.Controls.Find("tabControlWizard", true)[0]).SelectedTab.Name);
				if (shown.Visible)
					StartJobTests.NextOrFinish(shown);
			});
		}

		/// <summary>The disk page: only the given folder, found from the root drive down, is ticked.</summary>
		internal static TreeNode TickFolder(Form wizard, string folder)
		{
			TreeView disks = (TreeView)wizard.Controls.Find("tvcDisks", true)[0];
			foreach (TreeNode node in disks.Nodes)
				node.Checked = false;
			TreeNode at = Find(disks.Nodes, "/");
			foreach (string part in folder.Trim('/').Split('/'))
			{
				at.Expand();
				at = Find(at.Nodes, part);
			}
			at.Checked = true;
			return at;
		}

		/// <summary>The Outlook page: the stores are opened, which ticks their contact folders, and the Inbox and Calendar are ticked.</summary>
		private static void OpenStores(Form wizard)
		{
			foreach (TreeNode store in ((TreeView)wizard.Controls.Find("tvcOutlook", true)[0]).Nodes)
			{
				store.Expand();
				foreach (TreeNode folder in store.Nodes)
					if (folder.Text == "Inbox" || folder.Text == "Calendar")
						folder.Checked = true;
			}
		}

		/// <summary>What the window lists for the folder at path, which the user opens in the tree.</summary>
		private static List<string> Listed(MetaDataExplorerMain main, string path)
		{
			TreeView tree = StartJobTests.Tree(main);
			TreeNode at = null;
			foreach (string part in path.Split('\\'))
			{
				at = Find(at == null ? tree.Nodes : at.Nodes, part);
				at.Expand();
			}
			tree.SelectedNode = at;
			List<string> names = new List<string>();
			foreach (ListViewItem item in ((ListView)Field(main, "listViewMain")).Items)
				names.Add(item.Text);
			return names;
		}

		/// <summary>The folders that the tree shows under path, which the user opens.</summary>
		private static List<string> Folders(MetaDataExplorerMain main, string path)
		{
			Listed(main, path);
			return StartJobTests.Names(StartJobTests.Tree(main).SelectedNode.Nodes);
		}

		/// <summary>The folder tree of the database under path, with the items of each folder.</summary>
		private static string Dump(MetaDatabase db, string path)
		{
			StringBuilder text = new StringBuilder();
			Dump(db, db.GetFolderByPath("ROOT", path), "", text);
			return text.ToString();
		}

		private static void Dump(MetaDatabase db, MetaDataFolder folder, string indent, StringBuilder text)
		{
			text.Append(indent + folder.FolderName + ":");
			foreach (MetaDataItem item in db.GetAllIndexItems(folder.IndexId))
				text.Append(" [" + item.ItemName + "]");
			text.Append("\n");
			foreach (MetaDataFolder sub in db.GetSubFolders(folder.FolderId))
				Dump(db, sub, indent + "  ", text);
		}

		/// <summary>Add Content with "clear data", over the chosen disk folder and the Outlook contacts.</summary>
		private static void ClearAndScan(MetaDataExplorerMain main, string folder)
		{
			AddContent(main, delegate(Form wizard, string page)
			{
				if (page == "tabPageRescan")
					((RadioButton)wizard.Controls.Find("radioButtonClear", true)[0]).Checked = true;
				else if (page == "tabPageDisk")
					TickFolder(wizard, folder);
				else if (page == "tabPageOutlook")
					OpenStores(wizard);
			});
		}

		[Fact]
		public void ClearDataScansTheChosenFolderAndOutlookFoldersAndDropsTheOldItems()
		{
			Run(delegate(string server)
			{
				FillOutlook();
				string old = FillFolder("old.txt");
				string folder = FillFolder("notes.txt", "Reports/report.txt", "Letters/letter.doc");
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					MetaDatabase db = (MetaDatabase)Field(main, "db");
					ClearAndScan(main, old);
					Assert.Contains("[old.txt]", Dump(db, @"Jalrolio\Scanned Content"));
					ClearAndScan(main, folder);
					string scanned = Dump(db, @"Jalrolio\Scanned Content");
					Assert.Equal("Scanned Content:\n  /: [letter.doc] [notes.txt] [report.txt]\n    tmp: [letter.doc] [notes.txt] [report.txt]\n"
						+ "      " + Path.GetFileName(folder) + ": [letter.doc] [notes.txt] [report.txt]\n        Letters: [letter.doc]\n        Reports: [report.txt]\n", scanned);
					Assert.Equal("Contacts: [Ann Lee] [Lee, Ann]\n  Lee, Ann: [Ann Lee] [Lee, Ann]\n", Dump(db, @"Jalrolio\Outlook Items\Contacts"));
					// The window shows the one root again, at the calendar.
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					Assert.StartsWith(@"Jalrolio\Calendar", StartJobTests.Tree(main).SelectedNode.FullPath);
					// Without an Outlook listener the Inbox and Calendar ticked beside the contacts
					// are scanned too: the mail and the appointment list under Today with the files,
					// the mail also in its sender's contact folder and at its date.
					Assert.Equal(new string[] {"Ann Lee", "Dentist", "Zed Nobody", "letter.doc", "notes.txt", "report.txt"}, Listed(main, @"Jalrolio\Calendar\Today").OrderBy(name => name, StringComparer.Ordinal));
					Assert.Equal(new string[] {"Ann Lee", "Lee, Ann"}, Listed(main, @"Jalrolio\Outlook Items\Contacts\Lee, Ann"));
					Assert.Contains("Ann Lee", Listed(main, @"Jalrolio\Outlook Items\Outlook Calendar\" + DateTime.Now.ToString(@"yyyy\\MMMM\\dd")));
					// Companies lists the contact's company and those of the senders' domains, Contacts
					// the contact and the senders, each with their mail.
					Assert.Equal(new string[] {"Acme", "Example", "Lee Ltd"}, Folders(main, @"Jalrolio\Companies"));
					Assert.Contains("Lee, Ann", Folders(main, @"Jalrolio\Companies\Lee Ltd\Contacts"));
					Assert.Equal(new string[] {"Lee, Ann", "Nobody, Zed"}, Folders(main, @"Jalrolio\Contacts"));
					Assert.Contains("Ann Lee", Listed(main, @"Jalrolio\Contacts\Lee, Ann"));
					Assert.Contains("Zed Nobody", Listed(main, @"Jalrolio\Contacts\Nobody, Zed"));
					// Go to Contact on Ann's mail in Today opens her folder under Contacts.
					List<string> today = Listed(main, @"Jalrolio\Calendar\Today");
					((ListView)Field(main, "listViewMain")).Items[today.IndexOf("Ann Lee")].Focused = true;
					User(main, ((MenuItem)Field(main, "menuItem5")).PerformClick, () => false, delegate(Form shown) { throw new InvalidOperationException(shown.Text); });
					Assert.Equal(@"Jalrolio\Contacts\Lee, Ann", StartJobTests.Tree(main).SelectedNode.FullPath);
				});
			});
		}

		[Fact]
		public void AddDataFilesTheNewFolderUnderScannedContentBesideTheOldItems()
		{
			Run(delegate(string server)
			{
				FillOutlook();
				string old = FillFolder("old.txt");
				string folder = FillFolder("notes.txt", "Reports/report.txt");
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					MetaDatabase db = (MetaDatabase)Field(main, "db");
					ClearAndScan(main, old);
					AddContent(main, delegate(Form wizard, string page)
					{
						if (page == "tabPageRescan")
							Assert.True(((RadioButton)wizard.Controls.Find("radioButtonAddData", true)[0]).Checked);
						else if (page == "tabPageDisk")
							TickFolder(wizard, folder);
					});
					string scanned = Dump(db, @"Jalrolio\Scanned Content");
					Assert.Contains("[old.txt]", scanned);
					Assert.Contains("\n  " + Path.GetFileName(folder) + ": [notes.txt] [report.txt]\n    Reports: [report.txt]\n", scanned);
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					// A mail folder made in Outlook since, added alone: it is filed under the
					// Outlook Items that the first scan made, and the tree keeps its one root.
					Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "Personal Folders", "Orders"));
					MailFromAnn(new ApplicationClass(), "Orders");
					AddContent(main, delegate(Form wizard, string page)
					{
						if (page == "tabPageOutlook")
							foreach (TreeNode store in ((TreeView)wizard.Controls.Find("tvcOutlook", true)[0]).Nodes)
							{
								store.Expand();
								Find(store.Nodes, "Orders").Checked = true;
							}
					});
					Assert.Contains("\n  Orders: [Ann Lee]\n", Dump(db, @"Jalrolio\Outlook Items"));
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
				});
			});
		}

		[Fact]
		public void CancelInMidScanStopsTheFileThreadAndARerunFinishesIt()
		{
			Run(delegate(string server)
			{
				FillOutlook();
				string[] files = new string[2001];
				for (int i = 0; i < 2000; i++)
					files[i] = "Many/file" + i + ".txt";
				files[2000] = "Skipped/skipped.txt";
				string folder = FillFolder(files);
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					Thread cancelled = null;
					string afterCancel = null;
					bool rerun = false, hooked = false;
					Action<Form, string> user = delegate(Form wizard, string page)
					{
						Button next = (Button)wizard.Controls.Find("buttonNext", true)[0];
						if (page == "tabPageRescan" && afterCancel == null)
							((RadioButton)wizard.Controls.Find("radioButtonClear", true)[0]).Checked = true;
						else if (page == "tabPageRescan")
							rerun = ((RadioButton)wizard.Controls.Find("radioButtonRerun", true)[0]).Checked = true;
						else if (page == "tabPageDisk" && afterCancel == null)
						{
							// The folder without its sub folder Skipped; the rerun ticks nothing.
							TreeNode ticked = TickFolder(wizard, folder);
							ticked.Expand();
							Find(ticked.Nodes, "Skipped").Checked = false;
							if (hooked)
								return;
							hooked = true;
							// The cancel lands as the file scan's first insert transaction has begun, between two
							// database calls: under Mono an abort that lands in one leaves the connection with a
							// reply half read. The scan waits there for it.
							((MetaDatabase)Field(wizard, "db")).DatabaseInsertStatusEvent += delegate(object sender, DatabaseInsertStatusEventArgs e)
							{
								if (cancelled != null || e.InsertedRecordCount != 0 || Thread.CurrentThread != Field(wizard, "fileThread"))
									return;
								cancelled = Thread.CurrentThread;
								wizard.BeginInvoke(new MethodInvoker(delegate() { ((Button)wizard.Controls.Find("buttonClose", true)[0]).PerformClick(); }));
								Thread.Sleep(Timeout.Infinite);
							};
						}
						else if (cancelled != null && afterCancel == null && next.Text == "Rescan")
						{
							afterCancel = cancelled.Join(5000) + " " + wizard.Controls.Find("labelPhase", true)[0].Text;
							// The user closes the wizard, to restart the cancelled scan later.
							((Button)wizard.Controls.Find("buttonClose", true)[0]).PerformClick();
						}
					};
					// What the cancelled scan left may not be one root: the window offers a new scan.
					AddContent(main, user, "Cancel Scan", "Error");
					Assert.Equal("True Scan cancelled by user.", afterCancel);
					if (!rerun)
						AddContent(main, user);
					MetaDatabase db = (MetaDatabase)Field(main, "db");
					// The rerun cleared what the cancelled scan had filed, and filed every file once,
					// over the folders saved for the cancelled scan, disk and Outlook.
					string scanned = @"Jalrolio\Scanned Content\/" + folder.Replace('/', '\\');
					Assert.Equal(2000, db.GetAllIndexItems(db.GetFolderByPath("ROOT", scanned + @"\Many").IndexId).Count);
					Assert.Null(db.GetFolderByPath("ROOT", scanned + @"\Skipped"));
					Assert.Equal("Contacts: [Ann Lee] [Lee, Ann]\n  Lee, Ann: [Ann Lee] [Lee, Ann]\n", Dump(db, @"Jalrolio\Outlook Items\Contacts"));
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
				});
			});
		}

		[Fact]
		public void TheHiddenActBranchFilesTheActDatabase()
		{
			Run(delegate(string server)
			{
				string folder = FillFolder("notes.txt");
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					MetaDatabase db = (MetaDatabase)Field(main, "db");
					string actFile = Path.Combine(Path.GetTempPath(), "deleted-" + Guid.NewGuid().ToString("N") + ".xml");
					Action<Form, string> user = delegate(Form wizard, string page)
					{
						if (page == "tabPageRescan")
							((RadioButton)wizard.Controls.Find("radioButtonClear", true)[0]).Checked = true;
						else if (page == "tabPageDisk")
							TickFolder(wizard, folder);
						else if (page == "tabPageConfirm")
						{
							// Without Outlook the page tells of no email folders.
							Assert.Equal("", wizard.Controls.Find("labelConfirmOutlook", true)[0].Text);
							// The ACT! page's file box and the check box it sets, both out of the user's reach.
							wizard.Controls.Find("tb_FileName", true)[0].Text = actFile;
							((CheckBox)wizard.Controls.Find("checkBoxAct", true)[0]).Checked = true;
						}
					};
					// A file deleted since it was chosen: the wizard says so and scans the rest.
					AddContent(main, user, "ACT! Scanner");
					Assert.Contains("[notes.txt]", Dump(db, @"Jalrolio\Scanned Content"));
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					actFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml");
					AddContent(main, user);
					Assert.Contains("\n    Smith, John: [Call about the order] [Order confirmed by phone] [Quarterly review]\n", Dump(db, @"Jalrolio\ACT! Data"));
					Assert.Contains("ACT! Data", StartJobTests.Names(StartJobTests.Tree(main).Nodes[0].Nodes));
					// The hidden ACT! Scanner, over the database the wizard saved, warns and files it anew in place of those folders.
					string warning = null;
					TreeAndListTests.Answering("MessageBoxForm", delegate(Form box) { warning = box.Text; TreeAndListTests.Yes(box); }, delegate()
					{
						Assert.Equal("Finished: 3 records scanned.", TreeAndListTests.ScanWith(main, "ActScannerForm", "menuItemActScanner", delegate(Form scanner) { }));
					});
					Assert.Equal("WARNING!", warning);
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					Assert.Single(db.GetSubFolders(db.GetFolderByPath("ROOT", "Jalrolio").FolderId).Cast<MetaDataFolder>().Where(sub => sub.FolderName == "ACT! Data"));
					Assert.Contains("\n    Smith, John: [Call about the order] [Order confirmed by phone] [Quarterly review]\n", Dump(db, @"Jalrolio\ACT! Data"));
				});
			});
		}

		/// <summary>
		/// A web proxy on this machine that answers every request with a feed of one item named
		/// after the host asked for, and notes the addresses, so that feed sites are read from here.
		/// </summary>
		private static List<string> ServeFeeds()
		{
			List<string> asked = new List<string>();
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port);
			Thread server = new Thread(delegate()
			{
				while (true)
					using (TcpClient client = listener.AcceptTcpClient())
					{
						StreamReader request = new StreamReader(client.GetStream());
						Uri url = new Uri(request.ReadLine().Split(' ')[1]);
						lock (asked)
							asked.Add(url.AbsoluteUri);
						while (request.ReadLine().Length > 0) { }
						byte[] body = Encoding.UTF8.GetBytes("<?xml version=\"1.0\"?><rss version=\"2.0\"><channel><title>Loopback News</title><link>" + url + "</link><item><title>"
							+ url.Host + "</title><link>" + url + "#1</link><pubDate>" + DateTime.UtcNow.ToString("r") + "</pubDate></item></channel></rss>");
						byte[] head = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK\r\nContent-Type: text/xml\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n");
						client.GetStream().Write(head, 0, head.Length);
						client.GetStream().Write(body, 0, body.Length);
					}
			});
			server.IsBackground = true;
			server.Start();
			return asked;
		}

		[Fact]
		public void TheNewsPageSubscribesTheChosenFeeds()
		{
			Run(delegate(string server)
			{
				string folder = FillFolder("notes.txt");
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					IWebProxy configured = WebRequest.DefaultWebProxy;
					List<string> asked = ServeFeeds();
					// Clear Data, so that Add Content starts anew at its first page, where the
					// advanced scan leads through the news page.
					((MenuItem)Field(main, "menuItemClearData")).PerformClick();
					AddContent(main, delegate(Form wizard, string page)
					{
						if (page == "tabPageWelcome")
							((RadioButton)wizard.Controls.Find("radioButtonAdvancedScan", true)[0]).Checked = true;
						else if (page == "tabPageDisk")
							TickFolder(wizard, folder);
						else if (page == "tabPageGroups")
						{
							foreach (string site in new string[] {"Cnet", "WPPolitics", "Yahoo", "ESPN", "BBC", "WSJMarkets"})
								((CheckBox)wizard.Controls.Find("checkBox" + site, true)[0]).Checked = site == "Cnet" || site == "BBC";
							// The groups' box "Account Management: Leads, New Accounts ..."
							((CheckBox)wizard.Controls.Find("checkBoxSales", true)[0]).Checked = true;
						}
					}, "Continue?");
					WebRequest.DefaultWebProxy = configured;
					lock (asked)
						Assert.Equal(new string[] {"http://news.bbc.co.uk/rss/newsonline_world_edition/front_page/rss091.xml", "http://news.com.com/2547-1_3-0-5.xml"}, new SortedSet<string>(asked));
					Assert.Equal("News Sites:\n  BBC News | News Front Page | World Edition: [news.bbc.co.uk]\n  CNET News.com: [news.com.com]\n", Dump((MetaDatabase)Field(main, "db"), @"Jalrolio\News Sites"));
					Assert.Equal("Projects:\n  Hot Leads:\n  Leads:\n  New Accounts:\n  Old Accounts:\n  Pending Accounts:\n", Dump((MetaDatabase)Field(main, "db"), @"Jalrolio\Projects"));
				});
			});
		}

		/// <summary>
		/// A hidden Tools item, its scanner window run from its menu handler: the user fills it in
		/// and starts it (Scan, or Create), and closes it when it is done. Returns its status line.
		/// </summary>
		private static string RunScannerForm(MetaDataExplorerMain main, string menuItem, Action<Form> fill)
		{
			string status = null;
			bool started = false;
			User(main, ((MenuItem)Field(main, menuItem)).PerformClick, () => status != null, delegate(Form form)
			{
				Button close = (Button)((Control)Field(form, "buttonClose"));
				if (!started)
				{
					fill(form);
					started = true;
					((Button)(Field(form, "buttonScan") ?? Field(form, "buttonCreate"))).PerformClick();
				}
				else if (close.Enabled && close.Text == "Close")
				{
					status = ((Control)Field(form, "labelStatus")).Text;
					close.PerformClick();
				}
			});
			return status;
		}

		[Fact]
		public void HiddenScannerFormsFileWhatTheirScannersFind()
		{
			Run(delegate(string server)
			{
				FillOutlook();
				string folder = FillFolder("plan.txt", "Drafts/draft.doc");
				string mail = FillFolder("m1.eml");
				File.WriteAllText(Path.Combine(mail, "m1.eml"), "From: Bob <bob@example.org>\nTo: ann@example.org\nSubject: Invoice\nDate: Wed, 2 Jul 2003 16:30:00 +0000\n\nDue soon.\n");
				Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", mail);
				// The MAPI32 stand-in named as the mail client, as its install step (the build) does.
				Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"Software\Clients\Mail").SetValue("", "Mapi32 Mail");
				StartProgram(delegate(MetaDataExplorerMain main)
				{
					MetaDatabase db = (MetaDatabase)Field(main, "db");
					Assert.Equal("Finished: 2 files scanned.", RunScannerForm(main, "menuItemScan", delegate(Form form) { ((Control)Field(form, "textBoxFolder")).Text = folder; }));
					// The File and Outlook Scanners file under Jalrolio, as the wizard's scan does.
					Assert.Equal(Path.GetFileName(folder) + ": [draft.doc] [plan.txt]\n  Drafts: [draft.doc]\n", Dump(db, @"Jalrolio\Scanned Content\" + Path.GetFileName(folder)));
					Assert.Equal("Finished: 3 records scanned.", RunScannerForm(main, "menuItemActScanner", delegate(Form form) { ((Control)Field(form, "textBoxFile")).Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml"); }));
					Assert.Contains("\n    Smith, John: [Call about the order] [Order confirmed by phone] [Quarterly review]\n", Dump(db, "ACT! Data"));
					Assert.Equal("Finished: 1 items scanned.", RunScannerForm(main, "menuItemOutlookScanner", delegate(Form form)
					{
						foreach (TreeNode store in ((TreeView)Field(form, "treeViewFolders")).Nodes)
						{
							store.Expand();
							foreach (TreeNode sub in store.Nodes)
								sub.Checked = sub.Text == "Contacts";
						}
					}));
					Assert.Contains("\n  Contacts: [Lee, Ann]\n", Dump(db, @"Jalrolio\Outlook Items"));
					Assert.Equal("Finished: 1 messages scanned.", RunScannerForm(main, "menuItemMapiScanner", delegate(Form form) { }));
					string client = Win32Library.MapiLibrary.GetMapiDefaultClientName();
					Assert.Contains(" Inbox: [Bob]\n    Bob: [Bob]\n", Dump(db, client));
					Assert.Equal(new string[] {"ACT! Data", "Jalrolio", client}, StartJobTests.Names(StartJobTests.Tree(main).Nodes).ToArray());
					// The folders made anew take in the roots of the scans.
					Assert.Equal("77 folders created.", RunScannerForm(main, "menuItemCreateMetaData", delegate(Form form) { }));
					Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					Assert.NotNull(db.GetFolderByPath("ROOT", @"Jalrolio\" + client));
					Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", null);
				});
			});
		}

		private static void StartProgram(Action<MetaDataExplorerMain> atMainWindow)
		{
			StartJobTests.StartProgram(atMainWindow);
		}
	}
}
