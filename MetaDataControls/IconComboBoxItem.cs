namespace MetaDataControls
{
	/// <summary>
	/// An item of an IconComboBox: its text and the index of its image in the combo box's
	/// ImageList (-1 for none). The text is what the combo box shows and what its Text returns.
	/// </summary>
	public class IconComboBoxItem
	{
		private string text;
		private int imageIndex;

		public IconComboBoxItem(string text, int imageIndex)
		{
			this.text = text;
			this.imageIndex = imageIndex;
		}

		public int ImageIndex
		{
			get { return imageIndex; }
		}

		public override string ToString()
		{
			return text;
		}
	}
}
