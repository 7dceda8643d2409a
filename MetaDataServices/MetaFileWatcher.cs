using System;
using System.Collections;
using System.IO;
using System.Security.Cryptography;

using static MetaDataServices.MetaUtilityLibrary;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Summary description for MetaFileWatcher.
	/// </summary>
	public class MetaFileWatcher
	{		
		private string watchedDirectory;
		private FileSystemWatcher fileWatcher;
		/// <summary>
		/// Shared between the watcher's event threads and the reader; every enqueue locks its
		/// SyncRoot, and reads go through a synchronized wrapper over the same queue.
		/// </summary>
		private Queue fileChangesQ;
		/// <summary>
		/// Keys are upper-case extensions including the dot, since lookups use
		/// FileInfo.Extension.ToUpper(), e.g. ".DOC".
		/// </summary>
		private Hashtable fileFilters;
		private bool includeSubs;
		

		#region External Properties

		public bool IncludeSubDirectories
		{
			get
			{
				return includeSubs;
			}
		}

		public string WatchDirectory
		{
			get
			{
				return watchedDirectory;
			}
		}

		public bool FileChangesPending
		{
			get
			{
				if( fileChangesQ == null)
				{
					return false;
				}

				// The synchronized wrapper locks on the same SyncRoot as the enqueuing handlers,
				// so Count is read under that lock.
				Queue threadChanges = System.Collections.Queue.Synchronized(fileChangesQ);

				if(threadChanges.Count > 0)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}

		#endregion

		#region External Methods

		public MetaFileWatcher( string directory, bool includeSubDirectories, Hashtable fileIncludeList)
		{
			if( directory == null || directory.Length == 0)
			{
				// Null and empty directories are both rejected here, before any filters load.
				throw new System.NullReferenceException("Invalid directory passed to MetaFileWatcher constructor");
			}

			try
			{
				watchedDirectory = directory;
				includeSubs = includeSubDirectories;
				fileChangesQ = new Queue();
				fileFilters = fileIncludeList;

				// get the file filters
				if( fileFilters == null)
				{
					// The passed-in list wins; preferences are read only when the caller gave
					// none, and common extensions only when both are missing or empty.
					fileFilters = new Hashtable();
					MetaDataPref dPref = MetaDataPref.GetMetaDataPref();
					fileFilters = dPref.GetPrefHashtable("FILE INCLUDE LIST");
				}

				if( fileFilters == null || fileFilters.Count == 0)
				{
					// if for some reason the filters are still not set, load common file extensions
					CommonFileExtensions cExtensions = new CommonFileExtensions();
					fileFilters = cExtensions.GetAllKnownExtensions();
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new MetaFileWatcher", e);
				throw(e);
			}
		}

		public void Start()
		{
			try
			{
				// Each call builds a new watcher, so calling Start twice attaches a second set of
				// handlers without stopping the first.
				fileWatcher = new FileSystemWatcher();
				fileWatcher.Path = watchedDirectory;
				fileWatcher.IncludeSubdirectories = includeSubs;
				// Size and attribute changes are not watched; only write times and file or
				// directory name changes raise events.
				fileWatcher.NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.FileName | NotifyFilters.DirectoryName;
				fileWatcher.Renamed += new RenamedEventHandler(MetaFile_Renamed);
				fileWatcher.Changed += new FileSystemEventHandler(MetaFile_Changed);
				// Created, Changed and Deleted all go to one handler, which branches on
				// ChangeType.
				fileWatcher.Created += new FileSystemEventHandler(MetaFile_Changed);
				fileWatcher.Deleted += new FileSystemEventHandler(MetaFile_Changed);
				fileWatcher.EnableRaisingEvents = true;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error starting file watcher", e);
				throw(e);
			}
		}

		public void Stop()
		{
			try
			{
				// Stop before Start leaves fileWatcher null, so this line throws, and the
				// exception is handled and rethrown.
				fileWatcher.EnableRaisingEvents = false;			
				fileWatcher = null;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error stopping file watcher", e);
				throw(e);
			}
		}

		/// <summary>
		/// Queues one MetaFileChangedInfo per event that passes the filter; directories always
		/// pass, files only when their extension is in fileFilters.
		/// </summary>
		public void MetaFile_Changed( object sender, FileSystemEventArgs e)
		{
			try
			{
				if( e.ChangeType == WatcherChangeTypes.Created || e.ChangeType == WatcherChangeTypes.Changed)
				{
					FileInfo fileChanged = new FileInfo(e.FullPath);
					// Both views of the path are built because FileInfo.Exists is false for a
					// directory, so the directory check below needs its own object.
					DirectoryInfo dirChanged = new DirectoryInfo(e.FullPath);
					Console.Out.WriteLine(e.FullPath);
					string fileExt = fileChanged.Extension;

					if( fileChanged.Exists)
					{
						// file attributes are set first so we can test easily for directory on the other side
						if( (fileChanged.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
						{
							MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
								Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), fileChanged.FullName, Path.GetFileName(fileChanged.Name), DateTime.Now, null, null,
								fileChanged.LastWriteTime, fileChanged.Attributes, fileChanged.Length);
					

							// this has to be syncronized because we have tested and found that some file system changes come
							// accross different threads.
							lock(fileChangesQ.SyncRoot)
							{
								fileChangesQ.Enqueue(fileInfo);
							}
												
						}
						else if ( fileFilters.Contains(fileExt.ToUpper()))
						{
							MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.File,
								Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), fileChanged.FullName, Path.GetFileName(fileChanged.Name), DateTime.Now, null, null,
								fileChanged.LastWriteTime, fileChanged.Attributes, fileChanged.Length);
					

							// this has to be syncronized because we have tested and found that some file system changes come
							// accross different threads.
							lock(fileChangesQ.SyncRoot)
							{
								fileChangesQ.Enqueue(fileInfo);
							}
						}

					}
					// the file doesn't exist but it's not deleted - it's been moved, 
					// so we need to check if it might have been a directory that was moved
					else
					{
						if( dirChanged.Exists)
						{
							MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
								Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), dirChanged.FullName, Path.GetFileName(dirChanged.Name), DateTime.Now, null, null,
								dirChanged.LastWriteTime, dirChanged.Attributes, 0);
					

							// this has to be syncronized because we have tested and found that some file system changes come
							// accross different threads.
							lock(fileChangesQ.SyncRoot)
							{
								fileChangesQ.Enqueue(fileInfo);
							}
						}
						else if( fileExt == null || fileExt.Trim().Length == 0 ||  fileFilters.Contains(fileExt.ToUpper()))
						{
							// in this case the file may have been moved out or deleted since most types of files have
							// an extension and most seek options are on, we seek to get file information 
							// if no extension, assume that it's a directory since most directories do not have extensions
							// and most files do. got to love saving I/O operations.
							
							MetaFileChangedInfo fileInfo = null;
							if(  fileExt == null || fileExt.Trim().Length == 0)
							{
								// let's give the failover directory attribute. If we wrong, we will correct when we
								// seek for directory information later
								fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
									Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), e.FullPath, Path.GetFileName(e.Name), DateTime.Now, null, null,
									DateTime.Now, FileAttributes.Directory, 0);
							}
							else
							{
								// let's give the failover file attribute, If we wrong, we will correct when we
								// actually seek for file information later
								fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.File, 
									Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), e.FullPath, Path.GetFileName(e.Name), DateTime.Now, null, null,
									DateTime.Now, FileAttributes.Normal, 0);
							}
					

							// this has to be syncronized because we have tested and found that some file system changes come
							// accross different threads.
							lock(fileChangesQ.SyncRoot)
							{
								fileChangesQ.Enqueue(fileInfo);
							}

						}
					}
				}
				else if( e.ChangeType == WatcherChangeTypes.Deleted)
				{
					// Nothing can be read from disk after a delete, so only the extension decides
					// directory versus file, and deletes are never filtered by extension.
					FileInfo deletedFile = new FileInfo(e.FullPath);
					
					string fileExt = deletedFile.Extension;
					MetaFileChangedInfo fileInfo = null;

					
					// No extension means it is treated as a directory, e.g. "Reports" is a
					// Directory and "a.doc" a File.
					if(  fileExt == null || fileExt.Trim().Length == 0)
					{
						fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
							Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), e.FullPath, Path.GetFileName(e.Name), DateTime.Now, null, null,
							DateTime.Now, FileAttributes.Normal, 0);
					}
					else
					{
						fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.File, 
							Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), e.FullPath, Path.GetFileName(e.Name), DateTime.Now, null, null,
							DateTime.Now, FileAttributes.Normal, 0);
					}

					// this has to be syncronized because we have tested and found that some file system changes come
					// accross different threads.
					lock(fileChangesQ.SyncRoot)
					{
						fileChangesQ.Enqueue(fileInfo);
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error queueing meta file change", ex);
				throw(ex);
			}
		}


		/// <summary>
		/// Like MetaFile_Changed, but it keeps the old path and name so the rename can be matched
		/// to its earlier state.
		/// </summary>
		public void MetaFile_Renamed( object sender, RenamedEventArgs e)
		{
			try
			{
				FileInfo fileChanged = new FileInfo(e.FullPath);
				DirectoryInfo dirChanged = new DirectoryInfo(e.FullPath);
				Console.Out.WriteLine(e.FullPath);
				string fileExt = fileChanged.Extension;

				if( fileChanged.Exists)
				{
					// file attributes are set first so we can test easily for directory on the other side
					if( (fileChanged.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
					{
						// A directory's size is recorded as 0; only files carry a Length.
						MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
							Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), e.FullPath, e.Name, DateTime.Now, e.OldFullPath, e.OldName,
							fileChanged.LastWriteTime, fileChanged.Attributes, 0);
					

						// this has to be syncronized because we have tested and found that some file system changes come
						// accross different threads.
						lock(fileChangesQ.SyncRoot)
						{
							fileChangesQ.Enqueue(fileInfo);
						}
												
					}
					else if ( fileFilters.Contains(fileExt.ToUpper()))
					{
						MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.File,
							Enum.GetName(typeof(WatcherChangeTypes), e.ChangeType), e.FullPath, e.Name, DateTime.Now, e.OldFullPath, e.OldName,
							fileChanged.LastWriteTime, fileChanged.Attributes, fileChanged.Length);
					

						// this has to be syncronized because we have tested and found that some file system changes come
						// accross different threads.
						lock(fileChangesQ.SyncRoot)
						{
							fileChangesQ.Enqueue(fileInfo);
						}
					}

				}
				// the file doesn't exist but it's not deleted - it's been moved, 
				// so we need to check if it might have been a directory or a file that was moved
				// in this case, it's no longer in the structure and we need to know that it is being deleted
				else
				{
					if( dirChanged.Exists)
					{
						MetaFileChangedInfo fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
							Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), e.FullPath, e.Name, DateTime.Now, e.OldFullPath, e.OldName,
							dirChanged.LastWriteTime, dirChanged.Attributes, 0);
					

						// this has to be syncronized because we have tested and found that some file system changes come
						// accross different threads.
						lock(fileChangesQ.SyncRoot)
						{
							fileChangesQ.Enqueue(fileInfo);
						}
					}
					else if( fileExt == null || fileExt.Trim().Length == 0 || fileFilters.Contains(fileExt.ToUpper()))
					{
						// in this case the file may have been moved out or deleted since most types of files have
						// an extension and most seek options are on, we seek to get file information 
						// if no extension, assume that it's a directory since most directories do not have extensions
						// and most files do. got to love saving I/O operations.
							
						MetaFileChangedInfo fileInfo = null;
						if(  fileExt == null || fileExt.Trim().Length == 0)
						{
							// let's give the failover directory attribute. If we wrong, we will correct when we
							// seek for directory information later
							fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.Directory, 
								Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), e.FullPath, e.Name, DateTime.Now, e.OldFullPath, e.OldName,
								DateTime.Now, FileAttributes.Directory, 0);
						}
						else
						{
							// let's give the failover file attribute, If we wrong, we will correct when we
							// actually seek for file information later
							fileInfo = new MetaFileChangedInfo(MetaFileChangeObject.File, 
								Enum.GetName(typeof(System.IO.WatcherChangeTypes), e.ChangeType), e.FullPath, e.Name, DateTime.Now, e.OldFullPath, e.OldName,
								DateTime.Now, FileAttributes.Normal, 0);
						}
					
						// this has to be syncronized because we have tested and found that some file system changes come
						// accross different threads.
						lock(fileChangesQ.SyncRoot)
						{
							fileChangesQ.Enqueue(fileInfo);
						}

					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error queueing meta file rename", ex);
				throw(ex);
			}
		}


		/// <summary>
		/// Returns a queue containing MetaFileChangedInfo objects which represent changes
		/// in the file system since the last startup.
		/// </summary>
		public Queue GetFileChanges()
		{
			try
			{
				if( fileChangesQ == null)
				{
					return null;
				}

				// syncronize our queue so we avoid trouble
				Queue threadChanges = System.Collections.Queue.Synchronized(fileChangesQ);

				if(threadChanges == null)
				{
					return null;
				}
				
				// get the length of our queue
				int initialQLength = threadChanges.Count;

				// create a queue to return that should be the exact same size as our original queue
				Queue changesToReturn = new Queue(threadChanges.Count);
				
				while(threadChanges.Count > 0)
				{
					// dequeue the next change
					object fileObject = threadChanges.Dequeue();
					
					// cast as a fileInfo we can use
					MetaFileChangedInfo deleteFileItem = (MetaFileChangedInfo)fileObject;
				
					// test for delete events followed by a create of the same file,
					// which together are reported as a move
					if( deleteFileItem.ChangeType.Equals("Deleted"))
					{
						// check for a pause - if queue is empty but wasn't originally, the created
						// event hasn't come yet, so put the deleted one back and give it a tick
						if( threadChanges.Count == 0 && initialQLength > 1 )
						{
							threadChanges.Enqueue(deleteFileItem);
							break;
						}

						MetaFileChangedInfo topQItem = null;

						// get the next item in the queue - if 1) its a create and 2) 
						// ticks between changes is < 600000000, 
						// we can assume this is NOT a deletion and a move
						object topOfQ = threadChanges.Count > 0 ? threadChanges.Dequeue() : null;

						if(topOfQ != null)
						{							
							topQItem = (MetaFileChangedInfo)topOfQ;
					
							// DateTime ticks are 100 ns, so 600000000 ticks is 60 seconds; a
							// create up to a minute after the delete still counts as the same
							// move.
							long changeStamp = topQItem.ChangeTime.Ticks - deleteFileItem.ChangeTime.Ticks;

							if( topQItem.ChangeType.Equals("Created") && Path.GetFileName(deleteFileItem.FileName).Equals(Path.GetFileName(topQItem.FileName))  && changeStamp < 600000000 )
							{
								// Same name, same path under a minute apart yields only the create:
								// the delete is dropped.
								if( !topQItem.FullPath.Equals(deleteFileItem.FullPath))
								{
									// The Moved entry keeps the delete's object type, times and
									// attributes, but takes the new name and path.
									deleteFileItem.ChangeType = "Moved";
									deleteFileItem.OldFileName = deleteFileItem.FileName;
									deleteFileItem.OldFullPath = deleteFileItem.FullPath;
									deleteFileItem.FileName = topQItem.FileName;
									deleteFileItem.FullPath = topQItem.FullPath;
									
									// return the move in place of the deleted and created changes
									changesToReturn.Enqueue(deleteFileItem);
								}
								else
								{
									changesToReturn.Enqueue(topQItem);
								}
							}
							else
							{
								// this happens if a directory or file was deleted
								changesToReturn.Enqueue(deleteFileItem);
								// The item dequeued after the delete is not itself checked for
								// being a delete, so a delete in that place is never paired.
								changesToReturn.Enqueue(topQItem);
							}
						}
						else
						{
							// this happens if a directory or file was deleted and this was
							// the last messge in the queue
							changesToReturn.Enqueue(deleteFileItem);							
						}
					}
					else
					{								
						changesToReturn.Enqueue(deleteFileItem);								
					}
				}
			
				return changesToReturn;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting file changes", e);
				throw(e);
			}
		}

		#endregion
	}
}
