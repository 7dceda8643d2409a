/*
 * Edits the metadata store's attribute indexes, the links between indexes and objects, and the
 * folder hierarchy, by building SQL text and running it. Statements run through the shared
 * gIDbCommand, through fresh commands from gIDbConn, or through the RunNonQuery helpers. Methods
 * that use the shared command or connection directly first open the database if it is closed.
 * Single-value and object overloads wrap their input into arrays of ids and delegate to the array
 * form. Every caught exception is reported to ExceptionHandler.HandleMethodException and then
 * rethrown. Folder edits rewrite parent/child rows in VPFOLDERHIERARCHY, where the parent 'ROOT'
 * marks a top-level folder.
 */
using System;
using System.Collections;
using System.Data;
using System.Globalization;
using MetaDataExceptionManagement;

namespace MetaDataServices {

	public partial class MetaDatabase {

		/// <summary>
		/// DeleteItemsWithTypeOlderThanDate
		/// </summary>
		public int DeleteItemsWithTypeOlderThanDate(string itemType, DateTime oldestDate) {
			string sOldestDate;
			string sSqlQuery;
			int retVal;

			try {
				// A null or blank type returns 0 before the database is touched.
				if (itemType == null || itemType.Trim().Length == 0) {
					return 0;
				}
				if (! IsDbOpen()) {
					Open();
				}
				// The date becomes a culture-independent text literal with month first, then day,
				// then a four-digit year, each part zero-padded.
				sOldestDate = oldestDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture);
				// Index links are deleted first because this subquery finds object ids in
				// VPOBJECT. If the objects were deleted first, the subquery would match nothing
				// and the links would stay behind.
				sSqlQuery = "DELETE FROM VPATTRINDEXOBJECT WHERE OBJID IN (SELECT O.OBJID FROM VPOBJECT O WHERE O.OBJTYPE = '" +
					EscapeSqlValue(itemType) + "'AND O.OBJMODIFIED < '" + sOldestDate + "')";
				this.gIDbCommand.CommandText = sSqlQuery;
				retVal = this.gIDbCommand.ExecuteNonQuery();
				sSqlQuery = "DELETE FROM VPOBJECT WHERE OBJTYPE = '" + EscapeSqlValue(itemType) +
					"'AND OBJMODIFIED < '" + sOldestDate + "'";
				this.gIDbCommand.CommandText = sSqlQuery;
				// retVal is overwritten here, so the result counts only the VPOBJECT rows removed,
				// not the link rows.
				retVal = this.gIDbCommand.ExecuteNonQuery();
				return retVal;
			}
			catch(Exception ex) {
				ExceptionHandler.HandleMethodException("Error deleting objects from description", ex);
				throw ex;
			}
		}

		/// <summary>
		/// DeleteItemFromDatabase
		/// </summary>
		public int DeleteItemFromDatabase(string objId) {
			try {
				if (objId == null || objId.Trim().Length == 0) {
					// A null or blank id returns 0 with no statement run.
					return 0;
				}
				if (! IsDbOpen()) {
					Open();
				}
				string sSql = "DELETE FROM VPOBJECT WHERE OBJID = '" + EscapeSqlValue(objId) + "'";
				this.gIDbCommand.CommandText = sSql;
				int retVal = this.gIDbCommand.ExecuteNonQuery();
				// Links are matched on OBJID directly, so this step does not depend on the object
				// row still existing.
				sSql = "DELETE FROM VPATTRINDEXOBJECT WHERE OBJID = '" + EscapeSqlValue(objId) + "'";
				this.gIDbCommand.CommandText = sSql;
				// The result is the sum of both deletes; for example, one object with three index
				// links returns 4.
				retVal += this.gIDbCommand.ExecuteNonQuery();
				return retVal;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error deleting object item from database", ex);
				throw ex;
			}
		}

		/// <summary>
		/// DeleteIndexesForAttrsAndObject
		/// </summary>
		public int DeleteIndexesForAttrsAndObject(MetaDataAttr attr, MetaDataItem item) {
			MetaDataAttr[] attrs = new MetaDataAttr[1];
			attrs[0] = attr;
			return DeleteIndexesForAttrsAndObject(attrs, item);
		}

		
		/// <summary>
		/// DeleteIndexesForAttrsAndObject
		/// </summary>
		public int DeleteIndexesForAttrsAndObject(MetaDataAttr[] attrs, MetaDataItem item) {
			try {
				// attrs and each of its elements must be non-null. Otherwise the resulting
				// exception is reported and rethrown.
				string[] attrIds = new string[attrs.GetLength(0)];
				for(int i = 0; i < attrs.GetLength(0); i++) {
					attrIds[i] = attrs[i].AttrId;
				}
				return DeleteIndexesForAttrsAndObject(attrIds, item);
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting indexes containting attributes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// DeleteIndexesForAttrsAndObject
		/// </summary>
		public int DeleteIndexesForAttrsAndObject(string attrId, MetaDataItem item) {
			string[] attrIds = new string[1];
			attrIds[0] = attrId;
			return DeleteIndexesForAttrsAndObject(attrIds, item);
		}

		/// <summary>
		/// DeleteIndexesForAttrsAndObject
		/// </summary>
		public int DeleteIndexesForAttrsAndObject(string[] attrIds, MetaDataItem item) {
			try {
				// For each index the lookup returns, the link between that index and the item is
				// removed through DeleteObject. The result counts indexes visited, not rows
				// deleted, and is 0 when the lookup returns null.
				MetaDataAttrIndex[] indexes = GetIndexesForAttrsAndObject(attrIds, item);
				int num = 0;
				if (indexes != null) {
					foreach (MetaDataAttrIndex index in indexes) {
						MetaDataIndexItem indexItem = new MetaDataIndexItem(index.AttrIndexId, item.ItemId);
						DeleteObject(indexItem);
						num++;
					}
				}
				return num;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error deleting indexes for attrs and object ", ex);
				throw ex;
			}
		}

		/// <summary>
		/// DeleteIndex
		/// </summary>
		public int DeleteIndex(string indexId) {
			try {
				if (indexId == null || indexId.Trim().Length == 0) {
					// This exception is raised inside the try, so it also passes through the
					// handler before it reaches the caller.
					throw new System.ArgumentNullException("indexId");
				}
				int retVal = 0;
				// Element rows and object links that name the index go first, and the VPATTRINDEX
				// row itself goes last. The result sums all three counts.
				retVal += RunNonQueryWithoutTimeout("DELETE FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlValue(indexId) + "'");
				retVal += RunNonQueryWithoutTimeout("DELETE FROM VPATTRINDEXOBJECT WHERE ATCID = '" + EscapeSqlValue(indexId) + "'");
				retVal += RunNonQueryWithoutTimeout("DELETE FROM VPATTRINDEX WHERE ATCID = '" + EscapeSqlValue(indexId) + "'");
				return retVal;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error deleting index from database", ex);
				throw ex;
			}
		}

		/// <summary>
		/// MoveItemUpIndex
		/// </summary>
		public void MoveItemUpIndex(string sourceIndexId, string sourceAttrId, string itemId) {
			try {
				if (! IsDbOpen()) {
					Open();
				}
				// attrCount is the required match count in the HAVING clause below.
				int attrCount = GetAttrCount(sourceIndexId);
				// Self-joins VPATTRINDEXELEMENT on ATID to find indexes whose elements match the
				// source index's attributes exactly attrCount times, then keeps those the item is
				// linked to. For example, with a source {A,B} and attrCount 2, an index {A,B,C}
				// qualifies and {A,C} does not.
				string sSql = "SELECT O.ATCID FROM VPATTRINDEXOBJECT O" +
					" WHERE O.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E" +
					" WHERE SUB.ATID = E.ATID AND E.ATCID = '" + EscapeSqlValue(sourceIndexId) + "' GROUP BY SUB.ATCID" +
					" HAVING COUNT(*) = " + attrCount + ")" +
					" AND O.OBJID = '" + EscapeSqlValue(itemId) + "'";
				// All ids are read into a list, and the shared reader is closed and cleared before
				// the loop, because the loop issues further statements.
				ArrayList iapprovedIds = new ArrayList();
				this.gIDbCommand.CommandText = sSql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while (this.gIDReader.Read()) {
					iapprovedIds.Add(this.gIDReader.GetString(0));
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				foreach (string atcId in iapprovedIds) {
					// This yields the candidate index's attributes without sourceAttrId. An empty
					// result means the index held only that attribute, so the item's link is
					// simply removed.
					string[] attrIds = GetAttrIdsByIndexIdWithoutAttr(atcId, sourceAttrId);
					if (attrIds.GetLength(0) == 0) {
						MetaDataIndexItem iListDelete = new MetaDataIndexItem(atcId, itemId);
						DeleteObject(iListDelete);
					}
					else {
						// Finds the index for the reduced attribute set, and the item is relinked
						// to it. For example, an item in {A,B,C} moved up from C ends up linked to
						// the index for {A,B}.
						MetaDataAttrIndex attrIndex = GetIndexFromAttrs(attrIds, true);
						MetaDataIndexItem iListDelete = new MetaDataIndexItem(atcId, itemId);
						DeleteObject(iListDelete);
						// When the reduced set maps back to the source index, no new link is
						// added.
						if (! attrIndex.AttrIndexId.Equals(sourceIndexId) ) {
							MetaDataIndexItem iListInsert = new MetaDataIndexItem(attrIndex.AttrIndexId, itemId);
							// The delete before the insert keeps an existing link from being
							// written twice.
							DeleteObject(iListInsert);
							InsertObject(iListInsert);
						}
					}
				}
			}
			catch (Exception ex) {
				// Closes a reader left open by a failure during the read loop, so the shared field
				// is not left holding an open reader.
				if ((this.gIDReader != null) && (! this.gIDReader.IsClosed)) {
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error processing drag and drop of VPOBJECT", ex);
				throw ex;
			}
		}

		/// <summary>
		/// ChangeAttrInFolderIndexes
		/// </summary>
		public int ChangeAttrInFolderIndexes(MetaDataFolder folder, MetaDataAttr oldAttr, MetaDataAttr newAttr, bool cascade) {
			MetaDataAttr[] oldAttrs = new MetaDataAttr[1];
			oldAttrs[0] = oldAttr;
			MetaDataAttr[] newAttrs = new MetaDataAttr[1];
			newAttrs[0] = newAttr;
			return ChangeAttrsInFolderIndexes(folder, oldAttrs, newAttrs, cascade);
		}

		/// <summary>
		/// ChangeAttrsInFolderIndexes
		/// </summary>
		public int ChangeAttrsInFolderIndexes(MetaDataFolder folder, MetaDataAttr[] oldAttrs, MetaDataAttr[] newAttrs, bool cascade) {
			try {
				int retVal = 0;
				// Holds the folder index's current attribute ids as a set. Removed attributes are
				// taken out and added ones put in, so the final set can be written back in one
				// update.
				string[] attrIds = GetAttrIdsByIndexId(folder.IndexId);
				Hashtable htAttrs = new Hashtable();
				foreach (string id in attrIds) {
					htAttrs.Add(id, id);
				}
				foreach (MetaDataAttr oAttr in oldAttrs) {
					// Only the index and attribute ids matter for the delete, so relevance is
					// passed as NotSet.
					MetaDataIndexElement indexElement = new MetaDataIndexElement(folder.IndexId, oAttr.AttrId, AttrIndexRelevance.NotSet);
					DeleteObject(indexElement);
					if (htAttrs.Contains(oAttr.AttrId)) {
						htAttrs.Remove(oAttr.AttrId);
					}
				}
				foreach (MetaDataAttr nAttr in newAttrs) {
					// New elements carry each attribute's own relevance. retVal counts one per
					// inserted element.
					MetaDataIndexElement indexElement = new MetaDataIndexElement(folder.IndexId, nAttr.AttrId, nAttr.AttrRelevance);
					InsertObject(indexElement);
					if (! htAttrs.Contains(nAttr.AttrId)) {
						htAttrs.Add(nAttr.AttrId, nAttr.AttrId);
					}
					retVal++;
				}
				// The array is rebuilt from the set. Hashtable order is unspecified, so the ids
				// are not in any guaranteed order.
				attrIds = new string[htAttrs.Count];
				IDictionaryEnumerator enu = htAttrs.GetEnumerator();
				int iAttr = 0;
				while (enu.MoveNext()) {
					attrIds[iAttr] = (string) enu.Key;
					iAttr++;
				}
				MetaDataAttrIndex index = new MetaDataAttrIndex(folder.IndexId, attrIds);
				UpdateObject(index);
				// With cascade, the same replacement is repeated down every subfolder, and the
				// counts add up. For example, one new attribute on a folder with two subfolders
				// that have no children of their own returns 3.
				if (cascade) {
					ArrayList subFolders = GetSubFolders(folder.FolderId);
					foreach (MetaDataFolder subFolder in subFolders) {
						retVal += ChangeAttrsInFolderIndexes(subFolder, oldAttrs, newAttrs, cascade);
					}
				}
				return retVal;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error changing attr in folder indexes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// UpdateFolderParents
		/// </summary>
		public int UpdateFolderParents(MetaDataFolder folder, MetaDataFolder[] newParents) {
			try {
				// A null folder or a null parent array returns 0 with no change.
				if (folder == null) {
					return 0;
				}
				if (newParents == null) {
					return 0;
				}
				// Each parent must be non-null. Only the folder ids are passed on.
				string[] folderIds = new string[newParents.GetLength(0)];
				int i = 0;
				foreach (MetaDataFolder fldr in newParents) {
					folderIds[i++] = fldr.FolderId;
				}
				return UpdateFolderParents(folder.FolderId, folderIds);
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error changing attr in folder indexes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// UpdateFolderParents
		/// </summary>
		public int UpdateFolderParents(string folderId, string[] newParentIds) {
			try {
				if (folderId == null) {
					return 0;
				}
				if (newParentIds == null) {
					return 0;
				}
				if (! IsDbOpen()) {
					Open();
				}
				// All current parent links of the folder are removed first, so the folder ends
				// with exactly the given parents. An empty array leaves it with none and returns
				// 0.
				string sSqlQuery = "DELETE FROM VPFOLDERHIERARCHY WHERE CHILDFLDRID = '" + EscapeSqlValue(folderId) + "'";
				this.gIDbCommand.CommandText = sSqlQuery;
				int iNoRows = this.gIDbCommand.ExecuteNonQuery();
				// The delete count is discarded; the result sums only the InsertObject results.
				iNoRows = 0;
				foreach (string parentId in newParentIds) {
					// Each hierarchy row gets a fresh GUID as its HID.
					MetaDataFolderHierarchy fldrH = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), parentId, folderId);
					iNoRows += InsertObject(fldrH);
				}
				return iNoRows;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error updating folder parents", ex);
				throw ex;
			}
		}

		/// <summary>
		/// CreateIndexFromAttrs
		/// </summary>
		public MetaDataAttrIndex CreateIndexFromAttrs(MetaDataAttr[] attrs) {
			try {
				string attrIndexId = "";
				if (! IsDbOpen()) {
					Open();
				}
				// A fresh GUID becomes the new index's ATCID.
				Guid g = Guid.NewGuid();
				attrIndexId = g.ToString();
                string[] attrIds = new string[attrs.GetLength(0)];
                for (int i = 0; i < attrs.GetLength(0); i++) {
                    attrIds[i] = attrs[i].AttrId;
                }
				MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(attrIndexId, attrIds);
				string attrIndexStr = attrIndex.AttrIndexCodeString;
				string attrIndexCodeStr = null;
				// The index code comes from one of three sources: an MD5 hash computed in .NET,
				// the database's MD5SUM on Firebird, or CHECKSUM over the code string elsewhere.
				if (useHashAlgorithm) {
					string hKey = GetMD5Hash(attrIndexStr);
					attrIndexCodeStr = "'" + hKey + "' ";
				}
				else if (gDbType == JalrolioDbType.Firebird) {
					// Removes the separators and quotes so MD5SUM receives the ids as one run. A
					// code string such as 'a','b' becomes ab.
					string fieldValue = attrIndexStr.Replace("','", "");
					fieldValue = fieldValue.Replace("'", "");
					attrIndexCodeStr = "MD5SUM('" + fieldValue + "') ";
				}
				else {
					attrIndexCodeStr = "CHECKSUM(" + attrIndexStr + ") ";
				}
				int attrAggKey = GetAttrIndexAggCodeFromAttrs(attrIds);
				string sqlStmt = "";
				// A precomputed hash is a plain literal, so VALUES works. The database-side
				// functions are instead evaluated in a SELECT followed by gdbFromTableSQL.
				if (useHashAlgorithm) {
					sqlStmt = "INSERT INTO VPATTRINDEX(ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT)" +
						" VALUES ('" + attrIndexId + "', " + 
						attrIndexCodeStr + ", " + attrAggKey.ToString() + ", " + attrIds.GetLength(0) + ")";
				}
				else {
					sqlStmt = "INSERT INTO VPATTRINDEX(ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) " +
						"SELECT  '" + attrIndexId + "', " + 
						attrIndexCodeStr + ", " + attrAggKey.ToString() + ", " + attrIds.GetLength(0) + gdbFromTableSQL;
				}
				// A separate command from the connection is used here, and the shared gIDbCommand
				// is left unchanged.
				IDbCommand dbCmd = this.gIDbConn.CreateCommand();
				dbCmd.CommandText = sqlStmt;
				int iNoRows = dbCmd.ExecuteNonQuery();
				// Element rows are written only when the VPATTRINDEX insert affected a row;
				// otherwise the method returns null.
				if (iNoRows > 0) {
					foreach (MetaDataAttr attr in attrs) {
						sqlStmt = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
							"SELECT '" + attrIndexId + "', '" +
							EscapeSqlValue(attr.AttrId) + "'," +
							((int) attr.AttrRelevance).ToString() + gdbFromTableSQL;
						dbCmd.CommandText = sqlStmt;
						try {		
							dbCmd.ExecuteNonQuery();
						}
						catch (Exception ex) {
							// An error whose message contains VIOLATION OF PRIMARY KEY is
							// swallowed, so a duplicate element row is skipped and the remaining
							// attributes are still inserted. Any other error is rethrown.
							if (ex.Message.ToUpper().IndexOf("VIOLATION OF PRIMARY KEY") < 0) {
								throw ex;
							}
						}

					}
					return attrIndex;
				}
				else {
					return null;
				}
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error creating index from attrs by metadataattr", ex);
				throw ex;
			}
		}

		/// <summary>
		/// CreateIndexFromAttrs
		/// </summary>
		public MetaDataAttrIndex CreateIndexFromAttrs(string[] attrIds) {
			try {

				string attrIndexId = "";
				if (! IsDbOpen()) {
					Open();
				}
				Guid g = Guid.NewGuid();
				attrIndexId = g.ToString();
				MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(attrIndexId, attrIds);
				string attrIndexStr = attrIndex.AttrIndexCodeString;
				string attrIndexCodeStr = null;
				// Unlike the MetaDataAttr overload, this form always uses the SELECT insert, even
				// with a precomputed hash.
				if (useHashAlgorithm) {
					string hKey = GetMD5Hash(attrIndexStr);
					attrIndexCodeStr = "'" + hKey + "' ";
				}
				else if (gDbType == JalrolioDbType.Firebird) {
					string fieldValue = attrIndexStr.Replace("','", "");
					fieldValue = fieldValue.Replace("'", "");
					attrIndexCodeStr = "MD5SUM('" + fieldValue + "') ";
				}
				else {
					attrIndexCodeStr = "CHECKSUM(" + attrIndexStr + ") ";
				}
				int attrAggKey = GetAttrIndexAggCodeFromAttrs(attrIds);
				string sqlStmt = "INSERT INTO VPATTRINDEX(ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) " +
					"SELECT '" + attrIndexId + "', " + 
					attrIndexCodeStr + ", " + attrAggKey.ToString() + ", " + attrIds.GetLength(0) + gdbFromTableSQL;

				IDbCommand dbCmd = this.gIDbConn.CreateCommand();
				dbCmd.CommandText = sqlStmt;
				int iNoRows = dbCmd.ExecuteNonQuery();
				if (iNoRows > 0) {
					foreach (string attrId in attrIds) {
						// Elements are written with relevance 0, and a failure on any of them is
						// not tolerated.
						sqlStmt = 	"INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
							"VALUES ('" + attrIndexId + "', '" +
							EscapeSqlValue(attrId) +  "', 0)"; 
						dbCmd.CommandText = sqlStmt;
						dbCmd.ExecuteNonQuery();
					}
					return attrIndex;
				}
				else {
					return null;
				}
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error adding new index with attr", ex);
				throw ex;
			}
		}		

		/// <summary>
		/// CreateIndexFromAttrAndIndex
		/// </summary>
		public string CreateIndexFromAttrAndIndex(string attrId, string indexId) {
			try {

				string attrIndexId = "";
				if (! IsDbOpen()) {
					Open();
				}
				Guid g = Guid.NewGuid();
				attrIndexId = g.ToString();
				// The new index's attributes are the given index's attributes plus attrId, sorted
				// into one string before the code is computed.
				string[] attrIds = GetAttrIdsByIndexId(indexId);
				string[] newAttrIds = new string[attrIds.GetLength(0) + 1];
				attrIds.CopyTo(newAttrIds, 0);
				newAttrIds[attrIds.GetLength(0)] = attrId;
				string attrString = GetSortedString(newAttrIds);
				string attrCodeString = null;
				if (useHashAlgorithm) {
					string hKey = GetMD5Hash(attrString);
					attrCodeString = "'" + hKey + "' ";
				}
				else if (gDbType == JalrolioDbType.Firebird) {
					string fieldValue = attrString.Replace("','", "");
					fieldValue = fieldValue.Replace("'", "");
					attrCodeString = "MD5SUM('" + fieldValue + "') ";
				}
				else {
					attrCodeString = "CHECKSUM(" + attrString + ") ";
				}
				int iNoRows = 0;
				string sqlStmt;
				switch (gDbType) {
					case (JalrolioDbType.Firebird): {
						// Holds the value from GetFirebirdCheckSumAgg, which is stored in
						// ATCAGGCODE, while the attribute count goes to ATCATTRCOUNT.
						int attrCount = GetFirebirdCheckSumAgg(newAttrIds);
						sqlStmt = "INSERT INTO VPATTRINDEX(ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) VALUES (" +
							"'" + attrIndexId + "', " + attrCodeString + "," + attrCount.ToString() + "," + newAttrIds.GetLength(0) + ")";
						iNoRows = RunNonQuery(sqlStmt);
						if (iNoRows > 0) {
							// Copies every element of the source index, with its relevance, onto
							// the new index.
							sqlStmt = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
								"SELECT '" + attrIndexId + "', ATID, ATREL FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlValue(indexId) + "' ";
							iNoRows = RunNonQuery(sqlStmt);
							// The NOT IN guard adds attrId with relevance 0 only if the copy did
							// not already bring it in. iNoRows then sums the copied and added
							// rows.
							sqlStmt = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
								"SELECT '" + attrIndexId + "', '" +
								EscapeSqlValue(attrId) + "', 0 " + this.gdbFromTableSQL +
								" WHERE 1 NOT IN (SELECT 1 FROM VPATTRINDEXELEMENT WHERE ATCID = '" + attrIndexId + "' AND ATID = '" +
								EscapeSqlValue(attrId) + "') ";
							iNoRows += RunNonQuery(sqlStmt);
							if (iNoRows > 0) {
								return attrIndexId;
							}
							else {
								return null;
							}
						}
						else {
							return null;
						}
					}
					case (JalrolioDbType.MSDE):
					default: {
						// Only ATCID and ATCCODE are written here; the code and count columns are
						// filled afterwards by UpdateIndexAttrCodeAndCount.
						sqlStmt = "INSERT INTO VPATTRINDEX(ATCID, ATCCODE) " +
							"SELECT '" + attrIndexId + "', " + attrCodeString + this.gdbFromTableSQL;
						IDbCommand dbCmd = this.gIDbConn.CreateCommand();
						dbCmd.CommandText = sqlStmt;
						iNoRows = dbCmd.ExecuteNonQuery();
						if (iNoRows > 0) {
							// UNION drops a duplicate row when the source already holds attrId
							// with relevance 0. If the source holds it with another relevance,
							// both rows remain.
							sqlStmt = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
								"SELECT '" + attrIndexId + "', ATID, ATREL FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlValue(indexId) + "' UNION " +
								"SELECT '" + attrIndexId + "', '" +
								EscapeSqlValue(attrId) +  "', 0";
							dbCmd.CommandText = sqlStmt;
							iNoRows = dbCmd.ExecuteNonQuery();
							if (iNoRows > 0) {
								string[] indexIds = new string[1];
								indexIds[0] = attrIndexId;
								UpdateIndexAttrCodeAndCount(indexIds);
								return attrIndexId;
							}
							else {
								return null;
							}
						}
						else {
							return null;
						}
					}
				}
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error adding new index with attr", ex);
				throw ex;
			}
		}


		/// <summary>
		/// CreateIndexFromAttrAndFolderId
		/// </summary>
		public string CreateIndexFromAttrAndFolderId(string attrId, string folderId) {
			try {

				string attrIndexId = "";
				if (! IsDbOpen()) {
					Open();
				}
				Guid g = Guid.NewGuid();
				attrIndexId = g.ToString();
				// The folder's current index is looked up, and the new index id comes from
				// CreateIndexFromAttrAndIndex.
				MetaDataAttrIndex index = GetIndexFromFolderId(folderId);
				return CreateIndexFromAttrAndIndex(attrId, index.AttrIndexId);
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error adding new index with attr", ex);
				throw ex;
			}
		}

		/// <summary>
		/// UpdateNodeText
		/// </summary>
		public int UpdateNodeText(string objid, string newText, string oldText) {
			try {
				if(! IsDbOpen()) {
					Open();
				}
				// Renames the folder whose FLDRID equals objid. The result is 0 when no such
				// folder exists.
				this.gIDbCommand.CommandText = "UPDATE VPFOLDER SET FLDRNAME = '" + EscapeSqlValue(newText) + "' WHERE FLDRID = '" + EscapeSqlValue(objid) + "'";
				int result = this.gIDbCommand.ExecuteNonQuery();
				return result;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error updating folder text", ex);
				throw ex;
			}
		}

		/// <summary>
		/// UpdateFolderRoot
		/// </summary>
		public int UpdateFolderRoot(string fldrId, bool setRoot) {
			try {
				if(! IsDbOpen()) {
					Open();
				}
				// true links the folder under 'ROOT' with a new HID, and calling it again adds
				// another such row. false removes only the 'ROOT' link and leaves other parents in
				// place.
				if (setRoot) {
					Guid g = Guid.NewGuid();
					string hId = g.ToString();
					this.gIDbCommand.CommandText = "INSERT INTO VPFOLDERHIERARCHY (HID, PARENTFLDRID, CHILDFLDRID) VALUES ('" +
						hId + "','ROOT','" + EscapeSqlValue(fldrId) + "')";
				}
				else {
					this.gIDbCommand.CommandText = "DELETE FROM VPFOLDERHIERARCHY WHERE CHILDFLDRID = '" + EscapeSqlValue(fldrId) + "' AND PARENTFLDRID = 'ROOT'";
				}
				int result = this.gIDbCommand.ExecuteNonQuery();
				return result;
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error updating folder root", ex);
				throw ex;
			}
		}

		/// <summary>
		/// DeleteFolder
		/// </summary>
		public void DeleteFolder(string folderId, bool cascade) {
			try {
				// An empty or null id throws, and the exception is reported and rethrown by the
				// handler below.
				if (folderId == null || folderId.Length == 0) {
					throw new ArgumentNullException("Null folderId passed to delete folder");
				}
				if (cascade) {
					int i = 0;
					string oldId = folderId;
					// If the folder row does not exist, the loop is skipped. Only the final delete
					// of the folder's own parent links still runs.
					int iRows = RunNonQuery("delete from VPFOLDER where fldrid = '" + EscapeSqlValue(folderId) + "'");
					// Deletes descendants one level per pass. Each pass removes the folders under
					// oldId, relabels their child links to the marker 'DELETE'+i, then drops
					// oldId's links, and the marker becomes the next oldId. For a chain F→C→G: the
					// first pass deletes C and turns C→G into DELETE0→G, and the second deletes G,
					// relabels nothing, and ends.
					while (iRows > 0) {
						RunNonQuery("delete from VPFOLDER where fldrid in (select childfldrid from VPFOLDERHIERARCHY where parentfldrid = '" + EscapeSqlValue(oldId) + "')");
						iRows = RunNonQuery("update VPFOLDERHIERARCHY set parentfldrid = 'DELETE" + 
							Convert.ToString(i) + "' where parentfldrid in (select childfldrid from VPFOLDERHIERARCHY where parentfldrid = '" + EscapeSqlValue(oldId) + "')");
						RunNonQuery("delete from VPFOLDERHIERARCHY where parentfldrid = '" + EscapeSqlValue(oldId) + "'");
						oldId = "DELETE" + Convert.ToString(i);
						i++;
					}
					// Finally removes the links that held the deleted folder under its parents.
					iRows = RunNonQuery("delete from VPFOLDERHIERARCHY where childfldrid = '" + EscapeSqlValue(folderId) + "'");
					return;
				}
				else {
					int iRows = RunNonQuery("delete from VPFOLDER where fldrid = '" + EscapeSqlValue(folderId) + "'");
					if (iRows > 0) {
						// Splices the folder out of the tree by linking each of its children to
						// each of its parents, with ids from the database's newid(). For example,
						// P→F→C becomes P→C, and a folder under 'ROOT' passes 'ROOT' to its
						// children.
						RunNonQuery("insert into VPFOLDERHIERARCHY(hid, parentfldrid, childfldrid) " +
							"select newid(), p.parentfldrid, c.childfldrid from VPFOLDERHIERARCHY p, VPFOLDERHIERARCHY c " +
							"where p.childfldrid = c.parentfldrid and c.parentfldrid = '" + EscapeSqlValue(folderId) + "'");
						RunNonQuery("delete from VPFOLDERHIERARCHY where parentfldrid = '" + EscapeSqlValue(folderId) + "'");
						RunNonQuery("delete from VPFOLDERHIERARCHY where childfldrid = '" + EscapeSqlValue(folderId) + "'");
						return;
					}
				}
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error deleting folder from hierarchy", ex);
				throw ex;
			}
		}

		/// <summary>
		/// RemoveSubFolder
		/// </summary>
		public void RemoveSubFolder(string folderId, string subFolderId) {
			try {
				if (folderId == null || folderId.Length == 0) {
					throw new ArgumentNullException("Null folderId passed to delete folder");
				}
				if (subFolderId == null || subFolderId.Length == 0) {
					throw new ArgumentNullException("Null folderId passed to delete folder");
				}
				// Only the link is removed; both folder rows stay.
				string sqlStmt = "DELETE FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = '" + 
					EscapeSqlValue(folderId) + "' AND CHILDFLDRID = '" + EscapeSqlValue(subFolderId) + "'";
				RunNonQuery(sqlStmt);
			}
			catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error removing folder from hierarchy", ex);
				throw ex;
			}
		}

		public int ClearDrive( string sDriveLetter )
		{
			try
			{
				String strSQL;
				int result;
				if( !IsDbOpen() )
				{
					Open();
				}
				// Deletes the type 1 folder named sDriveLetter. The loop then removes type 0
				// folders whose hierarchy parent no longer exists, one more level per pass, until
				// a pass deletes nothing.
				RunNonQuery("delete from VPFOLDER where fldrtype = 1 and fldrname='" + EscapeSqlValue(sDriveLetter) + "'"); 
				strSQL = "delete from VPFOLDER where fldrtype=0 ";
				strSQL = strSQL + " and fldrid in (select childfldrid from VPFOLDERHIERARCHY ";
				strSQL = strSQL + " where parentfldrid not in (select fldrid from VPFOLDER))";
				result = 1;
				while( result > 0 )
				{
					result = RunNonQuery(strSQL);
				}
				// Objects under the path prefix still exist at this point, because the subquery
				// needs them; they are deleted last. A prefix such as C matches every path that
				// starts with C.
				RunNonQuery("delete from VPATTRINDEXOBJECT where objid in (select objid from  VPOBJECT where objpath like '" + EscapeSqlValue(sDriveLetter) + "%')");
				RunNonQuery("delete from VPATTRINDEXOBJECT where objid not in (select objid from  VPOBJECT)");
				// The UNION with 'ROOT' keeps top-level links while hierarchy rows that point at
				// deleted folders are dropped.
				RunNonQuery("delete from VPFOLDERHIERARCHY where parentfldrid not in (select fldrid from VPFOLDER UNION select 'ROOT')" );
				RunNonQuery("delete from VPFOLDERHIERARCHY where childfldrid not in (select fldrid from VPFOLDER)" );
				RunNonQuery("delete from  VPOBJECT where objpath like '" + EscapeSqlValue(sDriveLetter) + "%'");
				// The result is 0 whenever no exception occurs.
				return 0;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing truncate object", ex);
                throw ex;				
			}
		}

		/// <summary>
		/// CopyAttrToIndexes
		/// </summary>
		public int CopyAttrToIndexes(string oldAttrId, string newAttrId) {
			// The array's single element is left null, so no index id is passed as the exception.
			string[] indexIds = new string[1];
			return CopyAttrToIndexes(oldAttrId, newAttrId, indexIds);
		}		

		/// <summary>
		/// CopyAttrToIndexes
		/// </summary>
		public int CopyAttrToIndexes(string oldAttrId, string newAttrId, string exceptionIndexId) {
			string[] indexIds = new string[1];
			// Wraps the one excepted index id for the array overload.
			indexIds[0] = exceptionIndexId;
			return CopyAttrToIndexes(oldAttrId, newAttrId, indexIds);
		}

	}
}
