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
	/// Jobs 2 to 8 run from the main window: the folder tree and the item list.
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

		static void Click(Form main, string menuItem)
		{
			((MenuItem)Field(main, menuItem)).PerformClick();
			Application.DoEvents();
		}

		static void Toolbar(Form main, string button)
		{
			Call(main, "tbTreeView_ButtonClick", Field(main, "tbTreeView"), new ToolBarButtonClickEventArgs((ToolBarButton)Field(main, button)));
		}

		static string Selected(Form main)
		{
			return StartJobTests.Tree(main).SelectedNode.FullPath;
		}

		static TreeNode Node(Form main, string path)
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

		static void Select(Form main, string path)
		{
			StartJobTests.Tree(main).SelectedNode = Node(main, path);
			Application.DoEvents();
		}

		static ListView List(Form main)
		{
			return (ListView)main.Controls.Find("listViewMain", true)[0];
		}

		static List<string> Items(Form main)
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
		static string ScanFolder(Form main)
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
		static void Answering(string dialog, Action<Form> answer, MethodInvoker command)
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

		static void Fill(Form dialog, string name, string button)
		{
			dialog.Controls.Find("textBoxName", true)[0].Text = name;
			((Button)dialog.Controls.Find(button, true)[0]).PerformClick();
		}

		/// <summary>Runs a job (a static method: it crosses into the program's AppDomain) on a fresh SQL Server stand-in.</summary>
		static void Run(Action<string> job)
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
				ScanFolder(main);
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
				TreeNode projects = Node(main, @"Jalrolio\Projects");
				Call(main, "treeViewMain_MouseDown", StartJobTests.Tree(main), new MouseEventArgs(MouseButtons.Right, 1, projects.Bounds.X + 2, projects.Bounds.Y + 2, 0));
				Answering("FolderWizard", delegate(Form dialog)
				{
					((RadioButton)dialog.Controls.Find("radioButtonProject", true)[0]).Checked = true;
					Fill(dialog, "Launch", "buttonFinish");
				}, delegate() { Click(main, "menuItemContextTVAddNew"); });
				Click(main, "menuItemRefreshAll");
				Assert.Contains("Launch", StartJobTests.Names(Node(main, @"Jalrolio\Projects").Nodes));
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
	}
}
