/*
 * Event data for a finished file scan, holding a processed-file count set once at construction.
 */
using System;

namespace MetaDataServices
{
	public class FileScanFinishedArgs : EventArgs
	{
		private int fileProcessedCount;

		public FileScanFinishedArgs(int filesProcessed)
		{
			fileProcessedCount = filesProcessed;
		}

		public int FilesProcessed
		{
			get { return fileProcessedCount;	}
		}
	}
}
