using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace MetaDataControls
{
	/// <summary>
	/// A list view with a few more meta-data features than the standard list view.
	/// </summary>
	public class MetaDataListView : ListView
	{
		/// <summary>
		/// Loads the flag image list from resources; it is not assigned to SmallImageList here.
		/// </summary>
		public MetaDataListView()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		
		/// <summary>
		/// Disposes the designer container, which owns imageListFlag.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		private System.Windows.Forms.ImageList imageListFlag;
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MetaDataListView));
            this.imageListFlag = new System.Windows.Forms.ImageList(this.components);
            this.imageListFlag.ImageSize = new System.Drawing.Size(16, 16);
            this.imageListFlag.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListFlag.ImageStream")));
            this.imageListFlag.TransparentColor = System.Drawing.Color.Transparent;
        }
		#endregion

		protected override void OnPaint(PaintEventArgs pe)
		{
			//call base
			base.OnPaint(pe);
		}
	}
}
