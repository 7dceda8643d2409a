/*
 * Event data for the start of a file scan, wrapping one FileInfo.
 */
using System;
using System.IO;

namespace MetaDataServices
{
	public class FileScanStartArgs : EventArgs
	{
		private FileInfo fInfo;

		/// <summary>
		/// A null FileInfo is not rejected here; it fails only when a property is read.
		/// </summary>
		public FileScanStartArgs(FileInfo aInfo)
		{
			fInfo = aInfo;
		}

		public string FilePath
		{
			get { return fInfo.FullName	;}
		}

		public string FileName
		{
			get { return fInfo.Name; }
		}

		public long FileSize
		{
			get { return fInfo.Length;	}
		}

		public DateTime FileLastModifiedDate
		{
			get { return fInfo.LastWriteTime;	}
		}
	}
}
