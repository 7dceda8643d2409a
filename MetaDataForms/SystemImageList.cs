using System.IO;

namespace MetaDataForms
{
	/// <summary>
	/// Icon indexes of disk folders and files for the wizard's disk tree, taken from the program's
	/// own FileImageHandler.
	/// </summary>
	public class SystemImageList
	{
		private FileImageHandler imageHandler;

		public SystemImageList(FileImageHandler imageHandler)
		{
			this.imageHandler = imageHandler;
		}

		public int IconIndex(string path)
		{
			return IconIndex(path, false);
		}

		public int IconIndex(string path, bool isFolder)
		{
			if (isFolder)
				return imageHandler.GetImageIndex("DIRECTORY", path);
			return imageHandler.GetImageIndex(Path.GetExtension(path), path);
		}
	}
}
