using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using MetaDataExceptionManagement;
using MetaDataServices;
using RssScannerLibraries;
using Xunit;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// Options, the Help menu, the timers and the hidden commands, run from the
	/// main window of a started program on the SQL Server stand-in.
	/// </summary>
	public class OptionsHelpCommandsTests
	{
		private const BindingFlags Members = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

		// The same in the test's and the program's application domains, which share no objects.
		private static readonly string HelpProgram = Path.Combine(Path.GetTempPath(), "jalrolio-help-" + Process.GetCurrentProcess().Id);
		private static readonly string FeedFile = Path.Combine(Path.GetTempPath(), "jalrolio-feed-" + Process.GetCurrentProcess().Id + ".rss");

		private static T Field<T>(object owner, string name)
		{
			return (T)owner.GetType().GetField(name, Members).GetValue(owner);
		}

		private static void Call(object owner, string method, params object[] args)
		{
			owner.GetType().GetMethod(method, Members).Invoke(owner, args);
		}

		private static Form[] OpenForms()
		{
			while (true)
			{
				Form[] forms = new Form[Application.OpenForms.Count];
				try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); return forms; }
				catch (ArgumentException) { }
			}
		}

		private static Form Find(string typeName)
		{
			foreach (Form form in OpenForms())
				if (form != null && form.Visible && form.GetType().Name == typeName)
					return form;
			return null;
		}

		/// <summary>
		/// Runs a command on the window's thread while the user, on another thread, answers the
		/// dialog of the given type and closes every message box (pressing Yes where there is
		/// one). Gives back the texts of the message boxes.
		/// </summary>
		private static List<string> Run(Action command, string dialog, Action<Form> answer)
		{
			List<string> messages = new List<string>();
			List<Form> seen = new List<Form>();
			bool done = false;
			string failure = null;
			Thread user = new Thread(delegate()
			{
				while (!done)
				{
					Thread.Sleep(200);
					foreach (Form form in OpenForms())
					{
						if (form == null || seen.Contains(form) || !form.IsHandleCreated || !form.Visible)
							continue;
						string type = form.GetType().Name;
						if (type != dialog && type != "MessageBoxForm")
							continue;
						seen.Add(form);
						// Not waited for: the answer may open a message box that this thread closes.
						form.BeginInvoke(new MethodInvoker(delegate()
						{
							try
							{
								if (type == dialog)
									answer(form);
								else
								{
									messages.Add((string)form.GetType().GetField("msgbox_text", Members).GetValue(form));
									foreach (Button button in (Button[])form.GetType().GetField("buttons", Members).GetValue(form))
										if (button != null && button.Text.Replace("&", "") == "Yes")
											button.PerformClick();
									form.Close();
								}
							}
							catch (Exception e)
							{
								failure = e.ToString();
							}
						}));
					}
				}
			});
			user.Start();
			try
			{
				command();
			}
			finally
			{
				done = true;
				while (user.IsAlive)
				{
					Application.DoEvents();
					Thread.Sleep(20);
				}
			}
			Assert.Null(failure);
			return messages;
		}

		private static void Click(MetaDataExplorerMain main, string menuItem)
		{
			Field<MenuItem>(main, menuItem).PerformClick();
		}

		private static TreeNode Select(MetaDataExplorerMain main, string folder)
		{
			TreeView tree = StartJobTests.Tree(main);
			foreach (TreeNode node in tree.Nodes[0].Nodes)
				if (node.Text == folder)
					tree.SelectedNode = node;
			Assert.Equal(folder, tree.SelectedNode.Text);
			return tree.SelectedNode;
		}

		private static bool WaitFor(Func<bool> condition)
		{
			DateTime deadline = DateTime.Now.AddSeconds(20);
			while (!condition() && DateTime.Now < deadline)
			{
				Application.DoEvents();
				Thread.Sleep(100);
			}
			return condition();
		}

		private static List<string> ListNames(MetaDataExplorerMain main)
		{
			List<string> names = new List<string>();
			foreach (ListViewItem item in Field<ListView>(main, "listViewMain").Items)
				names.Add(item.Text);
			return names;
		}

		// Options shows the saved preferences, saves the changes, the toolbar labels
		// follow at once and the right-click menu turns them back on, the online help address is
		// the one opened, Clear All Data refills the tree, and the next start uses the start
		// folder and news interval chosen; the licence prompt setting lets no start pass the
		// licence check.
		[Fact]
		public void OptionsAreSavedAndTakeEffect()
		{
			File.WriteAllText(HelpProgram, "#!/bin/sh\ntouch \"$0.opened\"\n");
			Process.Start("chmod", "+x " + HelpProgram).WaitForExit();
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
					{
						bool textShown = false;
						Run(delegate() { Click(main, "menuItemOptions"); }, "MetaDataOptions", delegate(Form options)
						{
							textShown = Field<CheckBox>(options, "checkBoxToolbarText").Checked;
							Field<CheckBox>(options, "checkBoxToolbarText").Checked = false;
							Field<ComboBox>(options, "comboBoxStartup").SelectedIndex = 3;
							Field<NumericUpDown>(options, "numericUpDownNewsInterval").Value = 45;
							Field<CheckBox>(options, "checkBoxLicensePrompt").Checked = false;
							Field<TextBox>(options, "textBoxHelpUrl").Text = HelpProgram;
							Field<Button>(options, "buttonOK").PerformClick();
						});
						Assert.True(textShown);
						Assert.Equal("", Field<ToolBarButton>(main, "tbCreateNew").Text);
						Assert.Equal("NEVER", MetaDataPref.GetMetaDataPref().GetPref("LICENSE PROMPT"));

						Call(main, "contextMenuToolBar_Popup", null, EventArgs.Empty);
						Assert.Equal("Show Text Labels", Field<MenuItem>(main, "menuItemTBText").Text);
						Click(main, "menuItemTBText");
						Assert.Equal("New Folder", Field<ToolBarButton>(main, "tbCreateNew").Text);
						Assert.True(MetaDataPref.GetMetaDataPref().GetPrefBool("TURN ON TOOLBAR TEXT", false));

						Assert.Empty(Run(delegate() { Click(main, "menuItemHelpOnline"); }, null, null));
						Assert.True(WaitFor(delegate() { return File.Exists(HelpProgram + ".opened"); }));

						List<string> messages = Run(delegate() { Click(main, "menuItemOptions"); }, "MetaDataOptions", delegate(Form options)
						{
							Field<Button>(options, "buttonClearData").PerformClick();
							Field<Button>(options, "buttonOK").PerformClick();
						});
						Assert.Equal(1, messages.Count);
						Assert.Empty(StartJobTests.Tree(main).Nodes);
					});
				});
				sqlServer.Run(delegate(string server)
				{
					StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
					{
						Assert.Equal("Jalrolio", StartJobTests.Tree(main).SelectedNode.FullPath);
						Assert.Equal(45, Field<RssWatcher>(main, "rssWatcher").MinsBetweenChecks);
					});
				});
			}
			File.Delete(HelpProgram);
			File.Delete(HelpProgram + ".opened");
		}

		// The Help menu. The help file is missing here, Online Documentation's shell open
		// fails under Mono, About and Register show the refused licence, and Getting Started opens
		// the news feed wizard on the selected folder, which subscribes to a feed into it.
		[Fact]
		public void HelpMenuWindowsWork()
		{
			File.WriteAllText(FeedFile, "<rss version=\"2.0\"><channel><title>Garden News</title><link>http://news.test/</link>" +
				"<item><title>Roses</title><link>http://news.test/roses</link><description>Roses in spring.</description></item></channel></rss>");
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
					{
						List<string> messages = Run(delegate() { Click(main, "menuItemOpenHelp"); }, null, null);
						Assert.StartsWith("Error opening help file: ", Assert.Single(messages));
						messages = Run(delegate() { Click(main, "menuItemHelpOnline"); }, null, null);
						Assert.StartsWith("Error opening online help", Assert.Single(messages));

						Click(main, "menuItemAbout");
						Form about = Find("AboutScreen");
						Assert.Equal("Version 1.0", Field<Label>(about, "labelVersion").Text);
						Assert.Equal("Unregistered copy", Field<Label>(about, "labelLicense").Text);
						about.Close();

						Click(main, "menuItemRegister");
						Form register = Find("MetaDataRegister");
						Field<TextBox>(register, "textBoxKey").Text = "JAL0-1234-5678-9ABC";
						messages = Run(delegate() { Field<Button>(register, "buttonRegister").PerformClick(); }, null, null);
						Assert.Equal(new string[] {"The registration key was not accepted."}, messages);
						register.Close();

						TreeNode workspace = Select(main, "Workspace");
						Click(main, "menuItemGettingStarted");
						Form gettingStarted = Find("GettingStarted");
						string feedName = null;
						Assert.Empty(Run(delegate() { Field<Button>(gettingStarted, "buttonRSSWizard").PerformClick(); }, "RSSWizard", delegate(Form wizard)
						{
							Field<TextBox>(wizard, "textBoxUrl").Text = new Uri(FeedFile).AbsoluteUri;
							Field<Button>(wizard, "buttonNext").PerformClick();
							feedName = Field<TextBox>(wizard, "textBoxName").Text;
							Field<Button>(wizard, "buttonFinish").PerformClick();
						}));
						gettingStarted.Close();
						Assert.Equal("Garden News", feedName);
						Assert.NotNull(Field<MetaDatabase>(main, "db").GetSubFolderByName(Field<string>(workspace, "uniqueId"), "Garden News"));
					});
				});
			}
			File.Delete(FeedFile);
		}

		// The refresh timer shows what was filed into the shown folder once its index is
		// marked for refresh; the listener check runs with no service manager and logs no error.
		[Fact]
		public void TimersRefreshTheListAndCheckTheListeners()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
					{
						TreeNode workspace = Select(main, "Workspace");
						string indexId = Field<string>(workspace, "indexId");
						MetaDataManager manager = new MetaDataManager(Field<MetaDatabase>(main, "db"), MetaDataRuleServer.GetRuleServer(), 0);
						manager.AttachItemToIndex(indexId, manager.CreateItem("/tmp/report.txt", "report.txt", 10, new DateTime(2020, 3, 10), "Text Document"));
						Assert.DoesNotContain("report.txt", ListNames(main));
						MetaDataPref.GetMetaDataPref().AddRefreshIndex(indexId);
						Assert.True(WaitFor(delegate() { return ListNames(main).Contains("report.txt"); }));

						long logged = File.Exists(ExceptionHandler.LogFile) ? new FileInfo(ExceptionHandler.LogFile).Length : 0;
						MetaDataPref.GetMetaDataPref().SetPref("OUTLOOK LISTENER STATUS", "ERROR");
						Call(main, "checkListenersTimer_Elapsed", null, null);
						Assert.Equal(logged, File.Exists(ExceptionHandler.LogFile) ? new FileInfo(ExceptionHandler.LogFile).Length : 0);
					});
				});
			}
		}

		// The hidden maintenance commands, each through its handler: Manage Services, the
		// index commands, Clear Rules, the date filter, editing a search folder and Clear Data.
		[Fact]
		public void HiddenCommandsRunThroughTheirHandlers()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
					{
						Click(main, "menuItemServices");
						Form services = Find("JalrolioServices");
						foreach (ListViewItem service in Field<ListView>(services, "listViewServices").Items)
							Assert.StartsWith("Not available", service.SubItems[1].Text);
						Assert.Equal(3, Field<ListView>(services, "listViewServices").Items.Count);
						services.Close();

						Assert.Empty(Run(delegate() { Click(main, "menuItemDropIndexes"); Click(main, "menuItemReIndex"); Click(main, "menuItemClearRules"); }, null, null));
						Assert.Equal(new string[] {"No duplicate indexes found."}, Run(delegate() { Click(main, "menuItemCleanUpIndexes"); }, null, null));

						TreeNode workspace = Select(main, "Workspace");
						MetaDataManager manager = new MetaDataManager(Field<MetaDatabase>(main, "db"), MetaDataRuleServer.GetRuleServer(), 0);
						manager.AttachItemToIndex(Field<string>(workspace, "indexId"), manager.CreateItem("/tmp/report.txt", "report.txt", 10, new DateTime(2020, 3, 10), "Text Document"));
						Click(main, "menuItemRefresh");
						Assert.Contains("report.txt", ListNames(main));
						ComboBox dates = new ComboBox();
						dates.Text = "Custom";
						Run(delegate() { Call(main, "comboBoxDate_SelectedIndexChanged", dates, EventArgs.Empty); }, "DateFilter", delegate(Form filter)
						{
							Field<DateTimePicker>(filter, "dateTimePickerStart").Value = new DateTime(2021, 1, 1);
							Field<DateTimePicker>(filter, "dateTimePickerEnd").Value = new DateTime(2021, 12, 31);
							Field<Button>(filter, "buttonOK").PerformClick();
						});
						Assert.DoesNotContain("report.txt", ListNames(main));
						// This week starts at its Sunday's midnight, this month at its first day's.
						DateTime week = DateTime.Today.AddDays(-(int)DateTime.Today.DayOfWeek), month = DateTime.Today.AddDays(1 - DateTime.Today.Day);
						manager.AttachItemToIndex(Field<string>(workspace, "indexId"), manager.CreateItem("/tmp/sunday.txt", "sunday.txt", 10, week.AddMinutes(1), "Text Document"));
						manager.AttachItemToIndex(Field<string>(workspace, "indexId"), manager.CreateItem("/tmp/lastmonth.txt", "lastmonth.txt", 10, month.AddMinutes(-1), "Text Document"));
						Click(main, "menuItemRefresh");
						dates.Text = "This Week";
						Call(main, "comboBoxDate_SelectedIndexChanged", dates, EventArgs.Empty);
						Assert.Contains("sunday.txt", ListNames(main));
						dates.Text = "This Month";
						Call(main, "comboBoxDate_SelectedIndexChanged", dates, EventArgs.Empty);
						Assert.DoesNotContain("lastmonth.txt", ListNames(main));

						ToolBar toolBar = Field<ToolBar>(main, "tbTreeView");
						Assert.Empty(Run(delegate() { Call(main, "tbTreeView_ButtonClick", toolBar, new ToolBarButtonClickEventArgs(Field<ToolBarButton>(main, "tbMetaDataSearch"))); }, "MetaDataSearchFolderForm", delegate(Form edit)
						{
							Field<TextBox>(edit, "textBoxName").Text = "Reports";
							Field<Button>(edit, "buttonOK").PerformClick();
						}));
						Assert.Contains("Reports", StartJobTests.Names(workspace.Nodes));

						Assert.Empty(Run(delegate() { Click(main, "menuItemClearData"); }, null, null));
						Assert.Empty(StartJobTests.Tree(main).Nodes);
					});
				});
			}
		}

		// Go to Contact and Show Contacts: a mail from a contact, scanned by the hidden
		// Outlook scanner, leads from the list to the contact's folder under Contacts: at once where
		// it has one contact, through SelectContact where the user asks to choose, which offers
		// the mail's own people only. A mail whose sender has no folder there gets a warning.
		[Fact]
		public void GoToContactAndShowContactsOpenTheSendersFolder()
		{
			string registry = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), outlookStore = Environment.GetEnvironmentVariable("OUTLOOK_STORE");
			Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "registry-" + Guid.NewGuid().ToString("N")));
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			try
			{
				using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
				{
					sqlServer.Run(delegate(string server)
					{
						typeof(Microsoft.Office.Interop.Outlook.ApplicationClass).Assembly.EntryPoint.Invoke(null, null);
						StartJobTests.StartProgram(GoToContact);
					});
				}
			}
			finally
			{
				Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
				Environment.SetEnvironmentVariable("OUTLOOK_STORE", outlookStore);
			}
		}

		private static void GoToContact(MetaDataExplorerMain main)
		{
			// The user files the contact under Contacts, then she writes.
			Assert.Empty(Run(delegate() { Click(main, "menuItemNewMetaFolder"); }, "CreateGroup", delegate(Form create)
			{
				Field<ComboBox>(create, "comboBoxType").SelectedIndex = 1;
				Field<TextBox>(create, "textBoxName").Text = "Lee, Ann";
				Field<Button>(create, "buttonOK").PerformClick();
			}));
			Microsoft.Office.Interop.Outlook.ApplicationClass outlook = new Microsoft.Office.Interop.Outlook.ApplicationClass();
			Microsoft.Office.Interop.Outlook.ContactItemClass contact = (Microsoft.Office.Interop.Outlook.ContactItemClass)outlook.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olContactItem);
			contact.FirstName = "Ann";
			contact.LastName = "Lee";
			contact.FullName = "Ann Lee";
			contact.Email1Address = "ann@example.org";
			contact.Save();
			AddContentTests.MailFromAnn(outlook);
			AddContentTests.MailFrom(outlook, "Zed Nobody", "zed@acme.example");
			Assert.Empty(Run(delegate() { Click(main, "menuItemOutlookScanner"); }, "OutlookScannerForm", delegate(Form scanner)
			{
				foreach (TreeNode outlookStore in Field<TreeView>(scanner, "treeViewFolders").Nodes)
				{
					outlookStore.Expand();
					foreach (TreeNode folder in outlookStore.Nodes)
						folder.Checked = folder.Text == "Contacts" || folder.Text == "Inbox";
				}
				Field<Button>(scanner, "buttonScan").PerformClick();
				Field<Thread>(scanner, "scanThread").Join();
				scanner.Close();
			}));

			TreeView tree = StartJobTests.Tree(main);
			ListView list = Field<ListView>(main, "listViewMain");
			// The scanner refilled the tree: the user opens Jalrolio again and finds the mail in
			// the calendar's Today (the Outlook folders themselves list in the Outlook view).
			tree.Nodes[0].Expand();
			Action<string> focusMail = delegate(string sender)
			{
				foreach (TreeNode folder in tree.Nodes[0].Nodes)
					if (folder.Text == "Calendar")
					{
						folder.Expand();
						foreach (TreeNode day in folder.Nodes)
							if (day.Text == "Today")
								tree.SelectedNode = day;
					}
				Assert.Equal("Today", tree.SelectedNode.Text);
				list.Items[ListNames(main).IndexOf(sender)].Focused = true;
			};
			focusMail("Ann Lee");
			Assert.Empty(Run(delegate() { Click(main, "menuItem5"); }, null, null));
			Assert.Equal(@"Jalrolio\Contacts\Lee, Ann", tree.SelectedNode.FullPath);

			focusMail("Ann Lee");
			List<string> contacts = new List<string>();
			Assert.Empty(Run(delegate() { Click(main, "menuItemShowContact"); }, "SelectContact", delegate(Form select)
			{
				foreach (object name in Field<ListBox>(select, "listBoxContacts").Items)
					contacts.Add((string)name);
				Field<Button>(select, "buttonOK").PerformClick();
			}));
			Assert.Equal(new string[] {"Lee, Ann"}, contacts.ToArray());
			Assert.Equal(@"Jalrolio\Contacts\Lee, Ann", tree.SelectedNode.FullPath);

			// Zed Nobody has no contact folder: Go to Contact warns and stays.
			focusMail("Zed Nobody");
			Assert.Equal(new string[] {"Unable to find a contact."}, Run(delegate() { Click(main, "menuItem5"); }, null, null).ToArray());
			Assert.Equal(@"Jalrolio\Calendar\Today", tree.SelectedNode.FullPath);
		}

		// Web Service: the setup keeps the address of the news service (the stand-in on
		// this machine), and the hidden Web Service button asks it for the selected folder's name
		// and shows the news found in WebServiceResultsForm.
		[Fact]
		public void WebServiceShowsTheNewsForTheSelectedFolder()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					string folder = Path.Combine(Path.GetTempPath(), "NewsService" + Guid.NewGuid().ToString("N"));
					Directory.CreateDirectory(folder);
					File.WriteAllText(Path.Combine(folder, "office.rss"), "<rss version=\"2.0\"><channel><title>Office Daily</title>" +
						"<item><title>A tidy workspace</title><link>http://news.test/desk</link><description>Keep the Workspace clear.</description></item>" +
						"<item><title>Garden tips</title><link>http://news.test/garden</link><description>Roses in spring.</description></item></channel></rss>");
					TcpListener free = new TcpListener(IPAddress.Loopback, 0);
					free.Start();
					int port = ((IPEndPoint)free.LocalEndpoint).Port;
					free.Stop();
					ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NewsService.exe") + "\" \"" + folder + "\" " + port);
					start.UseShellExecute = false;
					start.RedirectStandardOutput = true;
					Process newsService = Process.Start(start);
					newsService.StandardOutput.ReadLine();
					try
					{
						StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
						{
							Click(main, "menuItemWebService");
							Form setup = Find("WebServiceSetup");
							Field<TextBox>(setup, "textBoxUrl").Text = "http://127.0.0.1:" + port + "/WSCustNews.asmx";
							Field<Button>(setup, "buttonOK").PerformClick();

							Select(main, "Workspace");
							// Under Mono the SOAP client's first use replaces the settings of an
							// application domain that has its own settings file (as the tests run
							// the program) with the web settings; the program's own domain keeps
							// them. They are put back for the rest of the run.
							FieldInfo settings = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic);
							object programSettings = settings.GetValue(null);
							Call(main, "tbTreeView_ButtonClick", Field<ToolBar>(main, "tbTreeView"), new ToolBarButtonClickEventArgs(Field<ToolBarButton>(main, "tbWebService")));
							settings.SetValue(null, programSettings);

							Form results = Find("WebServiceResultsForm");
							Assert.Equal("News for Workspace", results.Text);
							DataTable items = ((DataSet)Field<DataGrid>(results, "dataGridResults").DataSource).Tables["Item"];
							Assert.Equal("A tidy workspace", Assert.Single(items.Select())["Title"]);
							results.Close();
						});
					}
					finally
					{
						newsService.Kill();
						Directory.Delete(folder, true);
					}
				});
			}
		}
	}
}
