using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using Xunit;

// Two programs started at once in one process, each in its own application domain, bring the
// window system down: the test classes of the main window take turns.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MetaDataForms.Tests
{
	public class StartJobTests
	{
		/// <summary>
		/// Runs the program's Main under the display, the test acting as the user: it closes the
		/// register dialog, takes a first start's Add Content wizard through with Next until it
		/// can be finished, hands the main window to atMainWindow and closes it. Any other window
		/// (an error message) fails the start.
		/// </summary>
		internal static void StartProgram(Action<MetaDataExplorerMain> atMainWindow)
		{
			bool registerShown = false, ended = false;
			string failure = null;
			MetaDataExplorerMain program = null;
			Thread user = new Thread(delegate()
			{
				DateTime deadline = DateTime.Now.AddMinutes(3);
				// Until Main ends: after a failed start's error message it ends with no window.
				while (!ended)
				{
					Thread.Sleep(500);
					Form[] forms = new Form[Application.OpenForms.Count];
					try { ((ICollection)Application.OpenForms).CopyTo(forms, 0); }
					catch (ArgumentException) { continue; }
					foreach (Form form in forms)
					{
						// Under Mono a form counts as shown, with a handle, while its Load runs inside the
						// handle's making, and until that ends Invoke runs on the calling thread.
						if (form == null || !form.IsHandleCreated || !form.Visible || !form.InvokeRequired)
							continue;
						Form shown = form;
						try
						{
							if (DateTime.Now > deadline)
							{
								failure = failure ?? "still open after 3 minutes: " + shown.Text;
								shown.BeginInvoke(new MethodInvoker(shown.Close));
							}
							else if (shown is MetaDataRegister)
							{
								registerShown = true;
								shown.Invoke(new MethodInvoker(shown.Close));
							}
							else if (shown is StartupScannerForm)
								shown.Invoke(new MethodInvoker(delegate() { NextOrFinish(shown); }));
							else if (shown is MetaDataExplorerMain)
							{
								program = (MetaDataExplorerMain)shown;
								shown.Invoke(new MethodInvoker(delegate() { atMainWindow((MetaDataExplorerMain)shown); shown.Close(); }));
								return;
							}
							else if (!(shown is SplashScreen) && !(shown is GettingStarted))
							{
								failure = "unexpected window " + shown.GetType().Name + " " + shown.Text;
								shown.BeginInvoke(new MethodInvoker(shown.Close));
							}
						}
						catch (Exception e)
						{
							failure = e.ToString();
							shown.BeginInvoke(new MethodInvoker(shown.Close));
							// Not waited for, and the user goes on: closing may ask a question first.
							if (shown is MetaDataExplorerMain)
								return;
						}
					}
				}
			});
			user.Start();
			typeof(MetaDataExplorerMain).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
			ended = true;
			user.Join();
			// The news check that the program starts 5 s after its start (its news timer) goes on in the
			// thread pool after the window has closed: under Mono, unloading the program's domain while
			// its web request is open waits for ever. The test waits for the check to end first.
			if (program != null)
			{
				System.Timers.Timer news = (System.Timers.Timer)TreeAndListTests.Field(program, "newsTimer");
				object watcher = TreeAndListTests.Field(program, "rssWatcher");
				if (news != null)
					news.Stop();
				for (DateTime until = DateTime.Now.AddMinutes(2); watcher != null && (bool)TreeAndListTests.Field(watcher, "checkingNews") && DateTime.Now < until; )
					Thread.Sleep(100);
			}
			Assert.True(failure == null, failure);
			Assert.True(registerShown, "the licence stand-in refuses, so the register dialog shows");
		}

		internal static void NextOrFinish(Form wizard)
		{
			Button next = (Button)wizard.Controls.Find("buttonNext", true)[0];
			Button close = (Button)wizard.Controls.Find("buttonClose", true)[0];
			if (close.Text == "Finished")
				close.PerformClick();
			else if (next.Enabled)
				next.PerformClick();
		}

		internal static TreeView Tree(Form main)
		{
			return (TreeView)main.Controls.Find("treeViewMain", true)[0];
		}

		internal static List<string> Names(TreeNodeCollection nodes)
		{
			List<string> names = new List<string>();
			foreach (TreeNode node in nodes)
				names.Add(node.Text);
			return names;
		}

		[Fact]
		public void FirstStartCreatesTheDatabaseAndTheFolderTree()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					List<string> roots = null, folders = null;
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						roots = Names(Tree(main).Nodes);
						folders = Names(Tree(main).Nodes[0].Nodes);
					});
					Assert.Equal(new string[] {"Jalrolio"}, roots);
					foreach (string folder in new string[] {"Calendar", "Companies", "Contacts", "News Sites", "Projects", "Workspace"})
						Assert.Contains(folder, folders);
				});
			}
		}

		[Fact]
		public void WindowPlaceAndLastNodeComeBackOnTheNextStart()
		{
			using (MetaDataServices.Tests.SqlServerStandIn sqlServer = new MetaDataServices.Tests.SqlServerStandIn())
			{
				sqlServer.Run(delegate(string server)
				{
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						// Options' start folder choice "last folder"
						MetaDataPref.GetMetaDataPref().SetPref("STARTUP NODE", "LASTNODE");
						TreeView tree = Tree(main);
						foreach (TreeNode node in tree.Nodes[0].Nodes)
							if (node.Text == "Workspace")
								tree.SelectedNode = node;
						main.SetBounds(40, 30, 700, 500);
					});
					Hashtable place = MetaDataPref.GetMetaDataPref().GetPrefForm("MetaDataExplorerMain");
					Assert.Equal("40 30 700 500 Normal", place["X"] + " " + place["Y"] + " " + place["Width"] + " " + place["Height"] + " " + place["WindowState"]);
					Assert.Equal(@"Jalrolio\Workspace", MetaDataPref.GetMetaDataPref().GetPref("LAST NODE"));
				});
				sqlServer.Run(delegate(string server)
				{
					StartProgram(delegate(MetaDataExplorerMain main)
					{
						Assert.Equal(new Rectangle(40, 30, 700, 500), main.Bounds);
						Assert.Equal(FormWindowState.Normal, main.WindowState);
						Assert.Equal(@"Jalrolio\Workspace", Tree(main).SelectedNode.FullPath);
					});
				});
			}
		}
	}
}
