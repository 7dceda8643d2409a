using System;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	///<summary>
	/// Object that stores Meta Data Folder information.
	///</summary>
	public class MetaDataFolder : MetaDataObject
	{
		///<summary>
		/// Create a meta data folder object
		///</summary>
		///<param name="folderId">Folder Identifier</param>
		///<param name="folderName">Folder Name</param>
		///<param name="folderType">Folder Type: Source or Instance</param>
		///<param name="indexId">Attribute Collection ID</param>
		///<param name="childFolderCount">Number of child folders</param>
		///<returns>Class instance</returns>
		public MetaDataFolder(string folderId, string folderName, MetaDataFolderType folderType, string indexId, int childFolderCount)
			: this(folderId, folderName, folderType, indexId)
		{
			try
			{
				// The four-argument constructor has already run through the this() chain, so only
				// the child count is left to set.
				childCount = childFolderCount;
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error processing meta data folder constructor", e);
				throw e;
			}
		}

		///<summary>
		/// Create a meta data folder object without an attribute collection
		///</summary>
		public MetaDataFolder(string folderId, string folderName, MetaDataFolderType folderType)
			: this(folderId, folderName, folderType, null)
		{
		}

		///<summary>
		/// Get/Set Folder Type of folder
		///</summary>
		public MetaDataFolderType FolderType
		{
			get
			{
				return fldrType;	
			}
			set
			{
				fldrType = value;
			}
		}
		///<summary>
		/// Get/Set Folder ID
		///</summary>
		public string FolderId
		{
			get
			{
				return fldrId;
			}
			set
			{
				fldrId = value;
			}
		}
		///<summary>
		/// Get/Set Folder Name
		///</summary>
		public string FolderName
		{
			get
			{
				return fldrName;
			}
			set
			{
				// Names longer than VPFOLDER_FLDRNAME (512) are cut down to fit the database
				// column rather than rejected.
				if (value != null && value.Length > MetaDatabase.VPFOLDER_FLDRNAME)
				{
					fldrName = value.Substring(0, MetaDatabase.VPFOLDER_FLDRNAME);
				}
				else
				{
					fldrName = value;
				}
			}
		}
		///<summary>
		/// Get/Set Attribute Collection ID
		///</summary>
		public string IndexId
		{
			get
			{
				return aiId;
			}
			set
			{
				aiId = value;
			}
		}

		///<summary>
		/// Get/Set child folder count
		///</summary>
		public int ChildFolderCount
		{
			get
			{
				return childCount;
			}
			set
			{
				childCount = value;
			}
		}

		private MetaDataFolderType fldrType = MetaDataFolderType.None;
		private string fldrId = null;
		private string fldrName = null;
		private string aiId = null;
		private int childCount = 0;
	
		///<summary>
		/// Create a meta data folder object
		///</summary>
		///<param name="folderId">Folder Identifier</param>
		///<param name="folderName">Folder Name</param>
		///<param name="folderType">Folder Type: Source or Instance</param>
		///<param name="indexId">Attribute Collection ID</param>
		///<returns>Class instance</returns>
		public MetaDataFolder(string folderId, string folderName, MetaDataFolderType folderType, string indexId)
		{
			try
			{
				// A null or blank name is rejected with ArgumentNullException.
				if (folderName == null || folderName.Trim().Length == 0)
					throw new ArgumentNullException("folderName");
				fldrId = folderId;
				// Truncates the name to the same limit as the FolderName setter.
				if (folderName != null && folderName.Length > MetaDatabase.VPFOLDER_FLDRNAME)
				{
					fldrName = folderName.Substring(0, MetaDatabase.VPFOLDER_FLDRNAME);
				}
				else
				{
					fldrName = folderName;
				}
				fldrType = folderType;
				aiId = indexId;
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error create meta data folder", e);
				throw e;
			}
		}

		///<summary>
		/// Compare two folder items
		///</summary>
		///<param name="value">Object being used to compare against this class</param>
		///<returns>An integer representing wether this class is greater, less than or equal to the passed in object</returns>
		public int CompareTo(Object value)
		{
			try
			{
				// Types are matched by full type name, so a subclass instance counts as a
				// different type and is ordered by type name.
				if (value.GetType().ToString().Equals(this.GetType().ToString()))
				{
					MetaDataFolder x = (MetaDataFolder) value;
					// Ordering is by name first and then by folder type; a null fldrName throws
					// here.
					int compareCount = fldrName.CompareTo(x.FolderName);

					if (compareCount == 0)
					{
						return fldrType.CompareTo(x.FolderType);
					}
					else
					{
						return compareCount;
					}
				}
				else
				{
					// The result has the opposite sign to the usual convention (other compared to
					// this), so mixed-type lists sort by type name in reverse.
					return value.GetType().ToString().CompareTo(this.GetType().ToString());
				}
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error comparing two data folders", e);
				throw e;
			}
		}

		///<summary>
		///	Get a unique key from the folder to use as an index
		///</summary>
		///<returns>A unique key to represent this object</returns>
		public string GetKey()
		{
			try
			{
				// The key joins name, type and collection id with no separator, so different pairs
				// such as ("ab","c") and ("a","bc") can give the same key.
				return fldrName + fldrType.ToString() + aiId;
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error getting key for " + this.GetType().ToString(), e);
				throw e;
			}
		}

		///<summary>
		///	Update an object of this type to use the latest values
		///	using values from another object
		///</summary>
		///<param name="newObject">Meta data object containing new values</param>
		///<returns>Integer representing the success fo the update opration.  1 = Object updated</returns>
		public int UpdateObject(MetaDataObject newObject)
		{
			try
			{
				// The update only happens when the type names match exactly; otherwise it returns
				// -1 and leaves this object unchanged.
				if (newObject.GetType().ToString().Equals(this.GetType().ToString()))
				{
					MetaDataFolder x = (MetaDataFolder) newObject;
					// Assigning through the property applies the same name-length truncation.
					this.FolderName = x.FolderName;
					this.FolderType = x.FolderType;
					// FolderId and ChildFolderCount are left unchanged, so the object keeps its
					// identity.
					this.IndexId = x.IndexId;
					return 1;
				}
				else
				{
					return -1;
				}
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error updating object", e);
				throw e;
			}
		}
	}
}
