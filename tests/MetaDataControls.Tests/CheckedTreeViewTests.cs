using System.Drawing;
using System.Windows.Forms;
using MetaDataControls;
using Xunit;

namespace MetaDataControls.Tests
{
	public class CheckedTreeViewTests
	{
		// Add Content wizard: its disk and Outlook trees check a folder with its subfolders,
		// uncheck them again, and keep a folder scanned before (blue) from being unchecked.
		[Fact]
		public void CheckAndUncheckANodeAndItsChildren()
		{
			using (Form form = new Form())
			{
				MetaDataCheckedTreeView tree = new MetaDataCheckedTreeView();
				form.Controls.Add(tree);
				form.Show();
				tree.BeforeCheck += delegate(object sender, TreeViewCancelEventArgs e)
				{
					if (e.Node.ForeColor.Equals(Color.Blue) && e.Node.Checked)
						e.Cancel = true;
				};
				tree.AfterCheck += delegate(object sender, TreeViewEventArgs e)
				{
					foreach (TreeNode child in e.Node.Nodes)
						child.Checked = e.Node.Checked;
				};
				TreeNode documents = new TreeNode("Documents");
				documents.Nodes.Add(new TreeNode("Letters"));
				documents.Nodes.Add(new TreeNode("Reports"));
				TreeNode scanned = new TreeNode("Scanned");
				scanned.ForeColor = Color.Blue;
				tree.Nodes.Add(documents);
				tree.Nodes.Add(scanned);
				Assert.Equal(2, tree.Nodes.Count);

				documents.Checked = true;
				Assert.True(documents.Nodes[0].Checked && documents.Nodes[1].Checked);
				documents.Checked = false;
				Assert.False(documents.Nodes[0].Checked || documents.Nodes[1].Checked);

				scanned.Checked = true;
				scanned.Checked = false;
				Assert.True(scanned.Checked);

				// a node that code sets to the mixed state is ticked and listed as checked
				MetaDataCheckedTreeNode mixed = new MetaDataCheckedTreeNode("Mixed");
				tree.Nodes.Add(mixed);
				mixed.CheckState = TreeNodeCheckState.Indeterminate;
				Assert.True(mixed.Checked);
				Assert.Contains(mixed, tree.CheckedNodes);
				tree.Nodes.Clear();
				Assert.Equal(0, tree.Nodes.Count);
			}
		}
	}
}
