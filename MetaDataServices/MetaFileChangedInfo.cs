/*
 * Holds one recorded file system change: its kind, new and old path and name, when it was
 * recorded, and the file's write time, attributes and size. Each field is set by the constructor
 * and can be replaced later, so MetaFileWatcher.GetFileChanges can rewrite a queued Deleted record
 * into a Moved one in place.
 */
using System;
using System.IO;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Contains information about a file system change.
	/// </summary>
	public class MetaFileChangedInfo
	{
		/// <summary>
		/// A WatcherChangeTypes name or "Moved", compared by exact string in GetFileChanges.
		/// </summary>
		private string changeType;
		private string fullPath;
		private string name;
		/// <summary>
		/// Old path and name stay null except for renames and merged moves.
		/// </summary>
		private string oldFullPath;
		private string oldName;
		private DateTime writeTime;
		/// <summary>
		/// Time the record was made, not a file time; GetFileChanges subtracts two of these in
		/// ticks to pair a delete with a create.
		/// </summary>
		private DateTime changeTime;
		private FileAttributes attributes;
		private long changeSize;
		private MetaFileChangeObject changedObject;

		public string ChangeType
		{
			get
			{
				return changeType;
			}
			set
			{
				changeType = value;
			}
		}

		public string FullPath
		{
			get
			{
				return fullPath;
			}
			set
			{
				fullPath = value;
			}
		}

		public string FileName
		{
			get
			{
				return name;
			}
			set
			{
				name = value;
			}
		}

		public string OldFullPath
		{
			get
			{
				return oldFullPath;
			}
			set
			{
				oldFullPath = value;
			}
		}

		public string OldFileName
		{
			get
			{
				return oldName;
			}
			set
			{
				oldName = value;
			}
		}

		public DateTime ChangeTime
		{
			get
			{
				return changeTime;
			}
			set
			{
				changeTime = value;
			}
		}

		
		public DateTime LastWriteTime
		{
			get
			{
				return writeTime;
			}
			set
			{
				writeTime = value;
			}
		}

		
		public FileAttributes Attributes
		{
			get
			{
				return attributes;
			}
			set
			{
				attributes = value;
			}
		}

		
		public long Size
		{
			get
			{
				return changeSize;
			}
			set
			{
				changeSize = value;
			}
		}
	
		public MetaFileChangeObject ObjectType
		{
			get
			{
				return changedObject;
			}
			set
			{
				changedObject = value;
			}
		}

		/// <summary>
		/// The two DateTime arguments are easy to swap: modified becomes ChangeTime, lastWriteTime
		/// becomes LastWriteTime.
		/// </summary>
		public MetaFileChangedInfo(	MetaFileChangeObject changeObject, string changetype, string fullpath, string filename, DateTime modified,
									string oldfullpath, string oldfilename, DateTime lastWriteTime, FileAttributes changeAttributes, long fileSize)
		{
			try
			{
				changeType = changetype;
				fullPath = fullpath;
				name = filename;
				oldFullPath = oldfullpath;
				oldName = oldfilename;
				changeTime = modified;
				writeTime = lastWriteTime;
				attributes = changeAttributes;
				changeSize = fileSize;
				changedObject = changeObject;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new meta file changed info", e);
				throw(e);
			}
		}

	}
}
