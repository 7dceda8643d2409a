using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using static MetaDataForms.Tests.TreeAndListTests;

namespace MetaDataForms.Tests
{
	/// <summary>
	/// Organizing list items (cut, the list's keys and context menu, the right-drag menu, files from
	/// outside, the Organize pane) and the folder lists' Unassigned, Refresh and ACT! activities.
	/// </summary>
	public class ListOrganizeTests
	{
		static void Key(Form main, Keys keys)
		{
			Call(main, "listViewMain_KeyDown", List(main), new KeyEventArgs(keys));
			Application.DoEvents();
		}

		[Fact]
		public void CutCopyPasteAndDeleteFromTheListKeysAndEditMenu()
		{
			Run(CutCopyPasteAndDeleteFromTheListKeysAndEditMenuJob);
		}

		static void CutCopyPasteAndDeleteFromTheListKeysAndEditMenuJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				ScanFolder(main);
				ListView list = List(main);
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(list, "budget.txt");
				Key(main, Keys.Control | Keys.C);
				Select(main, @"Jalrolio\Groupings\Family");
				list.Focus();
				Key(main, Keys.Control | Keys.V);
				Assert.Equal(new string[] {"budget.txt"}, Items(main));
				// cut from Family, pasted into Friends: it leaves Family
				Pick(list, "budget.txt");
				Answering("MessageBoxForm", Yes, delegate() { Key(main, Keys.Control | Keys.X); });
				Assert.Empty(Items(main));
				Select(main, @"Jalrolio\Groupings\Friends");
				list.Focus();
				Key(main, Keys.Control | Keys.V);
				Assert.Equal(new string[] {"budget.txt"}, Items(main));
				// the Edit menu's Cut, and the Delete key
				Pick(list, "budget.txt");
				Answering("MessageBoxForm", Yes, delegate() { Click(main, "menuItemCut"); });
				Assert.Empty(Items(main));
				Select(main, @"Jalrolio\Groupings\Family");
				list.Focus();
				Click(main, "menuItemPaste");
				Assert.Equal(new string[] {"budget.txt"}, Items(main));
				Pick(list, "budget.txt");
				Answering("MessageBoxForm", Yes, delegate() { Key(main, Keys.Delete); });
				Assert.Empty(Items(main));
			});
		}

		[Fact]
		public void ListContextMenuActsOnTheRowRightClicked()
		{
			Run(ListContextMenuActsOnTheRowRightClickedJob);
		}

		static void ListContextMenuActsOnTheRowRightClickedJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				TreeView tree = StartJobTests.Tree(main);
				foreach (string name in new string[] {"Ann Lee", "Bob Ray"})
				{
					TreeNode contacts = Node(main, @"Jalrolio\Contacts");
					Call(main, "treeViewMain_MouseDown", tree, new MouseEventArgs(MouseButtons.Right, 1, contacts.Bounds.X + 2, contacts.Bounds.Y + 2, 0));
					Answering("CreateGroup", delegate(Form dialog) { Fill(dialog, name, "buttonOK"); }, delegate() { Click(main, "menuItemContextTVAddNew"); });
				}
				Select(main, @"Jalrolio\Contacts");
				ListView list = List(main);
				Click(main, "menuItemRefresh");
				Assert.Equal(new string[] {"Ann Lee", "Bob Ray"}, Items(main));
				// the second row, right-clicked: Go To Contact opens its folder
				ListViewItem second = list.Items[1];
				list.Focus();
				Call(main, "listViewMain_MouseDown", list, new MouseEventArgs(MouseButtons.Right, 1, second.Bounds.X + 4, second.Bounds.Y + 4, 0));
				Click(main, "menuItemContextLVGoTo");
				Assert.Equal(@"Jalrolio\Contacts\" + second.Text, Selected(main));
			});
		}

		[Fact]
		public void FilesDroppedFromOutsideAreFiledUnderTheFolder()
		{
			Run(FilesDroppedFromOutsideAreFiledUnderTheFolderJob);
		}

		static void FilesDroppedFromOutsideAreFiledUnderTheFolderJob(string server)
		{
			string file = Path.Combine(Path.GetTempPath(), "dropped" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".txt");
			File.WriteAllText(file, "from the desktop");
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				TreeNode family = Node(main, @"Jalrolio\Groupings\Family");
				Select(main, @"Jalrolio\Projects");
				DataObject data = new DataObject();
				data.SetData(DataFormats.FileDrop, new string[] {file});
				Drop(main, family, data);
				Assert.Equal(@"Jalrolio\Groupings\Family", Selected(main));
				Assert.Equal(new string[] {Path.GetFileName(file)}, Items(main));
			});
		}

		[Fact]
		public void OrganizePaneHoldsAFolderThatListItemsAreDroppedInto()
		{
			Run(OrganizePaneHoldsAFolderThatListItemsAreDroppedIntoJob);
		}

		static void OrganizePaneHoldsAFolderThatListItemsAreDroppedIntoJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				ScanFolder(main);
				Select(main, @"Jalrolio\Groupings\Family");
				StartJobTests.Tree(main).Focus();
				Toolbar(main, "tbOrganize");
				ListView hold = (ListView)Field(main, "listViewHold");
				Assert.True(hold.Visible, "the Organize pane shows");
				Assert.Equal("Family", ((Label)Field(main, "labelHold")).Text);
				Assert.Equal(0, hold.Items.Count);
				// items of the main list dropped into the pane are filed under its folder
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(List(main), "dear.txt");
				ListViewSelectedClipboardCollection dragged = new ListViewSelectedClipboardCollection();
				dragged.ListViewItems = List(main).SelectedItems;
				dragged.CurrentTreeNode = (ExplorerNode)StartJobTests.Tree(main).SelectedNode;
				DataObject data = new DataObject();
				data.SetData(typeof(ListViewSelectedClipboardCollection), dragged);
				Point empty = hold.PointToScreen(new Point(hold.Width - 5, hold.Height - 5));
				Call(main, "listViewHold_DragDrop", hold, new DragEventArgs(data, 0, empty.X, empty.Y, DragDropEffects.All, DragDropEffects.Copy));
				// the pane's list shows it once refreshed (by View -> Refresh, or the refresh timer)
				Click(main, "menuItemRefresh");
				List<string> held = new List<string>();
				foreach (ListViewItem item in hold.Items)
					held.Add(item.Text);
				Assert.Contains("dear.txt", held);
				Toolbar(main, "tbOrganize");
				Assert.False(hold.Visible);
			});
		}

		[Fact]
		public void RefreshShowsWhatWasFiledAfterTheListWasShown()
		{
			Run(RefreshShowsWhatWasFiledAfterTheListWasShownJob);
		}

		/// <summary>Files a new file under a folder through the drop command, outside the list; returns its name.</summary>
		static string FileUnder(Form main, TreeNode folder)
		{
			string file = Path.Combine(Path.GetTempPath(), "later" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".txt");
			File.WriteAllText(file, "filed later");
			DataObject data = new DataObject();
			data.SetData(DataFormats.FileDrop, new string[] {file});
			((DragDropManager)Field(Field(main, "treeViewHandler"), "dropManager")).DragDropOutsideObject((ExplorerNode)folder, "FileObject", data);
			return Path.GetFileName(file);
		}

		static void RefreshShowsWhatWasFiledAfterTheListWasShownJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				Select(main, @"Jalrolio\Groupings\Family");
				Assert.Empty(Items(main));
				string first = FileUnder(main, Node(main, @"Jalrolio\Groupings\Family"));
				Assert.Empty(Items(main));
				Click(main, "menuItemRefresh");
				Assert.Contains(first, Items(main));
				// Refresh All rebuilds the tree and shows the start folder, the calendar's Today
				Select(main, @"Jalrolio\Calendar\Today");
				Assert.Contains(first, Items(main));
				string second = FileUnder(main, Node(main, @"Jalrolio\Groupings\Family"));
				Assert.DoesNotContain(second, Items(main));
				Click(main, "menuItemRefreshAll");
				Assert.Equal(@"Jalrolio\Calendar\Today", Selected(main));
				Assert.Contains(second, Items(main));
			});
		}

		/// <summary>Drags the list's selection with the right button onto a tree folder and picks a command of the menu that shows.</summary>
		static void RightDrag(Form main, TreeNode target, string command)
		{
			ListView list = List(main);
			ListViewSelectedClipboardCollection dragged = new ListViewSelectedClipboardCollection();
			dragged.ListViewItems = list.SelectedItems;
			dragged.CurrentTreeNode = (ExplorerNode)StartJobTests.Tree(main).SelectedNode;
			DataObject data = new DataObject();
			data.SetData(typeof(ListViewSelectedClipboardCollection), dragged);
			TreeView tree = StartJobTests.Tree(main);
			Point at = tree.PointToScreen(target.Bounds.Location);
			Call(main, "treeViewMain_DragEnter", tree, new DragEventArgs(data, 2, at.X + 2, at.Y + 2, DragDropEffects.All, DragDropEffects.Copy));
			ContextMenu menu = (ContextMenu)Field(main, "rightButtonDragMenu");
			bool shown = false;
			string error = null;
			Timer timer = new Timer();
			timer.Interval = 300;
			timer.Tick += delegate(object sender, EventArgs e)
			{
				// an error message instead of the menu fails the drag
				foreach (Form form in new System.Collections.ArrayList(Application.OpenForms))
					if (form.Visible && form != main && !(form is GettingStarted))
					{
						error = form.Text;
						form.Close();
					}
				// the user clicks the command: the menu closes and the command runs
				Control window = (Control)typeof(Menu).GetField("Wnd", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(menu);
				if (window != null && window.Visible)
				{
					shown = true;
					window.Hide();
				}
			};
			timer.Start();
			Call(main, "treeViewMain_DragDrop", tree, new DragEventArgs(data, 0, at.X + 2, at.Y + 2, DragDropEffects.All, DragDropEffects.Copy));
			Assert.True(shown, "the Copy Here / Move Here menu shows");
			((MenuItem)Field(main, command)).PerformClick();
			Application.DoEvents();
			timer.Dispose();
			Assert.True(error == null, error);
		}

		[Fact]
		public void RightDragOfListItemsAsksCopyHereOrMoveHere()
		{
			Run(RightDragOfListItemsAsksCopyHereOrMoveHereJob);
		}

		static void RightDragOfListItemsAsksCopyHereOrMoveHereJob(string server)
		{
			StartJobTests.StartProgram(delegate(MetaDataExplorerMain main)
			{
				ScanFolder(main);
				ListView list = List(main);
				TreeNode family = Node(main, @"Jalrolio\Groupings\Family");
				TreeNode friends = Node(main, @"Jalrolio\Groupings\Friends");
				Select(main, @"Jalrolio\Projects");
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(list, "dear.txt");
				RightDrag(main, family, "menuItemCopyHere");
				Select(main, @"Jalrolio\Groupings\Family");
				Assert.Equal(new string[] {"dear.txt"}, Items(main));
				Select(main, @"Jalrolio\Calendar\Today");
				Pick(list, "notes.doc");
				RightDrag(main, friends, "menuItemMoveHere");
				Assert.Equal(@"Jalrolio\Groupings\Friends", Selected(main));
				Assert.Equal(new string[] {"notes.doc"}, Items(main));
			});
		}
	}
}
