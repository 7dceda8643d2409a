using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using ApplicationClass = Microsoft.Office.Interop.Outlook.ApplicationClass;
using ContactItemClass = Microsoft.Office.Interop.Outlook.ContactItemClass;
using OlItemType = Microsoft.Office.Interop.Outlook.OlItemType;
using Xunit;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// Job 9, Tools → Add Content: the wizard taken through by its own buttons and timer, over a
	/// disk folder and an Outlook store that the test fills. One class, so that no two tests share
	/// the store setting at once.
	/// </summary>
	public class AddContentTests
	{
		/// <summary>A fresh Outlook store with a contact, installed as the stand-in's start installs it.</summary>
		private static void FillOutlook()
		{
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			typeof(ApplicationClass).Assembly.EntryPoint.Invoke(null, null);
			ContactItemClass contact = (ContactItemClass)new ApplicationClass().CreateItem(OlItemType.olContactItem);
			contact.FirstName = "Ann";
			contact.LastName = "Lee";
			contact.FullName = "Ann Lee";
			contact.Email1Address = "ann@example.org";
			contact.CompanyName = "Lee Ltd";
			contact.Save();
		}

		/// <summary>A disk folder with documents in sub folders.</summary>
		private static string FillFolder(params string[] files)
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
		/// Tools → Add Content from the main window, the user acting on each page of the wizard
		/// (atPage gets the wizard and its page's name) and going on with Next, then Finished.
		/// Any other window (an error message) fails the test, but for a question titled answerYesTo.
		/// </summary>
		internal static void AddContent(MetaDataExplorerMain main, Action<Form, string> atPage, string answerYesTo = null)
		{
			string failure = null;
			bool done = false;
			Thread user = new Thread(delegate()
			{
				while (!done)
				{
					Thread.Sleep(300);
					Form[] forms = new Form[Application.OpenForms.Count];
					try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); }
					catch (ArgumentException) { continue; }
					foreach (Form form in forms)
					{
						if (form == null || form == main || form is GettingStarted || !form.IsHandleCreated || !form.Visible)
							continue;
						Form shown = form;
						shown.Invoke(new MethodInvoker(delegate()
						{
							try
							{
								if (shown.Text == answerYesTo)
								{
									foreach (Control button in shown.Controls)
										if (button.Text == "Yes")
											((Button)button).PerformClick();
									return;
								}
								if (!(shown is StartupScannerForm))
									throw new InvalidOperationException(shown.Text + ": " + string.Join(" ", Array.ConvertAll(new ArrayList(shown.Controls).ToArray(), c => ((Control)c).Text)));
								atPage(shown, ((TabControl)shown.Controls.Find("tabControlWizard", true)[0]).SelectedTab.Name);
								StartJobTests.NextOrFinish(shown);
							}
							catch (Exception e)
							{
								failure = failure ?? e.ToString();
								shown.Dispose();
							}
						}));
					}
				}
			});
			user.Start();
			((MenuItem)Field(main, "menuItemFirstScan")).PerformClick();
			done = true;
			user.Join();
			Assert.True(failure == null, failure);
		}

		/// <summary>The disk page: only the given folder, found from the root drive down, is ticked.</summary>
		private static void TickFolder(Form wizard, string folder)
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
		}

		/// <summary>The Outlook page: the stores are opened, which ticks their contact folders.</summary>
		private static void OpenStores(Form wizard)
		{
			foreach (TreeNode store in ((TreeView)wizard.Controls.Find("tvcOutlook", true)[0]).Nodes)
				store.Expand();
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
		public void ClearDataScansTheChosenFolderAndOutlookContactsAndDropsTheOldItems()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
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
						Assert.Equal("Contacts: [Lee, Ann]\n  Lee, Ann: [Lee, Ann]\n", Dump(db, @"Jalrolio\Outlook Items\Contacts"));
						// The window shows the one root again, at the calendar.
						Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
						Assert.StartsWith(@"Jalrolio\Calendar", StartJobTests.Tree(main).SelectedNode.FullPath);
					});
				});
			}
		}

		[Fact]
		public void AddDataFilesTheNewFolderUnderScannedContentBesideTheOldItems()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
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
					});
				});
			}
		}

		[Fact]
		public void CancelInMidScanStopsTheFileThreadAndARescanFinishes()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					string[] files = new string[2000];
					for (int i = 0; i < files.Length; i++)
						files[i] = "Many/file" + i + ".txt";
					string folder = FillFolder(files);
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						Thread cancelled = null;
						string afterCancel = null;
						AddContent(main, delegate(Form wizard, string page)
						{
							Button next = (Button)wizard.Controls.Find("buttonNext", true)[0];
							Thread scan = (Thread)Field(wizard, "fileThread");
							if (page == "tabPageRescan")
								((RadioButton)wizard.Controls.Find("radioButtonClear", true)[0]).Checked = true;
							else if (page == "tabPageDisk")
								TickFolder(wizard, folder);
							else if (cancelled == null && scan != null && scan.IsAlive)
							{
								cancelled = scan;
								wizard.BeginInvoke(new MethodInvoker(((Button)wizard.Controls.Find("buttonClose", true)[0]).PerformClick));
							}
							else if (cancelled != null && afterCancel == null && next.Text == "Rescan")
								afterCancel = cancelled.Join(5000) + " " + wizard.Controls.Find("labelPhase", true)[0].Text;
						}, "Cancel Scan");
						Assert.Equal("True Scan cancelled by user.", afterCancel);
						MetaDatabase db = (MetaDatabase)Field(main, "db");
						Assert.Contains("    Many: [file0.txt] ", Dump(db, @"Jalrolio\Scanned Content"));
						Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
					});
				});
			}
		}

		[Fact]
		public void TheHiddenActBranchFilesTheActDatabase()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					string folder = FillFolder("notes.txt");
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						AddContent(main, delegate(Form wizard, string page)
						{
							if (page == "tabPageRescan")
								((RadioButton)wizard.Controls.Find("radioButtonClear", true)[0]).Checked = true;
							else if (page == "tabPageDisk")
								TickFolder(wizard, folder);
							else if (page == "tabPageConfirm")
							{
								// The ACT! page's file box and the check box it sets, both out of the user's reach.
								wizard.Controls.Find("tb_FileName", true)[0].Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml");
								((CheckBox)wizard.Controls.Find("checkBoxAct", true)[0]).Checked = true;
							}
						});
						Assert.Contains("\n    Smith, John: [Call about the order] [Order confirmed by phone] [Quarterly review]\n", Dump((MetaDatabase)Field(main, "db"), @"Jalrolio\ACT! Data"));
						Assert.Contains("ACT! Data", StartJobTests.Names(StartJobTests.Tree(main).Nodes[0].Nodes));
					});
				});
			}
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
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					string folder = FillFolder("notes.txt");
					StartProgram(delegate(MetaDataExplorerMain main)
					{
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
								foreach (string site in new string[] {"Cnet", "WPPolitics", "Yahoo", "ESPN", "BBC", "WSJMarkets"})
									((CheckBox)wizard.Controls.Find("checkBox" + site, true)[0]).Checked = site == "Cnet" || site == "BBC";
						}, "Continue?");
						WebRequest.DefaultWebProxy = null;
						lock (asked)
							Assert.Equal(new string[] {"http://news.bbc.co.uk/rss/newsonline_world_edition/front_page/rss091.xml", "http://news.com.com/2547-1_3-0-5.xml"}, new SortedSet<string>(asked));
						Assert.Equal("News Sites:\n  BBC News | News Front Page | World Edition: [news.bbc.co.uk]\n  CNET News.com: [news.com.com]\n", Dump((MetaDatabase)Field(main, "db"), @"Jalrolio\News Sites"));
					});
				});
			}
		}

		/// <summary>
		/// A hidden Tools item, its scanner window run from its menu handler: the user fills it in
		/// and starts it (Scan, or Create), and closes it when it is done. Returns its status line.
		/// </summary>
		private static string RunScannerForm(MetaDataExplorerMain main, string menuItem, Action<Form> fill)
		{
			string status = null, failure = null;
			bool started = false;
			Thread user = new Thread(delegate()
			{
				while (status == null && failure == null)
				{
					Thread.Sleep(300);
					Form[] forms = new Form[Application.OpenForms.Count];
					try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); }
					catch (ArgumentException) { continue; }
					foreach (Form form in forms)
						if (form != null && form != main && !(form is GettingStarted) && form.IsHandleCreated && form.Visible)
							form.Invoke(new MethodInvoker(delegate()
							{
								try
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
								}
								catch (Exception e)
								{
									failure = form.Text + ": " + e;
									form.Close();
								}
							}));
				}
			});
			user.Start();
			((MenuItem)Field(main, menuItem)).PerformClick();
			user.Join();
			Assert.True(failure == null, failure);
			return status;
		}

		[Fact]
		public void HiddenScannerFormsFileWhatTheirScannersFind()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					FillOutlook();
					string folder = FillFolder("plan.txt", "Drafts/draft.doc");
					string mail = FillFolder("m1.eml");
					File.WriteAllText(Path.Combine(mail, "m1.eml"), "From: Bob <bob@example.org>\nTo: ann@example.org\nSubject: Invoice\nDate: Wed, 2 Jul 2003 16:30:00 +0000\n\nDue soon.\n");
					Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", mail);
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						MetaDatabase db = (MetaDatabase)Field(main, "db");
						Assert.Equal("Finished: 2 files scanned.", RunScannerForm(main, "menuItemScan", delegate(Form form) { ((Control)Field(form, "textBoxFolder")).Text = folder; }));
						Assert.Equal(Path.GetFileName(folder) + ": [draft.doc] [plan.txt]\n  Drafts: [draft.doc]\n", Dump(db, Path.GetFileName(folder)));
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
						Assert.Contains("\n  Contacts: [Lee, Ann]\n", Dump(db, "Outlook Items"));
						Assert.Equal("Finished: 1 messages scanned.", RunScannerForm(main, "menuItemMapiScanner", delegate(Form form) { }));
						string client = Win32Library.MapiLibrary.GetMapiDefaultClientName();
						Assert.Contains(" Inbox: [Bob]\n    Bob: [Bob]\n", Dump(db, client));
						Assert.Equal(new string[] {"ACT! Data", Path.GetFileName(folder), "Jalrolio", client, "Outlook Items"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes).ToArray());
						// The folders made anew take in the roots of the scans.
						Assert.Equal("50 folders created.", RunScannerForm(main, "menuItemCreateMetaData", delegate(Form form) { }));
						Assert.Equal(new string[] {"Jalrolio"}, StartJobTests.Names(StartJobTests.Tree(main).Nodes));
						Assert.NotNull(db.GetFolderByPath("ROOT", @"Jalrolio\" + client));
						Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", null);
					});
				});
			}
		}

		private static void StartProgram(Action<MetaDataExplorerMain> atMainWindow)
		{
			StartJobTests.StartProgram(atMainWindow);
		}
	}
}
