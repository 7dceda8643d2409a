using System.Drawing;
using System.Windows.Forms;

namespace MetaDataControls
{
	/// <summary>
	/// A combo box that draws each IconComboBoxItem with its image from ImageList before its
	/// text; the owner sets DrawMode to OwnerDrawFixed.
	/// </summary>
	public class IconComboBox : ComboBox
	{
		private ImageList imageList;

		public ImageList ImageList
		{
			get { return imageList; }
			set { imageList = value; }
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0)
			{
				object item = Items[e.Index];
				int x = e.Bounds.X;
				IconComboBoxItem iconItem = item as IconComboBoxItem;
				if (imageList != null)
				{
					if (iconItem != null && iconItem.ImageIndex >= 0 && iconItem.ImageIndex < imageList.Images.Count)
						imageList.Draw(e.Graphics, x, e.Bounds.Y, iconItem.ImageIndex);
					x += imageList.ImageSize.Width + 2;
				}
				using (Brush brush = new SolidBrush(e.ForeColor))
					e.Graphics.DrawString(item.ToString(), e.Font, brush, x, e.Bounds.Y);
			}
			e.DrawFocusRectangle();
			base.OnDrawItem(e);
		}
	}
}
