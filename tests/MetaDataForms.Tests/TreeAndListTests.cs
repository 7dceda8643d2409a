using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using MetaDataServices;
using Xunit;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// Run from the main window: the folder tree and the item list.
	/// </summary>
	public class TreeAndListTests
	{
		const BindingFlags Any = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

		internal static object Field(object o, string name)
		{
			return o.GetType().GetField(name, Any).GetValue(o);
		}

		internal static object Call(object o, string name, params object[] args)
		{
			return o.GetType().GetMethod(name, Any).Invoke(o, args);
		}

		internal static void Click(Form main, string menuItem)
		{
			((MenuItem)Field(main, menuItem)).PerformClick();
			Application.DoEvents();
		}

		internal static void Toolbar(Form main, string button)
		{
			Call(main, "tbTreeView_ButtonClick", Field(main, "tbTreeView"), new ToolBarButtonClickEventArgs((ToolBarButton)Field(main, button)));
		}

		internal static string Selected(Form main)
		{
			return StartJobTests.Tree(main).SelectedNode.FullPath;
		}

		internal static TreeNode Node(Form main, string path)
		{
			TreeNodeCollection nodes = StartJobTests.Tree(main).Nodes;
			TreeNode found = null;
			foreach (string part in path.Split('\\'))
			{
				found = null;
				foreach (TreeNode node in nodes)
					if (node.Text == part)
						found = node;
				Assert.True(found != null, path + ": no " + part);
				found.Expand();
				nodes = found.Nodes;
			}
			return found;
		}

		internal static void Select(Form main, string path)
		{
			StartJobTests.Tree(main).SelectedNode = Node(main, path);
			Application.DoEvents();
		}

		internal static ListView List(Form main)
		{
			return (ListView)main.Controls.Find("listViewMain", true)[0];
		}

		internal static List<string> Items(Form main)
		{
			List<string> names = new List<string>();
			foreach (ListViewItem item in List(main).Items)
				names.Add(item.Text);
			names.Sort();
			return names;
		}

		/// <summary>
		/// Puts a folder of three files (one in a sub-folder) in through the program's file
		/// scanner, as the File Scanner window does, and refreshes the tree; returns the folder.
		/// </summary>
		internal static string ScanFolder(Form main)
		{
			string dir = Path.Combine(Path.GetTempPath(), "scan" + Guid.NewGuid().ToString("N").Substring(0, 8));
			Directory.CreateDirectory(Path.Combine(dir, "Letters"));
			File.WriteAllText(Path.Combine(dir, "budget.txt"), "numbers");
			File.WriteAllText(Path.Combine(dir, "notes.doc"), "words");
			File.WriteAllText(Path.Combine(dir, "Letters", "dear.txt"), "hello");
			MetaDatabase db = (MetaDatabase)Field(main, "db");
			new MetaFileScanner(new MetaDataManager(db, (MetaDataRuleServer)Field(main, "ruleServer")), dir,
				new MetaUtilityLibrary.CommonFileExtensions().GetAllKnownExtensions(), null, true).Scan();
			Click(main, "menuItemRefreshAll");
			return Path.GetFileName(dir);
		}

		/// <summary>Runs a command that opens a dialog of the given type, which answer fills in and closes.</summary>
		/// <summary>A hidden scanner form from its menu item: set up, Scan, wait until it has finished, Close; its status.</summary>
		internal static string ScanWith(MetaDataExplorerMain main, string form, string menuItem, Action<Form> setUp)
		{
			string status = null;
			Answering(form, delegate(Form scanner)
			{
				setUp(scanner);
				Button scan = (Button)Field(scanner, "buttonScan");
				scan.PerformClick();
				DateTime deadline = DateTime.Now.AddMinutes(1);
				while (!scan.Enabled && DateTime.Now < deadline)
					Application.DoEvents();
				status = ((Label)Field(scanner, "labelStatus")).Text;
				scanner.Close();
			}, delegate() { Click(main, menuItem); });
			return status;
		}

		internal static void Answering(string dialog, Action<Form> answer, MethodInvoker command)
		{
			bool answered = false;
			Timer timer = new Timer();
			timer.Interval = 200;
			timer.Tick += delegate(object sender, EventArgs e)
			{
				foreach (Form form in Application.OpenForms)
					if (form.Visible && form.GetType().Name == dialog && !answered)
					{
						answered = true;
						answer(form);
						return;
					}
			};
			timer.Start();
			command();
			timer.Dispose();
			Assert.True(answered, dialog + " not shown");
		}

		internal static void Fill(Form dialog, string name, string button)
		{
			dialog.Controls.Find("textBoxName", true)[0].Text = name;
			((Button)dialog.Controls.Find(button, true)[0]).PerformClick();
		}

		/// <summary>Runs a job (a static method: it crosses into the program's AppDomain) on a fresh SQL Server stand-in.</summary>
		internal static void Run(Action<string> job)
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
				sqlServer.Run(job);
		}

		[Fact]
		public void NavigateStartNodeBackForwardHomeAndGoTo()
		{
			Run(NavigateStartNodeBackForwardHomeAndGoToJob);
		}

		static void NavigateStartNodeBackForwardHomeAndGoToJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				// the default start folder is the calendar's Today
				Assert.Equal(@"Jalrolio\Calendar\Today", Selected(main));
				Select(main, @"Jalrolio\Projects");
				Select(main, @"Jalrolio\Groupings\Family");
				Toolbar(main, "tbBack");
				Assert.Equal(@"Jalrolio\Projects", Selected(main));
				Toolbar(main, "tbForward");
				Assert.Equal(@"Jalrolio\Groupings\Family", Selected(main));
				Call(Field(main, "treeViewHandler"), "SetHome");
				Click(main, "menuItemContextGoToContacts");
				Assert.Equal(@"Jalrolio\Contacts", Selected(main));
				Toolbar(main, "tbHome");
				Assert.Equal(@"Jalrolio\Groupings\Family", Selected(main));
				Click(main, "menuItemContextGoToToday");
				Assert.Equal(@"Jalrolio\Calendar\Today", Selected(main));
			});
		}

		[Fact]
		public void BrowseCalendarShortcutsAndDiskFolders()
		{
			Run(BrowseCalendarShortcutsAndDiskFoldersJob);
		}

		static void BrowseCalendarShortcutsAndDiskFoldersJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				string folder = ScanFolder(main);
				Select(main, @"Jalrolio\Calendar\Today");
				Assert.Equal(new string[] {"budget.txt", "dear.txt", "notes.doc"}, Items(main));
				Select(main, @"Jalrolio\Calendar\Last Month");
				Assert.Empty(Items(main));
				Select(main, folder + @"\Letters");
				Assert.Equal(new string[] {"dear.txt"}, Items(main));
				Select(main, folder);
				Assert.Equal(new string[] {"budget.txt", "Letters", "notes.doc"}, Items(main));
				// moving back and forth, and View → Refresh, list the folder's own rows only
				Select(main, folder + @"\Letters");
				Assert.Equal(new string[] {"dear.txt"}, Items(main));
				Select(main, folder);
				Click(main, "menuItemRefresh");
				Assert.Equal(new string[] {"budget.txt", "Letters", "notes.doc"}, Items(main));
				Click(main, "menuItemShowAll");
				Assert.Equal(new string[] {"budget.txt", "dear.txt", "notes.doc"}, Items(main));
				Call(main, "listViewMain_ColumnClick", List(main), new ColumnClickEventArgs(0));
				List<string> first = Order(main);
				Call(main, "listViewMain_ColumnClick", List(main), new ColumnClickEventArgs(0));
				first.Reverse();
				Assert.Equal(first, Order(main));
				Click(main, "menuItemLarge");
				Assert.Equal(View.LargeIcon, List(main).View);
				Click(main, "menuItemDetails");
				Assert.Equal(View.Details, List(main).View);
			});
		}

		[Fact]
		public void TypesFileGroupsListTheScannedFilesOfTheirExtensions()
		{
			AddContentTests.Run(TypesFileGroupsListTheScannedFilesOfTheirExtensionsJob);
		}

		static void TypesFileGroupsListTheScannedFilesOfTheirExtensionsJob(string server)
		{
			string folder = AddContentTests.FillFolder("Reports/plan.txt", "Reports/notes.txt", "Reports/letter.doc", "Reports/budget.xls", "Media/beach.jpg", "Media/song.mp3", "Media/photos.zip");
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				AddContentTests.AddContent(main, delegate(Form wizard, string page)
				{
					if (page == "tabPageDisk")
						AddContentTests.TickFolder(wizard, folder);
				});
				// the scan ends on a list of all its files: a scanned folder shows its own only
				Select(main, @"Jalrolio\Scanned Content\" + Path.GetFileName(folder) + @"\Reports");
				Assert.Equal(new string[] {"budget.xls", "letter.doc", "notes.txt", "plan.txt"}, Items(main));
				Select(main, @"Jalrolio\Types\Document Files");
				Assert.Equal(new string[] {"letter.doc", "notes.txt", "plan.txt"}, Items(main));
				Select(main, @"Jalrolio\Types\Image Files");
				Assert.Equal(new string[] {"beach.jpg"}, Items(main));
				Select(main, @"Jalrolio\Types\Audio Files");
				Assert.Equal(new string[] {"song.mp3"}, Items(main));
				Select(main, @"Jalrolio\Types\Zip Files");
				Assert.Equal(new string[] {"photos.zip"}, Items(main));
				Select(main, @"Jalrolio\Types\Microsoft Office Files");
				Assert.Equal(new string[] {"budget.xls", "letter.doc"}, Items(main));
			});
		}

		[Fact]
		public void FilterByTypeAndFindTextThenClear()
		{
			Run(FilterByTypeAndFindTextThenClearJob);
		}

		static void FilterByTypeAndFindTextThenClearJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				string folder = ScanFolder(main);
				Select(main, @"Jalrolio\Calendar\Today");
				ComboBox types = (ComboBox)Field(main, "comboBoxTypes");
				Assert.Equal(new object[] {"All Types", "All Office Documents", ".DOC File", ".TXT File"}, new ArrayList(types.Items).ToArray());
				types.SelectedItem = ".DOC File";
				Application.DoEvents();
				Assert.Equal(new string[] {"notes.doc"}, Items(main));
				Call(main, "buttonClear_Click", null, EventArgs.Empty);
				Assert.Equal(3, Items(main).Count);
				((TextBox)Field(main, "textBoxFilter")).Text = "DEA";
				Assert.Equal(new string[] {"dear.txt"}, Items(main));
				Call(main, "buttonClear_Click", null, EventArgs.Empty);
				Assert.Equal(new string[] {"budget.txt", "dear.txt", "notes.doc"}, Items(main));
				// text that hides every row, then other text: the hidden rows are looked at again,
				// in a metadata folder and in a disk folder
				foreach (string path in new string[] {@"Jalrolio\Calendar\Today", folder})
				{
					Select(main, path);
					((TextBox)Field(main, "textBoxFilter")).Text = "ZZZ";
					Assert.Empty(Items(main));
					((TextBox)Field(main, "textBoxFilter")).Text = "NOTES";
					Assert.Equal(new string[] {"notes.doc"}, Items(main));
					Call(main, "buttonClear_Click", null, EventArgs.Empty);
				}
			});
		}

		[Fact]
		public void OpenFileThroughTheShellAndFolderRow()
		{
			Run(OpenFileThroughTheShellAndFolderRowJob);
		}

		static void OpenFileThroughTheShellAndFolderRowJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				string folder = ScanFolder(main);
				Select(main, @"Jalrolio\Calendar\Today");
				ListView list = List(main);
				foreach (ListViewItem item in list.Items)
					item.Selected = item.Text == "budget.txt";
				// Mono's shell open of a document fails: the program's own path hands the file on and reports it
				Exception opened = Assert.Throws<TargetInvocationException>(delegate() { Call(Field(main, "listViewHandler"), "DoubleClick", list, EventArgs.Empty); }).InnerException;
				Assert.Equal("Error opening file " + Path.Combine(Path.Combine(Path.GetTempPath(), folder), "budget.txt"), opened.Message);
				Select(main, "Jalrolio");
				foreach (ListViewItem item in list.Items)
					item.Selected = item.Text == "Projects";
				Call(main, "listViewMain_DoubleClick", list, EventArgs.Empty);
				Assert.Equal(@"Jalrolio\Projects", Selected(main));
			});
		}

		[Fact]
		public void CreateFoldersFromFileNewToolbarAndTreeAddNew()
		{
			Run(CreateFoldersFromFileNewToolbarAndTreeAddNewJob);
		}

		static void CreateFoldersFromFileNewToolbarAndTreeAddNewJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Hobbies", "buttonOK"); }, delegate() { Click(main, "menuItemNewMetaFolder"); });
				Assert.Contains("Hobbies", StartJobTests.Names(Node(main, @"Jalrolio\Groupings").Nodes));
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Chess", "buttonOK"); }, delegate() { Toolbar(main, "tbCreateNew"); });
				Assert.Contains("Chess", StartJobTests.Names(Node(main, @"Jalrolio\Groupings").Nodes));
				// the tree's context menu on Companies, then on Projects
				TreeNode companies = Node(main, @"Jalrolio\Companies");
				Call(main, "treeViewMain_MouseDown", StartJobTests.Tree(main), new MouseEventArgs(MouseButtons.Right, 1, companies.Bounds.X + 2, companies.Bounds.Y + 2, 0));
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Acme", "buttonOK"); }, delegate() { Click(main, "menuItemContextTVAddNew"); });
				Assert.Contains("Acme", StartJobTests.Names(Node(main, @"Jalrolio\Companies").Nodes));
				// Groupings and Projects open the folder wizard; what it made shows at once, in the tree and the list
				TreeNode groupings = Node(main, @"Jalrolio\Groupings");
				Call(main, "treeViewMain_MouseDown", StartJobTests.Tree(main), new MouseEventArgs(MouseButtons.Right, 1, groupings.Bounds.X + 2, groupings.Bounds.Y + 2, 0));
				Answering("FolderWizard", delegate(Form dialog) { Fill(dialog, "Book Club", "buttonFinish"); }, delegate() { Click(main, "menuItemContextTVAddNew"); });
				Assert.Equal(@"Jalrolio\Groupings", Selected(main));
				Assert.Contains("Book Club", Items(main));
				Assert.Contains("Book Club", StartJobTests.Names(Node(main, @"Jalrolio\Groupings").Nodes));
				TreeNode projects = Node(main, @"Jalrolio\Projects");
				Call(main, "treeViewMain_MouseDown", StartJobTests.Tree(main), new MouseEventArgs(MouseButtons.Right, 1, projects.Bounds.X + 2, projects.Bounds.Y + 2, 0));
				Answering("FolderWizard", delegate(Form dialog)
				{
					((RadioButton)dialog.Controls.Find("radioButtonProject", true)[0]).Checked = true;
					Fill(dialog, "Launch", "buttonFinish");
				}, delegate() { Click(main, "menuItemContextTVAddNew"); });
				Assert.Equal(@"Jalrolio\Projects", Selected(main));
				Assert.Contains("Launch", Items(main));
				Assert.Contains("Launch", StartJobTests.Names(Node(main, @"Jalrolio\Projects").Nodes));
				// a search folder made on the project shows under it and lists what carries the project
				Select(main, @"Jalrolio\Projects\Launch");
				MetaDataManager manager = new MetaDataManager((MetaDatabase)Field(main, "db"), (MetaDataRuleServer)Field(main, "ruleServer"), 0);
				manager.AttachItemToIndex((string)Field(Node(main, @"Jalrolio\Projects\Launch"), "indexId"), manager.CreateItem("/tmp/plan.txt", "plan.txt", 10, DateTime.Now, "Text Document"));
				Answering("MetaDataSearchFolderForm", delegate(Form dialog)
				{
					((TextBox)Field(dialog, "textBoxName")).Text = "Launch news";
					((Button)Field(dialog, "buttonOK")).PerformClick();
				}, delegate() { Toolbar(main, "tbMetaDataSearch"); });
				Assert.Contains("Launch news", StartJobTests.Names(Node(main, @"Jalrolio\Projects\Launch").Nodes));
				Select(main, @"Jalrolio\Projects\Launch\Launch news");
				Assert.Equal(new string[] {"plan.txt"}, Items(main));
			});
		}

		[Fact]
		public void OrganizeSelectAllCopyPasteDeleteWorkspaceAndRename()
		{
			Run(OrganizeSelectAllCopyPasteDeleteWorkspaceAndRenameJob);
		}

		internal static void Yes(Form box)
		{
			foreach (Control button in box.Controls)
				if (button is Button && button.Text.Replace("&", "") == "Yes")
					((Button)button).PerformClick();
		}

		internal static void Pick(ListView list, string name)
		{
			list.Focus();
			foreach (ListViewItem item in list.Items)
				item.Selected = item.Text == name;
		}

		static void OrganizeSelectAllCopyPasteDeleteWorkspaceAndRenameJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				ScanFolder(main);
				ListView list = List(main);
				Select(main, @"Jalrolio\Calendar\Today");
				list.Focus();
				Click(main, "menuItemSelectAll");
				Assert.Equal(3, list.SelectedItems.Count);
				Pick(list, "budget.txt");
				Click(main, "menuItemCopy");
				Select(main, @"Jalrolio\Groupings\Family");
				list.Focus();
				Click(main, "menuItemPaste");
				Assert.Equal(new string[] {"budget.txt"}, Items(main));
				Pick(list, "budget.txt");
				Answering("MessageBoxForm", Yes, delegate() { Click(main, "menuItemDelete"); });
				Assert.Empty(Items(main));
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(list, "notes.doc");
				Toolbar(main, "tbWorkspace");
				Assert.Equal(@"Jalrolio\Workspace", Selected(main));
				Assert.Equal(new string[] {"notes.doc"}, Items(main));
				Click(main, "menuItemContextGoToToday");
				Click(main, "menuItemContextGoToFav");
				Assert.Equal(@"Jalrolio\Workspace", Selected(main));
				Call(main, "treeViewMain_AfterLabelEdit", StartJobTests.Tree(main), new NodeLabelEditEventArgs(Node(main, @"Jalrolio\Groupings\Family"), "Kin"));
				Click(main, "menuItemRefreshAll");
				Assert.Contains("Kin", StartJobTests.Names(Node(main, @"Jalrolio\Groupings").Nodes));
			});
		}

		[Fact]
		public void DragListItemsOntoAFolder()
		{
			Run(DragListItemsOntoAFolderJob);
		}

		/// <summary>Drops data on a tree folder as the tree's drop event hands it on.</summary>
		internal static void Drop(Form main, TreeNode target, DataObject data)
		{
			TreeView tree = StartJobTests.Tree(main);
			System.Drawing.Point at = tree.PointToScreen(target.Bounds.Location);
			Call(main, "treeViewMain_DragDrop", tree, new DragEventArgs(data, 0, at.X + 2, at.Y + 2, DragDropEffects.All, DragDropEffects.Copy));
			Application.DoEvents();
		}

		static void DragListItemsOntoAFolderJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				ScanFolder(main);
				ListView list = List(main);
				// the target is in sight before the drag starts
				TreeNode family = Node(main, @"Jalrolio\Groupings\Family");
				Select(main, @"Jalrolio\Projects");
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(list, "dear.txt");
				ListViewSelectedClipboardCollection dragged = new ListViewSelectedClipboardCollection();
				dragged.ListViewItems = list.SelectedItems;
				dragged.CurrentTreeNode = (ExplorerNode)StartJobTests.Tree(main).SelectedNode;
				DataObject data = new DataObject();
				data.SetData(typeof(ListViewSelectedClipboardCollection), dragged);
				Drop(main, family, data);
				Assert.Equal(@"Jalrolio\Groupings\Family", Selected(main));
				Assert.Equal(new string[] {"dear.txt"}, Items(main));
			});
		}

		static List<string> Order(Form main)
		{
			List<string> names = new List<string>();
			foreach (ListViewItem item in List(main).Items)
				names.Add(item.Text);
			return names;
		}

		[Fact]
		public void BrowseScannedOutlookFolders()
		{
			AddContentTests.Run(BrowseScannedOutlookFoldersJob);
		}

		static void BrowseScannedOutlookFoldersJob(string server)
		{
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			typeof(Microsoft.Office.Interop.Outlook.ApplicationClass).Assembly.EntryPoint.Invoke(null, null);
			Microsoft.Office.Interop.Outlook.ContactItemClass contact = (Microsoft.Office.Interop.Outlook.ContactItemClass)new Microsoft.Office.Interop.Outlook.ApplicationClass().CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olContactItem);
			contact.FullName = "Ann Lee";
			contact.Save();
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				AddContentTests.AddContent(main, delegate(Form wizard, string page)
				{
					if (page == "tabPageOutlook")
						foreach (TreeNode store in ((TreeView)wizard.Controls.Find("tvcOutlook", true)[0]).Nodes)
							store.Expand();
				});
				Select(main, @"Jalrolio\Outlook Items\Contacts");
				Assert.Equal(new string[] {"Lee, Ann"}, Items(main));
				// the scan's calendar folder opens in the Outlook view, in Details
				Click(main, "menuItemLarge");
				Select(main, @"Jalrolio\Outlook Items\Outlook Calendar");
				Assert.Equal(View.Details, List(main).View);
				Assert.Equal(new string[] {"Lee, Ann"}, Items(main));
				// Unassigned: a "Contacts" folder leaves out the contacts that an Outlook contacts folder
				// holds, Jalrolio's too, where the scan's contact has a folder of her own
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Bob Stone", "buttonOK"); }, delegate() { Context(main, @"Jalrolio\Contacts", "menuItemContextTVAddNew"); });
				Click(main, "menuItemUnassigned");
				Click(main, "menuItemRefreshAll");
				Assert.Empty(Folders(main, @"Jalrolio\Outlook Items\Contacts"));
				Assert.Equal(new string[] {"Bob Stone"}, Folders(main, @"Jalrolio\Contacts").ToArray());
				Click(main, "menuItemUnassigned");
				Click(main, "menuItemRefreshAll");
				Assert.Equal(new string[] {"Lee, Ann"}, Folders(main, @"Jalrolio\Outlook Items\Contacts").ToArray());
				Assert.Equal(new string[] {"Bob Stone", "Lee, Ann"}, Folders(main, @"Jalrolio\Contacts").ToArray());
			});
		}

		[Fact]
		public void BrowseScannedMapiMessages()
		{
			Run(BrowseScannedMapiMessagesJob);
		}

		static void BrowseScannedMapiMessagesJob(string server)
		{
			string mail = Path.Combine(Path.GetTempPath(), "mapi-mail-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(mail);
			File.WriteAllText(Path.Combine(mail, "m1.eml"), "From: Ann Lee <ann@example.org>\nTo: me@example.org\nSubject: Budget review\nDate: Mon, 7 Dec 2026 10:00:00 +0000\n\nNumbers.\n");
			Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", mail);
			try
			{
				string status = null;
				StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
				{
					// the hidden MAPI Scanner
					status = ScanWith(main, "MapiScannerForm", "menuItemMapiScanner", delegate(Form scanner) { });
					Assert.Equal("Finished: 1 messages scanned.", status);
					// the scan files under the mail client's name, a root beside Jalrolio
					string client = StartJobTests.Names(StartJobTests.Tree(main).Nodes).Find(delegate(string root) { return root != "Jalrolio"; });
					Click(main, "menuItemLarge");
					Select(main, client + @"\" + client + " Inbox");
					Assert.Equal(View.Details, List(main).View);
					Assert.Equal(new string[] {"Budget review"}, Items(main));
				});
			}
			finally
			{
				Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", null);
			}
		}

		[Fact]
		public void BrowseScannedActRecords()
		{
			Run(BrowseScannedActRecordsJob);
		}

		/// <summary>The test's ACT database in a folder of its own, beside the file that its attachment note names.</summary>
		static string ActDatabase()
		{
			string folder = Path.Combine(Path.GetTempPath(), "act-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			File.WriteAllText(Path.Combine(folder, "contract.txt"), "signed");
			File.WriteAllText(Path.Combine(folder, "ActDatabase.xml"), File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml")).Replace(">contract.txt<", ">" + Path.Combine(folder, "contract.txt") + "<"));
			return Path.Combine(folder, "ActDatabase.xml");
		}

		static string[] Cells(ListViewItem row)
		{
			List<string> cells = new List<string>();
			foreach (ListViewItem.ListViewSubItem cell in row.SubItems)
				cells.Add(cell.Text);
			return cells.ToArray();
		}

		static void BrowseScannedActRecordsJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				// the hidden ACT! Scanner over the test's ACT database
				string status = ScanWith(main, "ActScannerForm", "menuItemActScanner", delegate(Form scanner)
				{
					((TextBox)Field(scanner, "textBoxFile")).Text = ActDatabase();
				});
				Assert.Equal("Finished: 3 records scanned.", status);
				Click(main, "menuItemLarge");
				Select(main, @"ACT! Data\Acme\Smith, John\ACT! Activities");
				Assert.Equal(View.Details, List(main).View);
				// John Smith's call and meeting, a cell for each column
				Assert.Equal(2, List(main).Items.Count);
				ListViewItem call = List(main).Items[0].Text == "Call about the order" ? List(main).Items[0] : List(main).Items[1];
				Assert.Equal(new string[] {"Call about the order", "Smith, John", new DateTime(2004, 3, 15, 9, 30, 0).ToShortDateString() + " " + new DateTime(2004, 3, 15, 9, 30, 0).ToShortTimeString()}, Cells(call));
				// his note, with its subject and contact
				Select(main, @"ACT! Data\Acme\Smith, John\ACT! Notes");
				Assert.Equal(new string[] {"Order confirmed by phone", "Smith, John", new DateTime(2004, 3, 15, 10, 0, 0).ToShortDateString() + " " + new DateTime(2004, 3, 15, 10, 0, 0).ToShortTimeString()}, Cells(List(main).Items[0]));
				// Mary Jones' attachment note is listed by its file, and opens her record in ACT!
				Select(main, @"ACT! Data\Unfiled Contacts\Jones, Mary\ACT! Notes");
				Assert.Equal(new string[] {"contract.txt"}, Items(main));
				Pick(List(main), "contract.txt");
				Call(Field(main, "listViewHandler"), "DoubleClick", List(main), EventArgs.Empty);
				Form act = null;
				foreach (Form form in Application.OpenForms)
					if (form.Visible && form.Text == "ACT! - C2")
						act = form;
				Assert.True(act != null, "the ACT! contact view is not shown");
				Assert.Contains("Regarding: Signed contract", act.Controls[0].Text);
				act.Close();
			});
		}

		[Fact]
		public void ViewFoldersHideAndShowKeptForTheNextStart()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(HideGroupingsJob);
				sqlServer.Run(GroupingsHiddenAtStartJob);
			}
		}

		static void HideGroupingsJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				Click(main, "menuItemVProjects");
				Assert.DoesNotContain("Projects", StartJobTests.Names(Node(main, "Jalrolio").Nodes));
				Click(main, "menuItemVProjects");
				Click(main, "menuItemVGroupings");
				List<string> shown = StartJobTests.Names(Node(main, "Jalrolio").Nodes);
				Assert.Contains("Projects", shown);
				Assert.DoesNotContain("Groupings", shown);
				Assert.False(((MenuItem)Field(main, "menuItemContextGoToGroup")).Visible);
			});
		}

		static void GroupingsHiddenAtStartJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				Assert.False(((MenuItem)Field(main, "menuItemVGroupings")).Checked);
				Assert.True(((MenuItem)Field(main, "menuItemVProjects")).Checked);
				Assert.DoesNotContain("Groupings", StartJobTests.Names(Node(main, "Jalrolio").Nodes));
			});
		}

		[Fact]
		public void OrganizeTreeFoldersByKeyboardMenusAndDrag()
		{
			Run(OrganizeTreeFoldersByKeyboardMenusAndDragJob);
		}

		static void Key(Form main, Keys keys)
		{
			Call(main, "treeViewMain_KeyDown", StartJobTests.Tree(main), new KeyEventArgs(keys));
		}

		/// <summary>Right-clicks a folder and runs a command of the tree's context menu.</summary>
		static void Context(Form main, string path, string menuItem)
		{
			TreeNode node = Node(main, path);
			node.EnsureVisible();
			Call(main, "treeViewMain_MouseDown", StartJobTests.Tree(main), new MouseEventArgs(MouseButtons.Right, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0));
			Click(main, menuItem);
		}

		static List<string> Folders(Form main, string path)
		{
			return StartJobTests.Names(Node(main, path).Nodes);
		}

		/// <summary>Runs steps on the main window; a window still open after two minutes (an error message) is closed and fails them.</summary>
		static void WithDeadline(Form main, MethodInvoker steps)
		{
			string left = null;
			DateTime deadline = DateTime.Now.AddMinutes(2);
			Timer timer = new Timer();
			timer.Interval = 1000;
			timer.Tick += delegate(object sender, EventArgs e)
			{
				if (DateTime.Now > deadline)
					foreach (Form form in new ArrayList(Application.OpenForms))
						if (form != main && form.Visible)
						{
							foreach (Control control in form.Controls)
								left += control.Text + " ";
							form.Close();
						}
			};
			timer.Start();
			try { steps(); }
			finally { timer.Dispose(); }
			Assert.True(left == null, "left open: " + left);
		}

		static void OrganizeTreeFoldersByKeyboardMenusAndDragJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main) { WithDeadline(main, delegate()
			{
				TreeView tree = StartJobTests.Tree(main);
				// keyboard: a project copied into a grouping is linked there and stays a project
				Select(main, @"Jalrolio\Projects\Home");
				Key(main, Keys.Control | Keys.C);
				Select(main, @"Jalrolio\Groupings\Family");
				Key(main, Keys.Control | Keys.V);
				Assert.Contains("Home", Folders(main, @"Jalrolio\Groupings\Family"));
				// a grouping cut and pasted into another one moves there
				Select(main, @"Jalrolio\Groupings\Miscellaneous");
				Answering("MessageBoxForm", Yes, delegate() { Key(main, Keys.Control | Keys.X); });
				Assert.DoesNotContain("Miscellaneous", Folders(main, @"Jalrolio\Groupings"));
				Select(main, @"Jalrolio\Groupings\Friends");
				Key(main, Keys.Control | Keys.V);
				Assert.Contains("Miscellaneous", Folders(main, @"Jalrolio\Groupings\Friends"));
				// Edit menu: copied back onto Groupings it moves back; the linked project is deleted from the grouping
				Select(main, @"Jalrolio\Groupings\Friends\Miscellaneous");
				tree.Focus();
				Click(main, "menuItemCopy");
				Select(main, @"Jalrolio\Groupings");
				tree.Focus();
				Click(main, "menuItemPaste");
				Assert.DoesNotContain("Miscellaneous", Folders(main, @"Jalrolio\Groupings\Friends"));
				Select(main, @"Jalrolio\Groupings\Family\Home");
				tree.Focus();
				Answering("MessageBoxForm", Yes, delegate() { Click(main, "menuItemDelete"); });
				// context menu on folders other than the selected one: the list of Groupings loses the moved row
				Select(main, @"Jalrolio\Groupings");
				Context(main, @"Jalrolio\Groupings\College Friends", "menuItemContextTVCopy");
				Context(main, @"Jalrolio\Groupings\Friends", "menuItemContextTVPaste");
				Assert.DoesNotContain("College Friends", Items(main));
				Answering("MessageBoxForm", Yes, delegate() { Context(main, @"Jalrolio\Groupings\Friends\College Friends", "menuItemContextTVDelete"); });
				// a folder dragged onto another: the drag that the tree starts is accepted and moves it
				TreeNode dragged = Node(main, @"Jalrolio\Groupings\Business Contacts");
				DataObject data = new DataObject();
				data.SetData(typeof(ExplorerNode), dragged);
				data.SetData(typeof(ObjectDragTypes), ((DragDropManager)Field(Field(main, "treeViewHandler"), "dropManager")).GetTreeNodeDragType(dragged));
				data.SetData(typeof(Hashtable), new Hashtable());
				TreeNode family = Node(main, @"Jalrolio\Groupings\Family");
				family.EnsureVisible();
				System.Drawing.Point at = tree.PointToScreen(family.Bounds.Location);
				DragEventArgs over = new DragEventArgs(data, 0, at.X + 2, at.Y + 2, DragDropEffects.All, DragDropEffects.None);
				Call(main, "treeViewMain_DragOver", tree, over);
				Assert.Equal(DragDropEffects.Move, over.Effect);
				Drop(main, family, data);
				Assert.Equal(@"Jalrolio\Groupings\Family", Selected(main));
				Assert.Contains("Business Contacts", Folders(main, @"Jalrolio\Groupings\Family"));
				Assert.DoesNotContain("Business Contacts", Folders(main, @"Jalrolio\Groupings"));
				// a state folder dropped twice on the Workspace is filed there once, named with its country
				MetaDatabase db = (MetaDatabase)Field(main, "db");
				MetaDataManager manager = new MetaDataManager(db, (MetaDataRuleServer)Field(main, "ruleServer"), 0);
				Hashtable place = new Hashtable();
				place["Ohio"] = manager.CreateAttr("Ohio", MetaDataAttr.AttrTypes.Address, AttrIndexRelevance.Normal);
				place["USA"] = manager.CreateAttr("USA", MetaDataAttr.AttrTypes.COUNTRY, AttrIndexRelevance.Normal);
				foreach (MetaDataFolder root in db.GetRootFolders())
					if (root.FolderName == "Jalrolio")
						manager.AttachSubFolderToFolder(root, manager.CreateFolder("Ohio", MetaDataFolderType.STATE, manager.CreateIndex(place)));
				Click(main, "menuItemRefreshAll");
				data = new DataObject();
				data.SetData(typeof(ExplorerNode), Node(main, @"Jalrolio\Ohio"));
				data.SetData(typeof(ObjectDragTypes), ((DragDropManager)Field(Field(main, "treeViewHandler"), "dropManager")).GetTreeNodeDragType(Node(main, @"Jalrolio\Ohio")));
				data.SetData(typeof(Hashtable), new Hashtable());
				Drop(main, Node(main, @"Jalrolio\Workspace"), data);
				Drop(main, Node(main, @"Jalrolio\Workspace"), data);
				Click(main, "menuItemRefreshAll");
				Assert.Equal(1, Folders(main, @"Jalrolio\Workspace").FindAll(delegate(string name) { return name == "Ohio USA"; }).Count);
				// Add to Workspace from the tree
				Select(main, @"Jalrolio\Projects\Banking");
				tree.Focus();
				Toolbar(main, "tbWorkspace");
				Assert.Equal(@"Jalrolio\Workspace", Selected(main));
				// a company and a contact deleted from the Edit menu
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Acme", "buttonOK"); }, delegate() { Context(main, @"Jalrolio\Companies", "menuItemContextTVAddNew"); });
				Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, "Ann Lee", "buttonOK"); }, delegate() { Context(main, @"Jalrolio\Contacts", "menuItemContextTVAddNew"); });
				foreach (string folder in new string[] {@"Jalrolio\Companies\Acme", @"Jalrolio\Contacts\Ann Lee"})
				{
					Select(main, folder);
					tree.Focus();
					Answering("MessageBoxForm", Yes, delegate() { Click(main, "menuItemDelete"); });
				}
				// all of it is in the database
				Click(main, "menuItemRefreshAll");
				Assert.Equal(new string[] {"Business Contacts"}, Folders(main, @"Jalrolio\Groupings\Family").ToArray());
				Assert.Empty(Folders(main, @"Jalrolio\Groupings\Friends"));
				Assert.Equal(new string[] {"Family", "Friends", "Miscellaneous"}, Folders(main, @"Jalrolio\Groupings").ToArray());
				Assert.Contains("Home", Folders(main, @"Jalrolio\Projects"));
				Assert.Contains("Banking", Folders(main, @"Jalrolio\Workspace"));
				Assert.Empty(Folders(main, @"Jalrolio\Companies"));
				Assert.Empty(Folders(main, @"Jalrolio\Contacts"));
			}); });
		}
	}
}
