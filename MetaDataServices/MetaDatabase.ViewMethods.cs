using System;
using System.Collections;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Summary description for MetaDatabase_ViewMethods.
	/// This file is part of the MetaDatabase class definition, which contains methods
	/// for retrieving folders, items, and related objects from the metadata database.
	/// </summary>
	public partial class MetaDatabase
	{
		#region Private Methods
		private ArrayList GetSubFolders(string folderId, bool unassigned, string orderBySql)
		{
			ArrayList folders;
			string unassignedSql;
			string orderBy;
			string sql;
			string name, fid;
			MetaDataFolderType folderType;
			string atcId;
			int childFolderCount;
			MetaDataFolder folder;
			
			try
			{
				//makes sure the db connection is open
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				folders = new ArrayList();
				folderId = this.EscapeLiteral(folderId);
				unassignedSql = " ";
				if (unassigned)
				{
					// A contact is left out by its name, so its own folder under Contacts goes too.
					unassignedSql = "and f.fldrname not in " +
						" (select c.fldrname from VPFOLDER p, " +
						" VPFOLDERHIERARCHY sh, VPFOLDER c " +
						" where p.fldrid = sh.parentfldrid and c.fldrid = sh.childfldrid " + 
						" and p.fldrtype in (" + 
						((int)MetaDataFolderType.BlackberryEmailFolder).ToString() + "," +
						((int)MetaDataFolderType.GoodForMobilityEmailFolder).ToString() + "," +
						((int)MetaDataFolderType.WebOSEmailFolder).ToString() + "," +
						((int)MetaDataFolderType.Unknown).ToString() + "," +
						((int)MetaDataFolderType.UserAndComp).ToString() + "," +
						((int)MetaDataFolderType.Contact).ToString() + ")" +
						")";
				}

				orderBy = "ORDER BY F.FLDRNAME";
				if (orderBySql != null)
				{
					orderBy = orderBySql;
				}

				sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) " +
					"SUBFOLDERCOUNT FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
					"WHERE F.FLDRID = H.CHILDFLDRID " +
					"AND H.PARENTFLDRID = '" + folderId + "' " + 
					unassignedSql + orderBy;

				//The FireBird database does not support scalar-select, so
				//we will have to issue a separate SQL statement per row to
				//obtain the count of sub folders for a given folder.
				string sqlTEMP = "(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) " +
					"SUBFOLDERCOUNT ";
				if (this.gDbType == JalrolioDbType.Firebird)
				{
					sqlTEMP = "3 SUBFOLDERCOUNT ";
				}

				sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					sqlTEMP + 
					"FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
					"WHERE F.FLDRID = H.CHILDFLDRID " +
					"AND H.PARENTFLDRID = '" + folderId + "' " + 
					unassignedSql + "order by F.FLDRNAME";

				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();

				while (this.gIDReader.Read())
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know there is always at least one child folder in it
					}

					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
					folders.Add(folder); 
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
			return folders;
		}

		private string EscapeLiteral(string value)
		{
			if (value == null)
			{
				return null;
			}
			return this.CheckData(value);
		}
		#endregion

		public System.Data.DataTable GetSubFoldersA(string folderId)
		{
			string unassignedSql;
			string orderBy;
			string sqlTEMP;
			string sql;
 
			string unassignedFolderId;

			try
			{
				if (!IsDbOpen())
				{
					Open();
				}
				ArrayList folders = new ArrayList();
				unassignedSql = " ";

				orderBy = "AND H.PARENTFLDRID = '" + this.EscapeLiteral(folderId) + "' ";
				unassignedFolderId = "";
				if (folderId == "ALL") {
					unassignedFolderId = " DISTINCT ";
					orderBy = " AND F.FLDRTYPE='0' ";
				}

				sqlTEMP = "(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) " + "SUBFOLDERCOUNT ";
				if (this.gDbType == JalrolioDbType.Firebird)
				{
					sqlTEMP = "3 SUBFOLDERCOUNT ";
				}

				sql = "SELECT " + unassignedFolderId + " F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " + sqlTEMP + "FROM VPFOLDER F, VPFOLDERHIERARCHY H " + "WHERE F.FLDRID = H.CHILDFLDRID " + orderBy + unassignedSql + "order by F.FLDRNAME";

				gIDbCommand.CommandText = sql;
				DataTable folderDataTable = new DataTable("folders");
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				folderDataTable.Load(this.gIDReader);

				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return folderDataTable;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}

		}



		/// <summary>
		/// Gets a sub-folder by name.
		/// </summary>
		/// <param name="folderId"></param>
		/// <param name="subFolderName"></param>
		/// <returns></returns>
		public MetaDataFolder GetSubFolderByName(string folderId, string subFolderName)
		{
			if (folderId == null || folderId.Trim().Length == 0)
			{
				throw new ArgumentNullException("folderId");
			}
			if (subFolderName == null || subFolderName.Trim().Length == 0)
			{
				throw new ArgumentNullException("subFolderName");
			}

			string name, fid, sql, clnSubFolderName;
			MetaDataFolder folder;
			MetaDataFolderType folderType;
			string atcId;
			int childFolderCount;

			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				clnSubFolderName = this.CheckData(subFolderName);
				folderId = this.CheckData(folderId);

				// Using the Advanced Navigation hack, we want to re-use the
				// JalrolioTriggersCppDLL native code at VPJalrolioTriggers.cpp's
				// AfterDeleteValidationData() method to delete mobile folders on the fly.
				// So we need to change the SQL to perform a case insensitivee search so that
				// it will find the folder in the database.
				// We are not yet opening the whole system to frequent case-insensitive searching, 
				// because this code is only used for Advanced Navigation presently, and the other
				// code places in upstream are classes DataLoader4 and DataExtractor4,
				// and may break if we allow case insensitivity everywhere down here in the server
				// tier where folder names are supposed to be exactly matching.
				sql = null;

			

				switch (this.gDbType)
				{
					case JalrolioDbType.Firebird:
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
							"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
							"FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
							"WHERE F.FLDRID = H.CHILDFLDRID " +
							"AND H.PARENTFLDRID = '" + folderId + "' " +
							"AND UPPER(F.FLDRNAME) = UPPER('" + clnSubFolderName + "') " +
							"ORDER BY F.FLDRNAME";
						break;
					case JalrolioDbType.MSDE:
					default:
						//Default to JalrolioDbType.MSDE
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
							"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
							"FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
							"WHERE F.FLDRID = H.CHILDFLDRID " +
							"AND H.PARENTFLDRID = '" + folderId + "' " +
							"AND F.FLDRNAME = '" + clnSubFolderName + "' " +
							"ORDER BY F.FLDRNAME";
							break;
				}

		

				folder = null;
				

				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();

				if (this.gIDReader.Read())
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know there is always at least one child folder in it
					}
					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
				}
				this.gIDReader.Close();
				((IDisposable)this.gIDReader).Dispose();
				this.gIDReader = null;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					((IDisposable)this.gIDReader).Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
			return folder;
		}

		/// <summary>
		/// Gets the sub folder hierarchy items for a given folder id.
		/// </summary>
		/// <param name="folderId"></param>
		/// <returns></returns>
		public ArrayList GetSubFolderHierarchyItems(string folderId)
		{
			string hid, phierid, chierid;
			MetaDataFolderHierarchy folder;
			string sql;

			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				ArrayList list = new ArrayList();
				sql = "SELECT H.HID, H.PARENTFLDRID, H.CHILDFLDRID FROM VPFOLDERHIERARCHY H " +
					"WHERE H.PARENTFLDRID = '" + this.EscapeLiteral(folderId) + "' ";

				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();

				while (this.gIDReader.Read())
				{
					hid = this.gIDReader.GetString(0);
					phierid = this.gIDReader.GetString(1);
					chierid = this.gIDReader.GetString(2);

					folder = new MetaDataFolderHierarchy(hid, phierid, chierid);
					list.Add(folder);
				} // go to the next folder
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return list;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folder hierarchy items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Recursively gets the metadata folders in the metadata folder tree.
		/// </summary>
		/// <param name="path"></param>
		/// <param name="folderId"></param>
		/// <param name="list"></param>
		private void GetFolders(string path, string folderId, ArrayList list)
		{
			int i;
			string name, fid, sql;
			MetaDataFolderType folderType;
			MetaDataFolder folder;
			ArrayList folders;
			ArrayList folderNames;
			string tempPath;

			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}
				folders = new ArrayList();
				folderNames = new ArrayList();
				sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
					"WHERE F.FLDRID = H.CHILDFLDRID " +
					"AND H.PARENTFLDRID = '" + this.EscapeLiteral(folderId) + "' " +
					"ORDER BY F.FLDRNAME";

				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();

				while (this.gIDReader.Read()) 
				{
					try
					{
						name = this.gIDReader.GetString(0);
						fid = this.gIDReader.GetString(1);
						folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
						folder = new MetaDataFolder(fid, path + name, folderType);
						list.Add(folder);
						folders.Add(fid);
						folderNames.Add(name);
					}
					catch (Exception)
					{ continue; } // go to the next folder
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				//for each folder in list folders, call this.GetFolders(path, folderId, list)
				for (i = 0; i < folders.Count; i++)
				{
					fid = (string)folders[i];
					tempPath = path + (string)folderNames[i] + "\\";
					GetFolders(tempPath, fid, list); //recursion
				}
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets a list of root metadata folders.
		/// </summary>
		public ArrayList GetRootFolders()
		{
			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}
				ArrayList list = new ArrayList();
				string sql = null;

				
				switch (this.gDbType)
				{
					case JalrolioDbType.Firebird:
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID FROM VPFOLDER F, VPFOLDERHIERARCHY H " +
							"WHERE F.FLDRID = H.CHILDFLDRID " +
							"AND H.PARENTFLDRID = 'ROOT' " + 
							"ORDER BY F.FLDRNAME";
						break;
					case JalrolioDbType.MSDE:
					default:
					//Default to JalrolioDbType.MSDE.
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID FROM VPFOLDER F WHERE F.FLDRID IN " + 
							"(SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = 'ROOT') " +
							"ORDER BY F.FLDRNAME";
						break;
				}
		
				

				this.gIDbCommand.CommandText = sql;
				try
				{
					this.gIDReader = this.gIDbCommand.ExecuteReader();
				}
				catch
				{
					//Then we know the jalrolio tables have probably not been created
					//yet in the database.
					this.CreateTables();
					this.gIDbCommand.CommandText = sql;
					this.gIDReader = this.gIDbCommand.ExecuteReader();
				}

				while (this.gIDReader.Read())
				{
					MetaDataFolder folder = this.ReadMetaDataFolder();
					list.Add(folder);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				//Here we iterate through each folder to get the child count.
				for (int i = 0; i < list.Count; i++)
				{
					MetaDataFolder folder = (MetaDataFolder)list[i];
					folder.ChildFolderCount = this.GetSubFolderCount(folder.FolderId);
					list[i] = folder;
				}
				return list;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets a metadata folder given its path.
		/// </summary>
		/// <param name="parentFolderId"></param>
		/// <param name="folderPath"></param>
		public MetaDataFolder GetFolderByPath(string parentFolderId, string folderPath)
		{
			if (parentFolderId == null || parentFolderId.Trim().Length == 0)
			{
				throw new ArgumentNullException("parentFolderId");
			}
			if (folderPath == null || folderPath.Trim().Length == 0)
			{
				throw new ArgumentNullException("folderPath");
			}
			string[] pathSubfolders;
			string folderId;
			MetaDataFolder folder;
			string subName;

			try
			{
				// Folder paths are written with backslashes ("Jalrolio\\Scanned Content") on every platform.
				pathSubfolders = folderPath.Split('\\');
				folderId = parentFolderId;
				folder = null;
					
				foreach (string tempSubFolder in pathSubfolders)
				{
					subName = tempSubFolder;
					if (subName.EndsWith(":"))
					{
						subName = subName + "\\";
					}
					folder = this.GetSubFolderByName(folderId, subName);
					if (folder == null)
					{
						return null;
					}
					folderId = folder.FolderId;
				} // go to the next sub named folder 		 
				return folder;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting folder by path", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets a given metadata folder given its folder ID. If the
		/// folder is not found, then it returns null.
		/// </summary>
		/// <param name="folderId"></param>
		/// <returns></returns>
		public MetaDataFolder GetFolderById(string folderId)
		{
			if (folderId == null || folderId.Trim().Length == 0)
			{
				throw new ArgumentNullException("folderId");
			}
			try
			{
				string sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
					"FROM VPFOLDER F " +
					"WHERE F.FLDRID = '" + this.EscapeLiteral(folderId) + "'";
				
				this.gIDbCommand.CommandText = sql;

				string name;
				string fid;
				MetaDataFolder folder = null;
				MetaDataFolderType folderType;
				string atcId;
				int childFolderCount;

				this.gIDReader = this.gIDbCommand.ExecuteReader();
				if (this.gIDReader.Read()) 
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know 
						//there is always at least one child folder in it
					}
					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return folder;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting folder by path", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets a Metadata folder by the tuple <FolderName, IndexID>.
		/// </summary>
		/// <param name="folderName"></param>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public MetaDataFolder GetFolderByNameAndIndex(string folderName, string indexId)
		{
			if (folderName == null || folderName.Trim().Length == 0)
			{
				throw new ArgumentNullException("folderName");
			}
			if (indexId == null || indexId.Trim().Length == 0)
			{
				throw new ArgumentNullException("indexId");
			}

			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				folderName = CheckData(folderName);
				indexId = CheckData(indexId);
				string sql = null;

			
				switch (this.gDbType)
				{
					case JalrolioDbType.Firebird:
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
							"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
							"FROM VPFOLDER F " +
							"WHERE F.ATCID = '" + indexId + "' " +
							"AND UPPER(F.FLDRNAME) = UPPER('" + folderName + "') " +
							"ORDER BY F.FLDRNAME";
						break;
					
					case JalrolioDbType.MSDE:
					default:
						//Default to JalrolioDbType.MSDE.
						sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
							"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
							"FROM VPFOLDER F " +
							"WHERE F.ATCID = '" + indexId + "' " +
							"AND F.FLDRNAME = '" + folderName + "' " +
							"ORDER BY F.FLDRNAME";

							break;
				}

		
				this.gIDbCommand.CommandText = sql;

				string name;
				string fid;
				MetaDataFolder folder = null;
				MetaDataFolderType folderType;
				string atcId;
				int childFolderCount;

				this.gIDReader = this.gIDbCommand.ExecuteReader();
				if (this.gIDReader.Read()) 
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know there is always at least one child folder in it
					}
					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return folder;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting folder by name and index", ex);
				throw ex;
			}
		}

		public string[] GetContactByOutlookItemID(string outlookItemId)
		{
			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				string sql = "SELECT F.FLDRNAME FROM VPFOLDER F, VPATTRINDEXELEMENT EE WHERE F.ATCID = EE.ATCID AND EE.ATID " +
					" IN (SELECT  E.ATID FROM VPATTRINDEXELEMENT E , VPATTRINDEXOBJECT I WHERE E.ATCID " +
					" = I.ATCID AND I.OBJID = '" + this.EscapeLiteral(outlookItemId) + "') AND FLDRTYPE IN (" + ((int)MetaDataFolderType.MDAttr_Person_Directory).ToString() +
					") GROUP BY F.FLDRNAME" ;
				this.gIDbCommand.CommandText = sql;
				
				ArrayList contactList = new ArrayList();
				
				string folderName;
				
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while (this.gIDReader.Read())
				{
					folderName = this.gIDReader.GetString(0);
					contactList.Add(folderName);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				if (contactList.Count > 0)
				{
					string[] contactListString = (string[])contactList.ToArray(typeof(string));
					return contactListString;
				}
				else
				{
					return null;
				}
				
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting contact list from Outlook Item", ex);
				throw ex;
			}
		}


		/// <summary>
		/// Gets an array of metadata folders given an index id.
		/// </summary>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public MetaDataFolder[] GetFoldersByIndex(string indexId)
		{
			try
			{
				ArrayList meta = new ArrayList();
				string sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
					"FROM VPFOLDER F " +
					"WHERE F.ATCID = '" + this.EscapeLiteral(indexId) + "' " +
					"ORDER BY F.FLDRNAME";
        
				this.gIDbCommand.CommandText = sql;

				string name;
				string fid;
				MetaDataFolder folder;
				MetaDataFolderType folderType;
				string atcId;
				int childFolderCount;

				this.gIDReader = this.gIDbCommand.ExecuteReader();
					
				while (this.gIDReader.Read()) 
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know there is always at least one child folder in it
					}
					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
					meta.Add(folder);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				MetaDataFolder[] folders = (MetaDataFolder[])meta.ToArray(typeof(MetaDataFolder));
	 
				return folders;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting folders by index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets an array of metadata folders given a folder type.
		/// </summary>
		/// <param name="folderType"></param>
		/// <returns></returns>
		public MetaDataFolder[] GetFoldersByType(MetaDataFolderType folderType)
		{
			return this.GetFoldersByTypeAndName(null, folderType);
		}

		/// <summary>
		/// Gets an array of metadata folders given a name.
		/// </summary>
		/// <param name="folderName"></param>
		/// <returns></returns>
		public MetaDataFolder[] GetFoldersByName(string folderName)
		{
			return this.GetFoldersByTypeAndName(folderName, null);
		}

		/// <summary>
		/// Gets an array of metadata folders given a name and folder type.
		/// </summary>
		/// <param name="folderName"></param>
		/// <param name="folderType"></param>
		/// <returns></returns>
		public MetaDataFolder[] GetFoldersByTypeAndName(string folderName, MetaDataFolderType folderType)
		{
			return this.GetFoldersByTypeAndName(folderName, new MetaDataFolderType[] {folderType});
		}

		/// <summary>
		/// Gets an array of metadata folders given a name and folder types.
		/// </summary>
		/// <param name="folderName"></param>
		/// <param name="folderTypes"></param>
		/// <returns></returns>
		public MetaDataFolder[] GetFoldersByTypeAndName(string folderName, MetaDataFolderType[] folderTypes)
		{
			try
			{
				folderName = this.EscapeLiteral(folderName);
				string whereClause = null;
				if (folderTypes != null)
				{
					for (int i = 0; i < folderTypes.GetLength(0); i++)
					{
						MetaDataFolderType currentType = (MetaDataFolderType)folderTypes[i];
						if (i == 0) 
						{
							whereClause = "(" + (int)currentType;
						}
						else 
						{
							whereClause = whereClause + "," + (int)currentType;
						}
					} // Go around for the next folder type in the array
					if (whereClause != null) 
					{
						whereClause = whereClause + ")";
					}
				}


				ArrayList meta = new ArrayList();
				string sql = "SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
					"FROM VPFOLDER F ";
			
				switch (this.gDbType) 
				{
					case JalrolioDbType.Firebird:
						if (folderName != null && whereClause != null) 
						{
							sql = sql + "WHERE UPPER(F.FLDRNAME) = UPPER('" + folderName + "') AND F.FLDRTYPE IN " + whereClause + " ORDER BY F.FLDRID";
						}
						else if (folderName != null) 
						{
							sql = sql + "WHERE UPPER(F.FLDRNAME) = UPPER('" + folderName + "') ORDER BY F.FLDRID";
						}
						else if (whereClause != null) 
						{
							sql = sql + "WHERE F.FLDRTYPE IN " + whereClause + " ORDER BY F.FLDRID";
						}
						else 
						{
							return null;
						}
						break;
					case JalrolioDbType.MSDE:
					default:
						if (folderName != null && whereClause != null) 
						{
							sql = sql + "WHERE F.FLDRNAME = '" + folderName + "' AND F.FLDRTYPE IN " + whereClause + " ORDER BY F.FLDRID";
						}
						else if (folderName != null) 
						{
							sql = sql + "WHERE F.FLDRNAME = '" + folderName + "' ORDER BY F.FLDRID";
						}
						else if (whereClause != null) 
						{
							sql = sql + "WHERE F.FLDRTYPE IN " + whereClause + " ORDER BY F.FLDRID";
						}
						else 
						{
							return null;
						}
						break;
				}

				this.gIDbCommand.CommandText = sql;

				string name;
				string fid;
				MetaDataFolderType folderType;
				string atcId;
				int childFolderCount;
				MetaDataFolder folder;

				this.gIDReader = this.gIDbCommand.ExecuteReader();

				while (this.gIDReader.Read()) 
				{
					name = this.gIDReader.GetString(0);
					fid = this.gIDReader.GetString(1);
					folderType = (MetaDataFolderType)this.gIDReader.GetInt32(2);
					atcId = this.gIDReader.GetString(3);
					childFolderCount = this.gIDReader.GetInt32(4);
					if (folderType >= MetaDataFolderType.MDSpecial_Start)
					{
						childFolderCount = 1; //since this is an index, we know there is always at least one child folder in it
					}
					folder = new MetaDataFolder(fid, name, folderType, atcId, childFolderCount);
					meta.Add(folder);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				MetaDataFolder[] folders = (MetaDataFolder[])meta.ToArray(typeof(MetaDataFolder));
				return folders;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting folders by index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Gets the index items for a given index ID.
		/// </summary>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public ArrayList GetIndexItems(string indexId)
		{
			return this.GetIndexItems(indexId, false);
		}

		/// <summary>
		/// Gets the index items for a given index ID.
		/// </summary>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public ArrayList GetIndexItems(String indexId, bool orderByType)
		{
			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				ArrayList list = new ArrayList();
				string orderByClause = "ORDER BY O.OBJNAME, O.OBJMODIFIED";
				if (orderByType)
				{
					orderByClause = "ORDER BY O.OBJTYPE, O.OBJNAME, O.OBJMODIFIED";
				}
				string sql = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, " +
					"O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O, VPATTRINDEXOBJECT OI WHERE O.OBJID = OI.OBJID AND OI.ATCID = " +
					"'" + this.EscapeLiteral(indexId) + "' " + orderByClause; 
				
				this.gIDbCommand.CommandText = sql;

				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while (this.gIDReader.Read())
				{
					MetaDataItem item = this.ReadMetaDataItem();
					list.Add(item);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return list;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public string[] GetIndexIdsWithAttrId(string attrId)
		{
			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}
				string sql = "SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + this.EscapeLiteral(attrId) + "'";
				this.gIDbCommand.CommandText = sql;
				ArrayList indexIds = new ArrayList();
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while (this.gIDReader.Read())
				{
					string indexId = this.gIDReader.GetString(0);
					indexIds.Add(indexId);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				string[] indexIdsArray = new string[indexIds.Count];
				indexIds.CopyTo(indexIdsArray, 0);
				return indexIdsArray;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public string[] GetIndexIdsWithAttrIdWithoutAttrId(string attrId, string withoutAttrId)
		{
			try
			{
				if (!this.IsDbOpen())
				{
					this.Open();
				}
				string sql = "SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + this.EscapeLiteral(attrId) + "'" +
					" AND ATCID NOT IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + this.EscapeLiteral(withoutAttrId) + "')";
				this.gIDbCommand.CommandText = sql;
				ArrayList indexIds = new ArrayList();
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while (this.gIDReader.Read())
				{
					string indexId = this.gIDReader.GetString(0);
					indexIds.Add(indexId);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				string[] indexIdsArray = new string[indexIds.Count];
				indexIds.CopyTo(indexIdsArray, 0);
				return indexIdsArray;
			}
			catch (Exception ex)
			{
				if (this.gIDReader != null && !this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}
	}
}
