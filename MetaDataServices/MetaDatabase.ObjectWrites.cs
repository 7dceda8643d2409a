namespace MetaDataServices
{
	using System;
	using System.Data;
	using System.Collections;

	public partial class MetaDatabase
	{
		/// <summary>
		/// Add an attrIndex to list of attr indexes that have been refreshed this session
		/// </summary>
		/// <param name="indexId">Attr index id for index refreshed</param>
		public void AddRefreshIndex(string indexId)
		{
			// The ArgumentNullException thrown below is also logged by the catch before it is
			// rethrown.
			try
			{
				if(indexId == null)
					throw new ArgumentNullException("indexId");
				if(IsDbOpen() == false)
					Open();

				// Any matching row is removed before the insert, so calling this twice for the
				// same index should leave one REFRESH entry rather than fail or duplicate.
				MetaDataFolderHierarchy fdrlink = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), "REFRESH", indexId);
				DeleteObject(fdrlink);
				InsertObject(fdrlink);
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error adding refresh index to database", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Remove an attr index id from the list of refreshed attr indexes
		/// </summary>
		/// <param name="indexId">Attr index id to remove</param>
		public bool RemoveRefreshIndex(string indexId)
		{
			try
			{
				if(indexId == null)
					throw new ArgumentNullException("indexId");
				if(IsDbOpen() == false)
					Open();

				// Stays 0 if the delete is skipped by the swallowed reader error below, so the
				// method then reports false.
				int rowsdel = 0;
				try
				{
					rowsdel = RunNonQuery("DELETE FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = 'REFRESH' AND CHILDFLDRID = '" + EscapeSqlLiteral(indexId) + "'");
				}
				catch(Exception ex)
				{
					// A delete that collides with a reader still open on the shared connection is
					// ignored and treated as nothing removed. Every other error still propagates.
					if(ex.Message.StartsWith("There is already an open DataReader") == false)
						throw ex;
				}
				// True only when at least one REFRESH row for this index was actually deleted.
				if(rowsdel > 0)
					return true;
				else
					return false;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error removing refresh index from database", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Clear all attr index ids from the list of refreshed attr indexes
		/// </summary>
		public void ClearAllRefreshIndexes()
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
				
				// Uses the no-timeout variant because this removes every REFRESH row in one
				// statement.
				RunNonQueryWithoutTimeout("DELETE FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = 'REFRESH'");
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error removing refresh index from database", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Get search tokens/ keys hashtable
		/// </summary>
		public Hashtable GetSearchTokens(string sType)
		{
			try
			{

				string sName = "";
				string sId = "";
				string sSQL = "";
				Hashtable searchTokens = new Hashtable();

				// Firebird catalogues get an empty table and no query is run.
				if(gDbType == JalrolioDbType.Firebird)
					return searchTokens;

				if(IsDbOpen() == false)
					Open();
				
				// Each query returns the id in column 0 and the name in column 1, both read as text.
				// A query with a single column uses the id as the name.
				switch(sType)
				{
					case "Folders":
						sSQL = "select objname from VPOBJECT where objpath ='" + sType + "'";
						break;
					case "ACT":
						sSQL = "select fldrid, fldrname from VPFOLDER where fldrtype in (" + ( (int)JalrolioFolderType.ACT_HIER0).ToString() + "," + ( (int)JalrolioFolderType.ACT_HIER1).ToString() + ") order by fldrname";
						break;
					case "OneShot":
						sSQL = "select 'Oracle'";
						break;
					default:
						sSQL = "select 1,'Oracle' union select 2,'powerbuilder'";
						break;
				}
				gIDbCommand.CommandText = sSQL;
				gIDReader = gIDbCommand.ExecuteReader();

				while(gIDReader.Read()) 
				{
					sId = Convert.ToString(gIDReader.GetValue(0));
					sName = gIDReader.FieldCount > 1 ? Convert.ToString(gIDReader.GetValue(1)) : sId;
					// Hashtable.Add throws if two rows share a name, which aborts the whole load.
					searchTokens.Add(sName, sId);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return searchTokens;
			}
			catch(Exception ex)
			{
				// The reader is a shared field on the connection. If it were left open, the next
				// command on this connection could not run.
				if(gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error populating search token hash table.", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Get search tokens/ keys hashtable
		/// </summary>
		public Hashtable GetSearchTokens()
		{
			try
			{
				Hashtable searchTokens = new Hashtable(10000);
				// Firebird catalogues get an empty table and no query is run.
				if(gDbType == JalrolioDbType.Firebird)
					return searchTokens;

				if(IsDbOpen() == false)
					Open();
				
				// Person names stored as "Last, First" are keyed as "First Last", so "Smith, John"
				// becomes "John Smith". Names shorter than 4 characters and Month, Year and Day
				// terms are never loaded.
				string sSQL = "SELECT ATID, CASE WHEN ATTYPE = 'Person' THEN CASE WHEN CHARINDEX(',', ATNAME) > 0 THEN LTRIM(RTRIM(SUBSTRING(ATNAME, CHARINDEX(',', ATNAME) + 1, LEN(ATNAME) - CHARINDEX(',', ATNAME) + 1))) + ' ' + SUBSTRING(ATNAME, 0, CHARINDEX(',', ATNAME)) ELSE ATNAME END ELSE ATNAME END ATKEY, ATTYPE, ATNAME FROM VPATTR WHERE LEN(ATNAME) >= 4 AND ATTYPE NOT IN ('Month', 'Year', 'Day') ORDER BY ATNAME";
				gIDbCommand.CommandText = sSQL;
				gIDReader = gIDbCommand.ExecuteReader();

				string sId = "";
				string sKey = "";
				string sName = "";
				string sType = "";
				MetaDataAttr thisAttr;
				MetaDataAttr attrInCollection;

				while(gIDReader.Read()) 
				{
					sId = gIDReader.GetString(0);
					sKey = gIDReader.GetString(1);
					sName = gIDReader.GetString(2);
					sType = gIDReader.GetString(3);
					thisAttr = new MetaDataAttr(sId, sType, sName);
					// Keys are upper-cased, so terms that differ only by case compete for the same
					// slot.
					if(searchTokens.Contains(sKey.ToUpper()))
					{
						//check if there is another entry in the hashtable with the same identifier, we need to be able to
						//tell apart terms that have the same description e.g. 1950 a year, 1950 a day
						attrInCollection = (MetaDataAttr)searchTokens[sKey.ToUpper()];
						// Only one term per key is kept. A later row replaces the stored one only
						// when it compares lower.
						if(thisAttr.CompareTo(attrInCollection) < 0)
							searchTokens[sKey.ToUpper()] = thisAttr;
					}
					else
					{
						//add new item to collection
						searchTokens.Add(sKey.ToUpper(), thisAttr);
					}
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return searchTokens;
			}
			catch (Exception ex)
			{
				if(gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error loading hash table with objects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Select sql based on object name 
		/// </summary>
		public Hashtable LoadHashtable(string objectName)
		{
			try
			{
				if(objectName == null || objectName.Length == 0)
					throw new ArgumentNullException("Null objectname passed to load hashtable");
				if(IsDbOpen() == false)
					Open();
					
				// The SQL is chosen by GetLoadSqlFromObjectName, and the reader used in the switch
				// must match its column layout.
				string sqlstr = GetLoadSqlFromObjectName(objectName);
				gIDbCommand.CommandText = sqlstr;
				gIDReader = gIDbCommand.ExecuteReader();
				MetaDataObject mdobj = null;
				Hashtable returnTable = new Hashtable(10000);
				string sKey = "";
				ArrayList dups = new ArrayList();

				while(gIDReader.Read()) 
				{
					switch(objectName)
					{
						case "MetaDataAttr":
							mdobj = ReadMetaDataAttr();
							break;
						case "MetaDataAttrIndex":
							mdobj = ReadMetaDataAttrIndex();
							break;
						case "MetaDataFolder":
							mdobj = ReadMetaDataFolder();
							break;
						case "MetaDataFolderHierarchy":
							mdobj = ReadMetaDataFolderHierarchy();
							break;
						case "MetaDataFolderIndex":
							mdobj = ReadMetaDataFolderIndex();
							break;
						case "MetaDataIndexElement":
							mdobj = ReadMetaDataIndexElement();
							break;
						case "MetaDataIndexItem":
							mdobj = ReadMetaDataIndexItem();
							break;
						case "MetaDataItem":
							mdobj = ReadMetaDataItem();
							break;
					}

					// The first object read for a key wins. Later objects with the same key are
					// dropped, and only attr-on-attr duplicates are recorded for cleanup.
					sKey = mdobj.GetKey().ToUpper();
					if(returnTable.Contains(sKey))
					{
						object tableobject = returnTable[sKey];
						if(tableobject.GetType().Equals(typeof(MetaDataAttr)) && mdobj.GetType().Equals(typeof(MetaDataAttr)))
						{
							//we have a duplicated term
							MetaDataAttr foundAttr = (MetaDataAttr)tableobject;
							MetaDataAttr newAttr = (MetaDataAttr)mdobj;
							// oldAttr holds the attr just read, which is not in the table. newAttr
							// holds the one already kept under the key.
							dupsObjects thisOne = new dupsObjects();
							thisOne.oldAttr = newAttr;
							thisOne.newAttr = foundAttr;
							dups.Add(thisOne);
						}
					}
					else
					{
						returnTable.Add(sKey, mdobj);
					}
				}
				// The reader must be closed before the cleanup below, because those statements
				// reuse the same command and connection.
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				//if we found any dups then delete the old attr from the data table, we also need to find any indexes
				//that contain the attr and update that to point to the new attr
				if(dups.Count > 0)
				{
					foreach(dupsObjects dup in dups)
					{
						// Index elements are repointed before the attr row is deleted, so no index
						// is left referring to a removed attr.
						FindAndReplaceAttrInIndexes(dup.oldAttr.AttrId, dup.newAttr.AttrId);
						DeleteObject(dup.oldAttr);
					}
				}

				return returnTable;
			}
			catch(Exception ex)
			{
				if(gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error loading hash table with objects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Get a list of results for a sql command
		/// </summary>
		/// <param name="sPrefName">Name of table or command</param>
		public string[] MdPrefStringArray(string sPrefName)
		{
			try
			{
				ArrayList strList = new ArrayList();
				if(IsDbOpen() == false)
					Open();
                
				string sval;
				// The preference name is escaped so a quote in it cannot end the literal early.
				string sql = "select objname from VPOBJECT where objpath ='" + EscapeSqlLiteral(sPrefName) + "'";
				gIDbCommand.CommandText = sql;
				gIDReader = gIDbCommand.ExecuteReader();

				while(gIDReader.Read()) 
				{
					sval = gIDReader.GetString(0);
					strList.Add(sval);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				string[] strs = new string[strList.Count];
				for(int i=0; i<strList.Count; i++)
				{
					strs[i] = (string)strList[i];
				}
				return strs;
			}
			catch(Exception ex)
			{
				if(gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error populating preference arraylist", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Get datatable from SQL statement
		/// </summary>
		/// <param name="sSQL">SQL statement</param>
		/// <param name="errorMessage">error message if datatable cannot be return</param>
		/// <returns>null if error encountered</returns>
		public DataTable GetDataTableForSQL(string sSQL, ref string errorMessage)
		{
			return GetDataTableForSQL(sSQL, 0, ref errorMessage);
		}

		/// <summary>
		/// Get datatable from SQL statement by specify SQL command timeout
		/// </summary>
		/// <param name="sSQL">SQL statement</param>
		/// <param name="commandTimeOut">Command time out</param>
		/// <param name="errorMessage">error message if datatable cannot be return</param>
		/// <returns>null if error encountered</returns>
		public DataTable GetDataTableForSQL(string sSQL, int commandTimeOut, ref string errorMessage)
		{
			int oldTimeout = -1;
			try
			{
				if(IsDbOpen() == false)
					Open();
                
				oldTimeout = gIDbCommand.CommandTimeout;
				gIDbCommand.CommandTimeout = commandTimeOut;
				gIDbCommand.CommandText = sSQL;
				DataSet returnDataset = new DataSet();
				gIDAdapt.SelectCommand = gIDbCommand;
				gIDAdapt.Fill(returnDataset);
				if(returnDataset.Tables.Count > 0)
					return returnDataset.Tables[0];
				else
					return null;
			}
			catch(Exception ex)
			{
				// Any failure is swallowed here. Callers must check for null and read errorMessage
				// instead of catching.
				errorMessage = ex.Message;
				return null;
			}
			finally
			{
				if(oldTimeout >= 0)
					gIDbCommand.CommandTimeout = oldTimeout;
			}
		}

		/// <summary>
		/// Insert a array list of JalrolioDataObjects into database
		/// </summary>
		/// <param name="dataObjectList">array list of MetaDataObjects</param>
		/// <returns>count of objects inserted</returns>
		public int InsertObjects(ArrayList dataObjectList)
		{
			return InsertObjects(dataObjectList, false);
		}

		/// <summary>
		/// Insert a array list of JalrolioDataObjects into database
		/// </summary>
		/// <param name="dataObjectList">array list of MetaDataObjects</param>
		/// <returns>count of objects inserted</returns>
		public int InsertObjects(ArrayList dataObjectList, bool deleteFirst)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();

				IDbTransaction idt = null;
				// All rows go in one transaction, so a failure on any object rolls back every
				// insert and delete made so far.
				idt = gIDbConn.BeginTransaction();
				try
				{
					// The shared command is enlisted so the per-object calls below run inside this
					// transaction.
					gIDbCommand.Transaction = idt;
					MetaDataObject mdo = null;
					for(int i=0; i<dataObjectList.Count; i++)
					{
						mdo = (MetaDataObject)dataObjectList[i];
						// A progress event is raised every statusCount objects, starting with
						// object 0. For example, with statusCount 100 and 250 objects, events fire
						// at 0, 100 and 200, and then at 250 after the commit.
						if( i % statusCount == 0 && DatabaseInsertStatusEvent != null)
							DatabaseInsertStatusEvent(this, new DatabaseInsertStatusEventArgs(i, mdo.GetType()));

						// With deleteFirst set, each object replaces any existing row instead of
						// colliding with it.
						if(deleteFirst)
							DeleteObject(mdo);
						InsertObject(mdo);
					}
					idt.Commit();
					// mdo stays null for an empty list, so no final event is raised when nothing
					// was processed.
					if(mdo != null && DatabaseInsertStatusEvent != null)
						DatabaseInsertStatusEvent(this, new DatabaseInsertStatusEventArgs(dataObjectList.Count, mdo.GetType()));

					// Returns the list size, not the row counts reported by the database.
					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for insert", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Use transactions during insert of a array list of JalrolioDataObjects into database
		/// </summary>
		/// <param name="dataObjectList">array list of MetaDataObjects</param>
		/// <returns>count of objects inserted</returns>
		public int InsertObjects(Hashtable dataObjectList)
		{
			Hashtable duplicates = new Hashtable();
			return InsertObjects(dataObjectList, false, ref duplicates);
		}

		/// <summary>
		/// Use transactions during insert of a hashtable of objects into database
		/// </summary>
		/// <param name="dataObjectList">array list of MetaDataObjects</param>
		/// <returns>count of objects inserted</returns>
		public int InsertObjects(Hashtable dataObjectList, bool checkForExistence, ref Hashtable duplicateObjects)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
				IDbTransaction idt = null;
				// All inserts share one transaction, so they commit together or roll back
				// together.
				idt = gIDbConn.BeginTransaction();
				try
				{
					gIDbCommand.Transaction = idt;
					IDictionaryEnumerator mde = dataObjectList.GetEnumerator();
					int i=0;
					MetaDataObject mdo = null;
					while(mde.MoveNext())
					{
						mdo = (MetaDataObject)mde.Value;
						// i is counted separately because a Hashtable enumerator has no index.
						// Progress events follow the same statusCount rule as the list overload.
						if( i % statusCount == 0 && DatabaseInsertStatusEvent != null)
							DatabaseInsertStatusEvent(this, new DatabaseInsertStatusEventArgs(i, mdo.GetType()));
						bool doInsert = true;
						if(doInsert)
							InsertObject(mdo);
						i++;
					}
					idt.Commit();
					
					// No final event is raised for an empty table.
					if(mdo != null && DatabaseInsertStatusEvent != null)
						DatabaseInsertStatusEvent(this, new DatabaseInsertStatusEventArgs(dataObjectList.Count, mdo.GetType()));

					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for insert", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Insert a JalrolioDataObject into database
		/// </summary>
		/// <returns>count of inserted objects</returns>
		public int InsertObject(MetaDataObject dataObject)
		{
			string sql = "";
			try
			{
				if(IsDbOpen() == false)
					Open();
                
				sql = GetInsertObjectSql(dataObject);
				
				gIDbCommand.CommandText = sql;
				int numrows = gIDbCommand.ExecuteNonQuery();
			
				return numrows;
			}
			catch(Exception ex)
			{
				// The generated SQL is included in the log to help identify which object failed.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing insert object: " + sql, ex);
				throw ex;
			}
		}

		/// <summary>
		/// Update a list of JalrolioDataObjects into database
		/// </summary>
		/// <returns>number of rows updated in database</returns>
		public int UpdateObjects(ArrayList dataObjectList)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
				// All updates share one transaction, so one failure rolls back the whole batch.
				IDbTransaction idt = gIDbConn.BeginTransaction();
				try
				{
					gIDbCommand.Transaction = idt;
					for(int i=0; i<dataObjectList.Count; i++)
					{
						MetaDataObject mdo = (MetaDataObject)dataObjectList[i];
						UpdateObject(mdo);
					}
					idt.Commit();
					// Returns the list size, not the number of rows actually changed.
					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for update", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}
		/// <summary>
		/// Update a list of JalrolioDataObjects passed in as a hashtable into database
		/// </summary>
		public int UpdateObjects(Hashtable dataObjectList)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
				// All updates share one transaction, so one failure rolls back the whole batch.
				IDbTransaction idt = gIDbConn.BeginTransaction();
				try
				{
					gIDbCommand.Transaction = idt;
					IDictionaryEnumerator mde = dataObjectList.GetEnumerator();
					while(mde.MoveNext())
					{
						MetaDataObject mdo = (MetaDataObject)mde.Value;
						UpdateObject(mdo);
					}
					idt.Commit();
					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for update", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Updatea a JalrolioDataObject in the database
		/// </summary>
		/// <returns>number of rows updated</returns>
		public int UpdateObject(MetaDataObject dataObject)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
                
				string sql = GetUpdateObjectSql(dataObject);
				// A null statement means nothing to update for this object, which is reported as 0
				// rows.
				if(sql != null)
				{
					gIDbCommand.CommandText = sql;
					int numrows = gIDbCommand.ExecuteNonQuery();
					return numrows;
				}
				return 0;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing insert object", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Update items with given description
		/// </summary>
		/// <returns>number of rows updated</returns>
		public int UpdateItemsWithDescription(string oldDescription, string newDescription)
		{
			try
			{
				// Blank descriptions are a no-op rather than an error, so a blank old value can
				// never match every path.
				if(oldDescription == null || oldDescription.Trim().Length == 0)
					return 0;
				if(newDescription == null || newDescription.Trim().Length == 0)
					return 0;
				if(IsDbOpen() == false)
					Open();
                
				string sql = null;
				switch(gDbType)
				{
					case JalrolioDbType.Firebird:
						// Firebird compares upper-cased values so the prefix match ignores case.
						// REPLACE still rewrites every occurrence inside OBJPATH, not only the
						// prefix, so "A/x/A/y" with "A/" to "B/" becomes "B/x/B/y".
						sql = "UPDATE VPOBJECT SET OBJPATH = REPLACE(OBJPATH, '" + EscapeSqlLiteral(oldDescription) + "','" + EscapeSqlLiteral(newDescription) + "') WHERE UPPER(OBJPATH) LIKE UPPER('" + EscapeSqlLiteral(oldDescription) + "%')";
						break;
					default:
						// The default branch leaves case sensitivity to the column collation.
						sql = "UPDATE VPOBJECT SET OBJPATH = REPLACE(OBJPATH, '" + EscapeSqlLiteral(oldDescription) + "','" + EscapeSqlLiteral(newDescription) + "') WHERE OBJPATH LIKE '" + EscapeSqlLiteral(oldDescription) + "%'";
						break;
				}
				gIDbCommand.CommandText = sql;
				int numrows = gIDbCommand.ExecuteNonQuery();
				return numrows;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error updating objects from description", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Update index attr count for all indexes that contain the given attr
		/// </summary>
		/// <param name="attrId">attr Id to search for</param>
		/// <returns>number of indexes updated</returns>
		public int UpdateAttrCountsForIndexesWithAttr(string attrId)
		{
			try
			{
				if(attrId == null || attrId.Trim().Length == 0)
					throw new ArgumentNullException("attrId");
				if(IsDbOpen() == false)
					Open();
                
				string sql = null;
				// Recounts the full element list of every index that holds this attr, not just the
				// change caused by this attr.
				sql = "UPDATE VPATTRINDEX SET ATCATTRCOUNT = (SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = VPATTRINDEX.ATCID) WHERE ATCID IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(attrId) + "')";

				if(sql != null)
				{
					gIDbCommand.CommandText = sql;
					int numrows = gIDbCommand.ExecuteNonQuery();
					return numrows;
				}
				return 0;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing update attr count", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Update all index attr counts only
		/// </summary>
		/// <returns>number of rows updated</returns>
		public int UpdateIndexAttrCounts()
		{
			return UpdateIndexAttrCounts((string[])null);
		}				

		/// <summary>
		/// Update attrcount value in attrindex table based on index id
		/// </summary>
		/// <param name="indexId">Attr index Id whos attr count needs updating</param>
		/// <returns>number of rows updated</returns>
		public int UpdateIndexAttrCounts(string indexId)
		{
			string[] arrIndexId = new string[1];
			arrIndexId[0] = indexId;
			return UpdateIndexAttrCounts(arrIndexId);
		}		

		/// <summary>
		/// Update attrcount value in attrindex table based on array of index ids
		/// </summary>
		/// <param name="indexIds">Attr index Id whos attr count needs updating</param>
		/// <returns>number of rows updated</returns>
		public int UpdateIndexAttrCounts(string[] indexIds)
		{
			string sql = null;
			try
			{
				if(IsDbOpen() == false)
					Open();
				int oldTimeout = gIDbCommand.CommandTimeout;

				//too many to do as sql in clause, so just do all
				if(indexIds == null || indexIds.GetLength(0) == 0 || indexIds.GetLength(0) > 1000)
				{
					gIDbCommand.CommandTimeout = 0;
					sql = "UPDATE VPATTRINDEX SET ATCATTRCOUNT = (SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = VPATTRINDEX.ATCID)";
				}
				else
				{
					string inClause = "";
					bool first = true;
					foreach(string indexId in indexIds)
					{
						// Null and blank ids are skipped when building the IN list.
						if(indexId != null && indexId.Trim().Length > 0)
						{
							if(first == false)
								inClause += ",";
							else
								first = false;
							inClause += "'" + EscapeSqlLiteral(indexId) + "'";
						}
					}
					sql = "UPDATE VPATTRINDEX SET ATCATTRCOUNT = (SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = VPATTRINDEX.ATCID) WHERE ATCID IN (" + inClause + ")";
				}
				
				if(sql != null)
				{
					gIDbCommand.CommandText = sql;
					int numrows = gIDbCommand.ExecuteNonQuery();
					// The timeout is restored here because a full recount sets it to 0.
					gIDbCommand.CommandTimeout = oldTimeout;
					return numrows;
				}
				return 0;
			}
			catch(Exception ex)
			{
				// The SQL is appended to the log only when it was built before the failure.
				if(sql != null)
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing update attr count: " + sql, ex);
				else
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing update attr count", ex);
				throw ex;
			}
		}		

		/// <summary>
		/// Update both the attrcount and attrcode columns for given index id
		/// </summary>
		/// <param name="indexId">Attr index id that needs updating</param>
		/// <returns>number of rows updated</returns>
		public int UpdateIndexAttrCodeAndCount(string indexId)
		{
			if(indexId == null || indexId.Trim().Length == 0)
				throw new ArgumentNullException("indexId");
			string[] indexIds = new string[1];
			indexIds[0] = indexId;
			return UpdateIndexAttrCodeAndCount(indexIds);
		}

		/// <summary>
		/// Update both the attrcount and attrcode columns for given array of index ids
		/// </summary>
		/// <param name="indexIds">Attr index id that needs updating</param>
		/// <returns>number of rows updated</returns>
		public int UpdateIndexAttrCodeAndCount(string[] indexIds)
		{
			string sql = null;
			try
			{
				// Unlike the count-only overload, a missing or empty array is rejected rather than
				// treated as "all indexes".
				if(indexIds == null || indexIds.GetLength(0) == 0)
					throw new ArgumentNullException("indexId)");
				if(IsDbOpen() == false)
					Open();
				int rowsupdated = 0;
				foreach(string indexId in indexIds)
				{
					if(indexId != null && indexId.Trim().Length > 0)
					{
						string[] attrIds = GetAttrIdsByIndexId(indexId);
						// An index with no attrs is skipped, so its count and code keep their old
						// values.
						if(attrIds != null && attrIds.GetLength(0) > 0)
						{
							int numattrs = attrIds.GetLength(0);
							string attrstr = MetaDataAttrIndex.GetAttrIndexCodeString(attrIds);
							string checksumsql = null;
							// With useHashAlgorithm set, the MD5 is computed in .NET and stored as
							// a literal. Otherwise the database computes the code.
							if(useHashAlgorithm == true)
							{
								string hashval = GetMD5Hash(attrstr);
								checksumsql = "'" + hashval + "' ";
							}
							else if(gDbType == JalrolioDbType.Firebird)
							{
								// Quotes and commas are removed so the attr list becomes one plain
								// string for MD5SUM.
								attrstr = attrstr.Replace("'","");
								attrstr = attrstr.Replace(",","");
								checksumsql = "MD5SUM('" + attrstr + "') ";
							}
							else
								checksumsql = "CHECKSUM(" + attrstr + ") ";

							// The aggregate code for Firebird is built client side from the attr
							// ids. Other databases compute it with a subquery over the index
							// elements.
							if(gDbType == JalrolioDbType.Firebird)
								sql = "UPDATE VPATTRINDEX SET ATCATTRCOUNT = " + numattrs + ", ATCCODE = " + checksumsql + ",ATCAGGCODE = " + GetFirebirdCheckSumAgg(attrIds) + " WHERE ATCID = '" + EscapeSqlLiteral(indexId) + "'";
							else
								sql = "UPDATE VPATTRINDEX SET ATCATTRCOUNT = " + numattrs + ", ATCCODE = " + checksumsql + ",ATCAGGCODE = (SELECT  " + gdbChecksum + "FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlLiteral(indexId) + "') WHERE ATCID = '" + EscapeSqlLiteral(indexId) + "'";
				
							if(sql != null)
							{
								gIDbCommand.CommandText = sql;
								rowsupdated += gIDbCommand.ExecuteNonQuery();
							}
						}
					}
				}

				return rowsupdated;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing update attr codes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Update the DB version to the correct (c# constants) version
		/// </summary>
		/// <returns>Number of rows updated</returns>
		public int UpdateDatabaseVersionToCurrent()
		{
			try
			{
				//update the version to current
				int rows = RunNonQuery("UPDATE VPVERSION SET DBVERSION = '" + CURRENTVERSION + "', LASTMODIFIED = " + gdbDtCurrentdate);
				return rows;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}


		/// <summary>
		/// Delete a array list of JalrolioDataObjects from the database
		/// </summary>
		/// <returns>count of deleted objects</returns>
		public int DeleteObjects(ArrayList dataObjectList)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();

				// All deletes share one transaction, so one failure rolls back the whole batch.
				IDbTransaction idt = gIDbConn.BeginTransaction();
				try
				{
					gIDbCommand.Transaction = idt;
					for(int i=0; i<dataObjectList.Count; i++)
					{
						MetaDataObject mdo = (MetaDataObject)dataObjectList[i];
						DeleteObject(mdo);
					}
					idt.Commit();
					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for delete", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}

		public int DeleteObjects(Hashtable dataObjectList)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
				// All deletes share one transaction, so one failure rolls back the whole batch.
				IDbTransaction idt = gIDbConn.BeginTransaction();
				try
				{
					gIDbCommand.Transaction = idt;
					IDictionaryEnumerator mde = dataObjectList.GetEnumerator();
					while(mde.MoveNext())
					{
						MetaDataObject mdo = (MetaDataObject)mde.Value;
						DeleteObject(mdo);
					}
					idt.Commit();
					return dataObjectList.Count;
				}
				catch(Exception ex)
				{
					if(idt != null)
						idt.Rollback();
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects for delete", ex);
					throw ex;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing list of dataobjects", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Delete a JalrolioDataObject from the database
		/// </summary>
		/// <returns>count of deleted objects</returns>
		public int DeleteObject(MetaDataObject dataObject)
		{
			try
			{
				if(IsDbOpen() == false)
					Open();
                
				// The delete statement, and which rows it matches, is determined by
				// GetDeleteObjectSql for the object type.
				string sql = GetDeleteObjectSql(dataObject);
				gIDbCommand.CommandText = sql;

				int numrows = gIDbCommand.ExecuteNonQuery();
			
				return numrows;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing Delete object", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Delete all elements of an attr from an attr index
		/// </summary>
		public int DeleteAttrFromIndex(string indexId, string attrId)
		{
			try
			{
				if(attrId == null || attrId.Trim().Length == 0)
					return 0;
				if(indexId == null || indexId.Trim().Length == 0)
					return 0;
				// The element is built only to produce the delete for this index and attr pair.
				// Its relevance value does not affect which rows are removed.
				MetaDataIndexElement tmpIndexElement = new MetaDataIndexElement(indexId, attrId, AttrIndexRelevance.NotSet);
				DeleteObject(tmpIndexElement);

				//now update attrcount and attrcode for given index
				return UpdateIndexAttrCodeAndCount(indexId);
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error deleting attr from index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Delete an attr id from the database.  This also removes the attr from every attr index
		/// that contains it and updates the attrcount and attrcode of those indexes.
		/// </summary>
		public int DeleteAttr(string attrId)
		{
			try
			{
				if(attrId == null || attrId.Trim().Length == 0)
					return 0;
				if(IsDbOpen() == false)
					Open();
			
				//get all indexes that this attr is in so that we can update the attrcount and attrcode's
				MetaDataAttrIndex[] indexes = GetIndexesContainingAttrs(attrId);
				if(indexes != null)
				{
					foreach(MetaDataAttrIndex index in indexes)
					{
						DeleteAttrFromIndex(index.AttrIndexId, attrId);
					}
				}

				//now delete the attr
				string sql = "DELETE FROM VPATTR WHERE ATID = '" + EscapeSqlLiteral(attrId) + "'";
				gIDbCommand.CommandText = sql;

				int numrows = gIDbCommand.ExecuteNonQuery();
			
				return numrows;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error deleting attr from database", ex);
				throw;
			}
		}

		/// <summary>
		/// Delete items with given description
		/// </summary>
		public int DeleteItemsWithDescription(string description)
		{
			try
			{
				// Blank descriptions return 0, so a blank prefix can never delete every object.
				if(description == null || description.Trim().Length == 0)
					return 0;
				if(IsDbOpen() == false)
					Open();

				string sql = null;
				switch(gDbType)
				{
					case JalrolioDbType.Firebird:
						// On Firebird the prefix match ignores case. Elsewhere it depends on the
						// column collation.
						sql = "DELETE FROM VPOBJECT WHERE UPPER(OBJPATH) LIKE UPPER('" + EscapeSqlLiteral(description) + "%')";
						break;
					default:
						sql = "DELETE FROM VPOBJECT WHERE OBJPATH LIKE '" + EscapeSqlLiteral(description) + "%'";
						break;
				}
				gIDbCommand.CommandText = sql;
				int numrows = gIDbCommand.ExecuteNonQuery();
				return numrows;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error deleting objects from description", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Double single quotes so a value can be placed inside a quoted SQL string literal
		/// </summary>
		private static string EscapeSqlLiteral(string value)
		{
			if(value == null)
				return null;
			return value.Replace("'", "''");
		}
	}
}
