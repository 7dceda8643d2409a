/*
 * Keeps the attribute-index tables consistent and turns metadata objects into SQL text. The
 * cleanup methods merge indexes that share an ATCCODE, recompute stale aggregate codes and
 * attribute counts, and drop one attribute from indexes that also hold another. They hand row
 * changes to members such as RunNonQuery, UpdateIndexAttrCodeAndCount and DeleteIndex. They share
 * the gIDbCommand and gIDReader fields: each method opens the connection if needed, reads all ids
 * into memory, then closes and nulls the reader before running follow-up statements. The three
 * Get*ObjectSql builders choose a statement by the object's runtime type name and return null for
 * types they do not handle.
 */
using System;
using System.Data;
using System.Text;
using System.Xml.XPath;
using System.Collections;
using System.Runtime.Remoting.Lifetime;
using System.Security.Cryptography; 
using MetaDataExceptionManagement;

namespace MetaDataServices 
{
	public partial class MetaDatabase 
	{ 
		/// <summary>
		/// Merges attribute indexes that share the same ATCCODE into the one with the highest
		/// ATCID, then deletes the others along with their elements. It returns the number of
		/// indexes removed, not the number of code groups. For example, if ATCIDs 'a', 'b' and 'c'
		/// share a code, 'c' survives, 'a' and 'b' are folded into it, and the result is 2.
		/// </summary>
		public int CleanUpDuplicateIndexes()
		{
			string sqlStr;
			Hashtable newOldIDTable;
			IDictionaryEnumerator idEnum;
			int numCleaned = 0;
			string newID;
			string oldID;
			
			try
			{
				if(!IsDbOpen())
				{
					Open();
				}

				// Get a list of the duplicates to fix
				sqlStr = "SELECT A.ATCID OLD_ATCID, C.ATCID NEW_ATCID " +
					"FROM VPATTRINDEX A, " +
					"  (SELECT MAX(ATCID) ATCID, ATCCODE " +
					"  FROM VPATTRINDEX " +
					"  GROUP BY ATCCODE " +
					"  HAVING COUNT(*) > 1) C " +
					"WHERE A.ATCCODE = C.ATCCODE AND A.ATCID <> C.ATCID";
	              
				// The subquery returns one row per duplicated code, holding its MAX(ATCID). The
				// join then pairs every other ATCID with that code with this survivor, so each old
				// id is paired with exactly one new id.
				this.gIDbCommand.CommandText = sqlStr;
				// Under the usual ADO.NET convention, a timeout of 0 lets the command run without
				// a time limit. This matters because the grouping query scans the whole index
				// table.
				this.gIDbCommand.CommandTimeout = 0;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				newOldIDTable = new Hashtable();
				while(this.gIDReader.Read())
				{
					// The key is the old id and the value is the surviving id. Hashtable.Add
					// throws if the same old id is read twice.
					newOldIDTable.Add(this.gIDReader.GetString(0), this.gIDReader.GetString(1));
				}
				// The reader is closed and nulled before the update loop because that loop issues
				// further statements through the same object. Nulling the field also tells the
				// catch block that nothing is left open.
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				idEnum = newOldIDTable.GetEnumerator();
				while(idEnum.MoveNext())
				{
					// Both ids are escaped before being spliced into quoted literals in the
					// statements below.
					newID = EscapeLiteral((string)idEnum.Value);
					oldID = EscapeLiteral((string)idEnum.Key);
					// An object link moves to the survivor only if that object is not already
					// linked to it. This avoids a duplicate (ATCID, OBJID) pair. Links left behind
					// on the old id are removed by the DELETE that follows.
					sqlStr = "UPDATE VPATTRINDEXOBJECT SET ATCID = '" + newID +
						"' WHERE ATCID = '" + oldID + "' AND OBJID NOT IN " +
						"(SELECT OBJID FROM VPATTRINDEXOBJECT WHERE ATCID = '" + newID + "')";
					this.RunNonQuery(sqlStr);
					// Folders that pointed at the old index are repointed to the survivor before
					// the old index row is deleted.
					sqlStr = "UPDATE VPFOLDER SET ATCID = '" + newID +
						"' WHERE ATCID = '" + oldID + "'";
					this.RunNonQuery(sqlStr);
					// Dependent object links and elements are deleted before the VPATTRINDEX row
					// itself. This way no row is left referring to an index that is gone.
					sqlStr = "DELETE FROM VPATTRINDEXOBJECT WHERE ATCID = '" + oldID + "'";
					this.RunNonQuery(sqlStr);
					sqlStr = "DELETE FROM VPATTRINDEXELEMENT WHERE ATCID = '" + oldID + "'";
					this.RunNonQuery(sqlStr);
					sqlStr = "DELETE FROM VPATTRINDEX WHERE ATCID = '" + oldID + "'";
					this.RunNonQuery(sqlStr);
					numCleaned++;
				}
				return numCleaned;
			}
			catch(Exception except)
			{
				// Covers a failure during the read phase, when the reader may still be open. After
				// the read phase the field is already null.
				if(this.gIDReader != null)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				// The error is passed to ExceptionHandler and then rethrown, so callers still see
				// the failure.
				ExceptionHandler.HandleMethodException("Error cleaing up duplication indexes", except);
				throw except;
			}
		}
		
		/// <summary>
		/// Runs two passes that recalculate an index through UpdateIndexAttrCodeAndCount. The first
		/// finds indexes whose ATCAGGCODE does not match the aggregate computed over their
		/// elements. The second finds those whose ATCATTRCOUNT does not equal their element count.
		/// The return value is the sum of the two id lists.
		/// </summary>
		public int CheckIndexCodesAndCounts()
		{
			string sqlStr;
			ArrayList idArray;
			string idStr;
			int numChanged;
			
			try
			{
				if(!IsDbOpen())
				{
					Open();
				}

				// Check Agg Codes and Count
				sqlStr = "SELECT I.ATCID " +
					"FROM VPATTRINDEX I " +
					"WHERE I.ATCAGGCODE NOT IN " +
					"(SELECT " + this.gdbChecksum + "FROM VPATTRINDEXELEMENT E WHERE E.ATCID = I.ATCID)";
				
				// gdbChecksum is concatenated directly before "FROM". It must therefore supply the
				// whole select-list expression that aggregates the element rows, including its
				// trailing space.
				this.gIDbCommand.CommandText = sqlStr;
				this.gIDbCommand.CommandTimeout = 0;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				idArray = new ArrayList();
				while(this.gIDReader.Read())
				{
					// The per-row try means that a row whose first column cannot be read as a
					// string is reported and skipped. The remaining rows are still collected.
					try
					{
						idStr = this.gIDReader.GetString(0);
						idArray.Add(idStr);
					}
					catch (Exception e)
					{
						ExceptionHandler.HandleMethodException("Error in reader", e);
					}
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				// The count is taken from the ids collected, before any update runs.
				numChanged = idArray.Count;
				foreach(string id in idArray)
				{
					// Updates run only after the reader is closed, because
					// UpdateIndexAttrCodeAndCount uses the database again.
					this.UpdateIndexAttrCodeAndCount(id);
				}

				// Check Counts only
				sqlStr = "SELECT I.ATCID " +
					"FROM VPATTRINDEX I " +
					"WHERE I.ATCATTRCOUNT NOT IN " +
					"(SELECT COUNT(*) FROM VPATTRINDEXELEMENT E WHERE E.ATCID = I.ATCID)";
				
				// COUNT(*) returns 0 for an index with no elements. Such an index is listed
				// whenever its stored count is not zero.
				this.gIDbCommand.CommandText = sqlStr;
				this.gIDbCommand.CommandTimeout = 0;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				idArray = new ArrayList();
				while(this.gIDReader.Read())
				{
					idArray.Add(this.gIDReader.GetString(0));
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				foreach(string id in idArray)
				{
					this.UpdateIndexAttrCodeAndCount(id);
				}
				// An index listed by both passes is updated twice and adds to the total both
				// times.
				numChanged += idArray.Count;

				return numChanged;
			}
			catch(Exception except)
			{
				// Unlike CleanUpDuplicateIndexes, this also checks IsClosed, so a reader that is
				// already closed is left alone.
				if(this.gIDReader != null &&
					!this.gIDReader.IsClosed)
				{
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error cleaing up duplication indexes", except);
				throw except;
			}
		}

		/// <summary>
		/// For every index that holds both removeAttrId and includeAttrId, computes the attr ids
		/// that remain once removeAttrId is dropped. If an index for the remaining attrs already
		/// exists, the objects move to it and this index is deleted. Otherwise only the element is
		/// removed and the code and count are refreshed. If no attrs remain, the index is deleted.
		/// For example, for {A,B,C} with B removed, the remaining set is {A,C}. Returns the number
		/// of indexes handled.
		/// </summary>
		public int RemoveAttrFromIndexesWithAttr(string removeAttrId, string includeAttrId)
		{
			string[] idsToCheck;
			int numChecked = 0;
			string[] newAttrIds;
			MetaDataAttrIndex newAttrIndex;
			MetaDataIndexElement indexElemToRemove;
			
			try
			{
				// Blank or whitespace-only ids are rejected as well as null. The exception goes
				// through the catch below, so it is reported before being rethrown.
				if(removeAttrId == null || removeAttrId.Trim().Length == 0)
				{
					throw new ArgumentNullException("removeAttrId");
				}
				if(includeAttrId == null || includeAttrId.Trim().Length == 0)
				{
					throw new ArgumentNullException("includeAttrId");
				}
				
				idsToCheck = this.GetIndexIdsWithAttrIdWithAttrId(removeAttrId, includeAttrId);
				numChecked = 0;
				
				foreach(string indexId in idsToCheck)
				{
					newAttrIds = this.GetAttrIdsByIndexIdWithoutAttr(indexId, removeAttrId);
					if(newAttrIds != null &&
						newAttrIds.GetLength(0) > 0)
					{
						// Looks up an existing index built from the remaining attr ids. A non-null
						// result means the two indexes would describe the same attrs.
						newAttrIndex = this.GetIndexFromAttrs(newAttrIds, false);
						if(newAttrIndex != null)
						{
							// an attr index exists with the attrs, remap the item indexes and remove the index
							this.MoveObjectsToIndex(indexId, newAttrIndex.AttrIndexId);
							this.DeleteIndex(indexId);
						}
						else
						{
							// remove, refresh the index
							indexElemToRemove = new MetaDataIndexElement(indexId, removeAttrId, AttrIndexRelevance.NotSet);
							// GetDeleteObjectSql matches an index element only on ATCID and ATID,
							// so the NotSet relevance has no effect on which row is removed.
							this.DeleteObject(indexElemToRemove);
							// The aggregate code and attribute count depend on the element set, so
							// they must be recomputed after an element is removed. Otherwise
							// CheckIndexCodesAndCounts would later flag the index.
							this.UpdateIndexAttrCodeAndCount(indexId);
						}
					}
					else
					{
						// delete index because no attribs left
						this.DeleteIndex(indexId);
					}

					numChecked++;
				}
				return numChecked;
			}
			catch(Exception except)
			{
				ExceptionHandler.HandleMethodException("Error removing attr from indexes with attr", except);
				throw except;
			}
		}		
		
		/// <summary>
		/// Counts SYSOBJECTS rows with the given name, doubling single quotes in the name first.
		/// The cast requires ExecuteScalar to return an Int32.
		/// </summary>
		private bool TableExists(string tableName)
		{
			try
			{
				if(!IsDbOpen())
				{
					Open();
				}

				string sqlStr = "SELECT COUNT(*) FROM SYSOBJECTS WHERE NAME = '" +
					(tableName == null ? null : tableName.Replace("'", "''")) + "'";
				
				this.gIDbCommand.CommandText = sqlStr; 
				int count = (int)this.gIDbCommand.ExecuteScalar();

				if(count > 0)
				{
					return true;
				} 
				return false;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error checking table existence", e);
				throw e;
			}
		}

		/// <summary>
		/// Compares the upper-cased name against SYSINDEXES. A null indexName fails at ToUpper and
		/// is reported and rethrown like any other error.
		/// </summary>
		private bool IndexExists(string indexName)
		{
			try
			{
				if(!IsDbOpen())
				{
					Open();
				}

				string sqlStr = "SELECT COUNT(*) FROM SYSINDEXES WHERE NAME = '" + indexName.ToUpper().Replace("'", "''") + "'";
				
				this.gIDbCommand.CommandText = sqlStr; 
				int count = (int)this.gIDbCommand.ExecuteScalar();

				if(count > 0)
				{
					return true;
				} 

				return false;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error checking index existence", e);
				throw e;
			}
		}

		/// <summary>
		/// Matches on the exact runtime type name, so a subclass with a different name gets null.
		/// Each DELETE is keyed on the object's identifying columns. A folder hierarchy is keyed on
		/// its parent and child pair, whereas the UPDATE builder keys it on HID.
		/// </summary>
		private string GetDeleteObjectSql(MetaDataObject dataObject)
		{
			string type;
			string sqlStr = null;
			MetaDataAttr attr;
			MetaDataAttrIndex index;
			MetaDataFolder folder;
			MetaDataFolderHierarchy hierarchy;
			MetaDataIndexElement indexElement;
			MetaDataIndexItem indexItem;
			MetaDataItem item;
			MetaDataFolderIndex folderIndex;
			
			try
			{
				type = dataObject.GetType().Name;
				sqlStr = null;
				switch(type)
				{
					case "MetaDataAttr":
						attr = (MetaDataAttr)dataObject;
						sqlStr = "DELETE FROM VPATTR WHERE ATID = '" + EscapeLiteral(attr.AttrId) + "'";
						break;
					case "MetaDataAttrIndex":
						index = (MetaDataAttrIndex)dataObject;
						sqlStr = "DELETE FROM VPATTRINDEX WHERE ATCID = '" + EscapeLiteral(index.AttrIndexId) + "'";
						break;
					case "MetaDataFolder":
						folder = (MetaDataFolder)dataObject;
						sqlStr = "DELETE FROM VPFOLDER WHERE FLDRID = '" + EscapeLiteral(folder.FolderId) + "'";
						break;
					case "MetaDataFolderHierarchy":
						hierarchy = (MetaDataFolderHierarchy)dataObject;
						sqlStr = "DELETE FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = '" +
							EscapeLiteral(hierarchy.ParentId) + "' AND CHILDFLDRID = '" + EscapeLiteral(hierarchy.ChildId) + "'";
						break;
					case "MetaDataIndexElement":
						indexElement = (MetaDataIndexElement)dataObject;
						sqlStr = "DELETE FROM VPATTRINDEXELEMENT WHERE ATCID = '" +
							EscapeLiteral(indexElement.AttrIndexId) + "' AND ATID = '" + EscapeLiteral(indexElement.AttrId) + "'";
						break;
					case "MetaDataIndexItem":
						indexItem = (MetaDataIndexItem)dataObject;
						sqlStr = "DELETE FROM VPATTRINDEXOBJECT WHERE ATCID = '" +
							EscapeLiteral(indexItem.AttrIndexId) + "' AND OBJID = '" + EscapeLiteral(indexItem.ItemId) + "'";
						break;
					case "MetaDataItem":
						item = (MetaDataItem)dataObject;
						this.CheckDate(item.ItemDate.ToString("M/d/yyyy h:ss tt"));
						sqlStr = "DELETE FROM VPOBJECT WHERE OBJID = '" + EscapeLiteral(item.ItemId) + "'";
						break;
					case "MetaDataFolderIndex":
						folderIndex = (MetaDataFolderIndex)dataObject;
						sqlStr = "DELETE FROM VPFOLDERATTRINDEX WHERE ATCID = '" + EscapeLiteral(folderIndex.AttrIndexId)
							+ "' AND FLDRID = '" + EscapeLiteral(folderIndex.FolderId) + "'";
						break;
				}

				return sqlStr;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting sql statement for insert", e);
				throw e;
			}
		}

		/// <summary>
		/// Builds UPDATE text for five types. Index elements, index items and folder indexes fall
		/// through the switch and get null. Free-text values go through CheckData, and ids go
		/// through EscapeLiteral.
		/// </summary>
		private string GetUpdateObjectSql(MetaDataObject dataObject)
		{
			string type;
			string sqlStr = null;
			MetaDataAttr attr;
			MetaDataAttrIndex index;
			string attrIndexCode;
			string hash;
			int attrIndexAggCode;
			MetaDataFolder folder;
			MetaDataFolderHierarchy hierarchy;
			MetaDataItem item;
			string modified;
			
			try
			{
				type = dataObject.GetType().Name;
				sqlStr = null;
				switch(type)
				{
					case "MetaDataAttr":
						attr = (MetaDataAttr)dataObject;
						sqlStr = "UPDATE VPATTR SET ATNAME = '" + this.CheckData(attr.AttrName) +
							"', ATTYPE = '" + this.CheckData(attr.AttrTypeString) +
							"' WHERE ATID = '" + EscapeLiteral(attr.AttrId) + "'";
						break;
					case "MetaDataAttrIndex":
						index = (MetaDataAttrIndex)dataObject;
						// An index that already has a non-blank code and a positive aggregate code
						// is written back unchanged. Otherwise the code is regenerated. For
						// example, code "X" with an aggregate code of 0 still takes the
						// regeneration branch.
						if(index.AttrIndexCode != null &&
							index.AttrIndexCode.Trim().Length > 0 &&
							index.AttrIndexAggCode > 0)
						{
							// Load from database
							sqlStr = "UPDATE VPATTRINDEX SET ATCCODE = '" + EscapeLiteral(index.AttrIndexCode) +
								"', ATCAGGCODE= " + index.AttrIndexAggCode.ToString() + ", ATCATTRCOUNT = " +
								index.AttrIndexAttrCount.ToString() + " WHERE ATCID = '" + EscapeLiteral(index.AttrIndexId) + "'";
						}
						else
						{
							// Generate the code to add
							attrIndexCode = null;
							// In hash mode the MD5 of AttrIndexCodeString is computed here and
							// quoted. Otherwise AttrIndexCodeString becomes the argument list of
							// CHECKSUM, which the database evaluates.
							if(this.useHashAlgorithm)
							{
								hash = GetMD5Hash(index.AttrIndexCodeString); 
								attrIndexCode = "'" + hash + "' ";
							}
							else
							{
								attrIndexCode = "CHECKSUM(" + index.AttrIndexCodeString + ") ";								
							}
							attrIndexAggCode = this.GetAttrIndexAggCodeFromAttrs(index.AttrIds);
							sqlStr = "UPDATE VPATTRINDEX SET ATCCODE = " + attrIndexCode +
								", ATCATTRCOUNT = '" + index.AttrIndexAttrCount +
								"', ATCAGGCODE = " + attrIndexAggCode.ToString() + 
								" WHERE ATCID = '" + EscapeLiteral(index.AttrIndexId) + "'";
						}
						break;
					case "MetaDataFolder":
						folder = (MetaDataFolder)dataObject;
						sqlStr = "UPDATE VPFOLDER SET FLDRNAME = '" + this.CheckData(folder.FolderName) +
							"', FLDRTYPE = " + ((int)folder.FolderType).ToString() +
							", ATCID = '" + EscapeLiteral(folder.IndexId) + "' WHERE FLDRID = '" + EscapeLiteral(folder.FolderId) + "'";
						break;
					case "MetaDataFolderHierarchy":
						hierarchy = (MetaDataFolderHierarchy)dataObject;
						sqlStr = "UPDATE VPFOLDERHIERARCHY SET PARENTFLDRID = '" +
							EscapeLiteral(hierarchy.ParentId) + "', CHILDFLDRID = '" + EscapeLiteral(hierarchy.ChildId) +
							"' WHERE HID = '" + EscapeLiteral(hierarchy.HierarchyId) + "'";
						break;
						case "MetaDataItem":
						item = (MetaDataItem)dataObject;
						// An empty result from CheckDate becomes an SQL NULL. Any other result is
						// quoted as a string literal.
						modified = this.CheckDate(item.ItemDate.ToString("yyyy-MM-dd HH:mm:ss"));
						if(modified.Length == 0)
						{
							modified = "NULL";
						}
						else
						{
							modified = "'" + modified + "'";
						}
						sqlStr = "UPDATE VPOBJECT SET OBJNAME = '" + this.CheckData(item.ItemName) +
							"', OBJPATH = '" + this.CheckData(item.ItemDescription) +
							"', OBJTYPE = '" + this.CheckData(item.ItemType) +
							"', OBJSIZE = " + item.ItemNumeric.ToString() +
							", OBJMODIFIED = " + modified + ", OBJAPPID = '" + this.CheckData(item.ItemFirstApplicationId) +
							"', OBJAPPID2 = '" + this.CheckData(item.ItemSecondApplicationId) +
							"' WHERE OBJID = '" + EscapeLiteral(item.ItemId) + "'";
						break;
				}

				return sqlStr;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting sql statement for insert", e);
				throw e;
			}
		}

		/// <summary>
		/// Builds INSERT text for all eight handled types. An attribute index gets the same
		/// reuse-or-regenerate choice as in GetUpdateObjectSql, with an added Firebird branch.
		/// </summary>
		private string GetInsertObjectSql(MetaDataObject dataObject)
		{
			string type;
			string sqlStr = null;
			MetaDataAttr attr;
			MetaDataAttrIndex index;
			string attrIndexCode;
			string hash;
			int attrIndexAggCode;
			string attrIndexCodeStr;
			MetaDataFolder folder;
			MetaDataFolderHierarchy hierarchy;
			MetaDataIndexElement indexElement;
			MetaDataIndexItem indexItem;
			MetaDataItem item;
			string modified;
			MetaDataFolderIndex folderIndex;
			
			try
			{
				type = dataObject.GetType().Name;
				sqlStr = null;
				switch(type)
				{
					case "MetaDataAttr":
						attr = (MetaDataAttr)dataObject;
						sqlStr = "INSERT INTO VPATTR (ATNAME, ATID, ATTYPE) VALUES ('" +
							this.CheckData(attr.AttrName) + "','" +
							EscapeLiteral(attr.AttrId) + "','" +
							this.CheckData(attr.AttrTypeString) + "')";
						break;
					case "MetaDataAttrIndex":
						index = (MetaDataAttrIndex)dataObject;
						if(index.AttrIndexCode != null &&
							index.AttrIndexCode.Trim().Length > 0 &&
							index.AttrIndexAggCode > 0)
						{
							// Load from database
							sqlStr = "INSERT INTO VPATTRINDEX (ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) VALUES ('" +
								EscapeLiteral(index.AttrIndexId) + "','" + EscapeLiteral(index.AttrIndexCode) + "'," +
								index.AttrIndexAggCode.ToString() + "," + index.AttrIndexAttrCount + ")";
						}
						else
						{
							// Generate the code to add
							attrIndexCode = null;
							if(this.useHashAlgorithm)
							{
								hash = GetMD5Hash(index.AttrIndexCodeString); 
								attrIndexCode = "'" + hash + "' ";
							}
							else if(this.gDbType == JalrolioDbType.Firebird)
							{
								// The Firebird branch strips quotes from AttrIndexCodeString. For
								// example, "'a','b'" first becomes "'ab'" when "','" is removed,
								// then "ab" once the remaining quotes go, which yields
								// MD5SUM('ab').
								attrIndexCodeStr = index.AttrIndexCodeString.Replace("','", "");
								attrIndexCodeStr = attrIndexCodeStr.Replace("'", "");
								attrIndexCode = "MD5SUM('" + attrIndexCodeStr + "') ";
							}
							else
							{
								attrIndexCode = "CHECKSUM(" + index.AttrIndexCodeString + ") ";								
							}
							// The aggregate code is always computed on the client from the attr
							// ids, whichever way ATCCODE is produced.
							attrIndexAggCode = this.GetAttrIndexAggCodeFromAttrs(index.AttrIds);

							// A client-side hash is already a literal, so plain VALUES works.
							// CHECKSUM and MD5SUM must be evaluated by the database, so those use
							// INSERT ... SELECT, with gdbFromTableSQL supplying whatever follows
							// the select list.
							if(this.useHashAlgorithm)
							{
								// Don't use select when using hash
								sqlStr = "INSERT INTO VPATTRINDEX (ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) VALUES('" +
									EscapeLiteral(index.AttrIndexId) +
									"'," + attrIndexCode + ", " + attrIndexAggCode.ToString() + ", " + index.AttrIndexAttrCount + ")";
							}
							else
							{
								sqlStr = "INSERT INTO VPATTRINDEX (ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) SELECT '" +
									EscapeLiteral(index.AttrIndexId) +
									"'," + attrIndexCode + ", " + attrIndexAggCode.ToString() + ", " + index.AttrIndexAttrCount + this.gdbFromTableSQL;
							}
						}
						break;
					case "MetaDataFolder":
						folder = (MetaDataFolder)dataObject;
						sqlStr = "INSERT INTO VPFOLDER (FLDRID, FLDRNAME, FLDRTYPE, ATCID) VALUES ('" +
							EscapeLiteral(folder.FolderId) + "','" + this.CheckData(folder.FolderName) + "'," +
							((int)folder.FolderType).ToString() + ",'" + EscapeLiteral(folder.IndexId) + "')";
						break;
					case "MetaDataFolderHierarchy":
						hierarchy = (MetaDataFolderHierarchy)dataObject;
						sqlStr = "INSERT INTO VPFOLDERHIERARCHY (HID, PARENTFLDRID, CHILDFLDRID) VALUES ('" +
							EscapeLiteral(hierarchy.HierarchyId) + "','" + EscapeLiteral(hierarchy.ParentId) + "','" + EscapeLiteral(hierarchy.ChildId) + "')";
						break;
					case "MetaDataIndexElement":
						indexElement = (MetaDataIndexElement)dataObject;
						// AttrRelevance is stored as its integer enum value.
						sqlStr = "INSERT INTO VPATTRINDEXELEMENT (ATCID, ATID, ATREL) VALUES ('" +
							EscapeLiteral(indexElement.AttrIndexId) + "','" + EscapeLiteral(indexElement.AttrId) + "'," +
							((int)indexElement.AttrRelevance).ToString() + ")";
						break;
					case "MetaDataIndexItem":
						indexItem = (MetaDataIndexItem)dataObject;
						sqlStr = "INSERT INTO VPATTRINDEXOBJECT (ATCID, OBJID) VALUES ('" +
							EscapeLiteral(indexItem.AttrIndexId) + "','" + EscapeLiteral(indexItem.ItemId) + "')";
						break;
					case "MetaDataItem":
						item = (MetaDataItem)dataObject;
						// The item date is formatted as "yyyy-MM-dd HH:mm:ss" before CheckDate,
						// the same as in the update builder.
						modified = this.CheckDate(item.ItemDate.ToString("yyyy-MM-dd HH:mm:ss"));
						if(modified.Length == 0)
						{
							modified = "NULL";
						}
						else
						{
							modified = "'" + modified + "'";
						}
						sqlStr = "INSERT INTO VPOBJECT (OBJID, OBJNAME, OBJPATH, OBJTYPE, OBJSIZE, OBJMODIFIED, OBJAPPID, OBJAPPID2) VALUES ('" +
							EscapeLiteral(item.ItemId) + "','" + this.CheckData(item.ItemName) +
							"','" + this.CheckData(item.ItemDescription) +
							"','" + this.CheckData(item.ItemType) + "'," +
							item.ItemNumeric.ToString() + "," + modified +
							",'" + this.CheckData(item.ItemFirstApplicationId) +
							"','" + this.CheckData(item.ItemSecondApplicationId) + "')";
						break;
					case "MetaDataFolderIndex":
						folderIndex = (MetaDataFolderIndex)dataObject;
						// Column order here is FLDRID then ATCID. The values follow that order,
						// which is the reverse of the delete builder's WHERE clause.
						sqlStr = "INSERT INTO VPFOLDERATTRINDEX (FLDRID, ATCID) VALUES ('" +
							EscapeLiteral(folderIndex.FolderId) + "','" + EscapeLiteral(folderIndex.AttrIndexId) + "')";
						break;
				}

				return sqlStr;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting sql statement for insert", e);
				throw e;
			}
		}
	}
}
