/*
 * Event data for the start of a directory scan, holding a directory name and a processed-file
 * count, both set at construction.
 */
using System;

namespace MetaDataServices
{
	public class DirectoryScanStartArgs : EventArgs
	{
		string dir;
		int fileCount;

		public DirectoryScanStartArgs(string dirName, int filesProcessed)
		{
			dir = dirName;
			fileCount = filesProcessed;
		}

		public string DirectoryName
		{
			get { return dir; }
		}

		public int FilesProcessed
		{
			get { return fileCount;	}
		}

	}
}
