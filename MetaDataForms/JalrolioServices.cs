using System;
using System.ServiceProcess;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Shows the program's services (the Outlook and file listeners and the rules manager) with
	/// their state and start mode, and starts or stops the selected one.
	/// </summary>
	public class JalrolioServices : System.Windows.Forms.Form
	{
		private static readonly string[] ServiceNames = {"Jalrolio Outlook Listener", "Jalrolio File Listener", "Jalrolio Rules Manager"};

		private System.Windows.Forms.ListView listViewServices;
		private System.Windows.Forms.ColumnHeader columnName;
		private System.Windows.Forms.ColumnHeader columnStatus;
		private System.Windows.Forms.ColumnHeader columnStartMode;
		private System.Windows.Forms.Button buttonStart;
		private System.Windows.Forms.Button buttonStop;
		private System.Windows.Forms.Button buttonClose;

		public JalrolioServices()
		{
			InitializeComponent();
			ShowServices();
		}

		private void ShowServices()
		{
			listViewServices.Items.Clear();
			foreach (string name in ServiceNames)
			{
				ListViewItem item = new ListViewItem(name);
				try
				{
					MetaDataServiceController service = new MetaDataServiceController();
					service.ServiceName = name;
					item.SubItems.Add(service.Status.ToString());
					item.SubItems.Add(service.StartMode.ToString());
				}
				catch (Exception ex)
				{
					item.SubItems.Add("Not available: " + ex.Message);
				}
				listViewServices.Items.Add(item);
			}
		}

		private void ControlSelectedService(bool start)
		{
			if (listViewServices.SelectedItems.Count == 0)
				return;
			string name = listViewServices.SelectedItems[0].Text;
			try
			{
				MetaDataServiceController service = new MetaDataServiceController();
				service.ServiceName = name;
				if (start)
				{
					service.Start();
					service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30));
				}
				else
				{
					service.Stop();
					service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30));
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error controlling service " + name, ex);
				MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			ShowServices();
		}

		private void buttonStart_Click(object sender, System.EventArgs e)
		{
			ControlSelectedService(true);
		}

		private void buttonStop_Click(object sender, System.EventArgs e)
		{
			ControlSelectedService(false);
		}

		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.listViewServices = new System.Windows.Forms.ListView();
			this.columnName = new System.Windows.Forms.ColumnHeader();
			this.columnStatus = new System.Windows.Forms.ColumnHeader();
			this.columnStartMode = new System.Windows.Forms.ColumnHeader();
			this.buttonStart = new System.Windows.Forms.Button();
			this.buttonStop = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.columnName.Text = "Service";
			this.columnName.Width = 180;
			this.columnStatus.Text = "Status";
			this.columnStatus.Width = 100;
			this.columnStartMode.Text = "Start Mode";
			this.columnStartMode.Width = 80;
			this.listViewServices.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.columnName, this.columnStatus, this.columnStartMode});
			this.listViewServices.FullRowSelect = true;
			this.listViewServices.HideSelection = false;
			this.listViewServices.Location = new System.Drawing.Point(12, 12);
			this.listViewServices.MultiSelect = false;
			this.listViewServices.Size = new System.Drawing.Size(400, 100);
			this.listViewServices.View = System.Windows.Forms.View.Details;
			this.buttonStart.Location = new System.Drawing.Point(175, 120);
			this.buttonStart.Text = "&Start";
			this.buttonStart.Click += new System.EventHandler(this.buttonStart_Click);
			this.buttonStop.Location = new System.Drawing.Point(256, 120);
			this.buttonStop.Text = "S&top";
			this.buttonStop.Click += new System.EventHandler(this.buttonStop_Click);
			this.buttonClose.Location = new System.Drawing.Point(337, 120);
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(424, 154);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.listViewServices, this.buttonStart, this.buttonStop, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Manage Services";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
