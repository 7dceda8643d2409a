using System;
using System.Drawing;
using System.Windows.Forms;

namespace MetaDataForms
{
	/// <summary>
	/// A message box for questions asked once per item of a batch: Yes, Yes to All (answers
	/// DialogResult.OK), No and Cancel.
	/// </summary>
	public class MessageBoxForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.PictureBox pictureBoxIcon;
		private System.Windows.Forms.Label labelText;
		private System.Windows.Forms.Button buttonYes;
		private System.Windows.Forms.Button buttonYesToAll;
		private System.Windows.Forms.Button buttonNo;
		private System.Windows.Forms.Button buttonCancel;

		private MessageBoxForm(string text, string caption, MessageBoxIcon icon)
		{
			InitializeComponent();
			this.Text = caption;
			this.labelText.Text = text;
			switch (icon)
			{
				case MessageBoxIcon.Question:
					this.pictureBoxIcon.Image = SystemIcons.Question.ToBitmap();
					break;
				case MessageBoxIcon.Warning:
					this.pictureBoxIcon.Image = SystemIcons.Warning.ToBitmap();
					break;
				case MessageBoxIcon.Error:
					this.pictureBoxIcon.Image = SystemIcons.Error.ToBitmap();
					break;
				case MessageBoxIcon.Information:
					this.pictureBoxIcon.Image = SystemIcons.Information.ToBitmap();
					break;
			}
		}

		public static DialogResult Show(string text, string caption, MessageBoxIcon icon)
		{
			using (MessageBoxForm form = new MessageBoxForm(text, caption, icon))
			{
				return form.ShowDialog();
			}
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
			this.labelText = new System.Windows.Forms.Label();
			this.buttonYes = new System.Windows.Forms.Button();
			this.buttonYesToAll = new System.Windows.Forms.Button();
			this.buttonNo = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.pictureBoxIcon.Location = new System.Drawing.Point(12, 12);
			this.pictureBoxIcon.Size = new System.Drawing.Size(32, 32);
			this.labelText.Location = new System.Drawing.Point(56, 12);
			this.labelText.Size = new System.Drawing.Size(300, 48);
			this.buttonYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
			this.buttonYes.Location = new System.Drawing.Point(24, 72);
			this.buttonYes.Text = "&Yes";
			this.buttonYesToAll.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonYesToAll.Location = new System.Drawing.Point(108, 72);
			this.buttonYesToAll.Text = "Yes to &All";
			this.buttonNo.DialogResult = System.Windows.Forms.DialogResult.No;
			this.buttonNo.Location = new System.Drawing.Point(192, 72);
			this.buttonNo.Text = "&No";
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(276, 72);
			this.buttonCancel.Text = "Cancel";
			this.AcceptButton = this.buttonYes;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(368, 108);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.pictureBoxIcon, this.labelText, this.buttonYes, this.buttonYesToAll, this.buttonNo, this.buttonCancel});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.ResumeLayout(false);
		}
		#endregion
	}
}
