/*
 * Copies, merges and moves attribute-index data in the metadata store by building SQL text from
 * escaped literals and running it on the shared connection. Attribute ids are tied to indexes
 * through VPATTRINDEXELEMENT rows, objects through VPATTRINDEXOBJECT, and folders through VPFOLDER
 * and VPFOLDERHIERARCHY. After element rows change, the methods pass the affected index ids to
 * UpdateIndexAttrCodeAndCount. FindAndReplaceAttrInIndexes builds on MoveObjectsToIndex: it merges
 * an index into one that would become identical after the swap, then renames or drops the old
 * attribute elsewhere. Each public method picks Firebird or default SQL by gDbType, and on failure
 * it logs through ExceptionHandler and rethrows.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Common;
using System.Security.Cryptography;
using System.Collections;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	public partial class MetaDatabase
	{
		/// <summary>
		/// Adds newAttrId, with ATREL 0, to each index that holds oldAttrId. It skips indexes that
		/// already hold newAttrId and those named in exceptionIndexIds, and the default branches
		/// also skip indexes where another index already has exactly the enlarged attribute set.
		/// Returns the insert's row count.
		/// </summary>
		public int CopyAttrToIndexes(string oldAttrId, string newAttrId, string[] exceptionIndexIds)
		{
			try
			{
				// Blank or whitespace-only ids are rejected with ArgumentNullException just like
				// null, before any database work.
				if (oldAttrId == null || oldAttrId.Trim().Length == 0)
					throw new ArgumentNullException("oldAttrId");

				if (newAttrId == null || newAttrId.Trim().Length == 0)
					throw new ArgumentNullException("newAttrId");

				// new and old attrs are the same
				if (newAttrId.Equals(oldAttrId))
					return 0;

				// The connection is opened only after the argument checks, so invalid calls never
				// touch the database.
				if (!IsDbOpen())
					Open();

				string sql = null;

				// process indexes to have attr added
				bool addingreplace = true;
				// The exception list counts as absent when it is null, when it is empty, or when
				// its first element is null. A list such as {null, "9"} is therefore treated as
				// having no exceptions at all.
				if (exceptionIndexIds == null || exceptionIndexIds.GetLength(0) == 0 || exceptionIndexIds[0] == null)
				{
					addingreplace = false;
				}
				if (!addingreplace)
				{
					switch(gDbType)
					{
						// Firebird has no CHECKSUM_AGG, so this branch tests only element
						// membership and the count-plus-one rule. gdbFromTableSQL is appended
						// after the constant SELECT, since Firebird requires a FROM clause there.
						case JalrolioDbType.Firebird:
							sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " + 
								"SELECT ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
								"FROM VPATTRINDEXELEMENT MAIN " +
								"WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "' " +
								"AND ATCID NOT IN " + 
								"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "') AND " +
								"ATCID NOT IN " + 
								"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " + 
								"WHERE I.ATCID = E.ATCID " + 
								"AND ( E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID ) OR E.ATID IN (SELECT '" + EscapeSqlLiteral(newAttrId) + "' " + gdbFromTableSQL + ")) "+
								"GROUP BY E.ATCID " +
								"HAVING COUNT(*) = " +
								"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1))";
							break;
						default:
							// NOT EXISTS looks for an index whose ATCAGGCODE equals CHECKSUM_AGG
							// over MAIN's attributes plus newAttrId, and whose element rows within
							// that set number one more than MAIN's. Example: X holds {A,B} and A
							// is copied as C, so the target set is {A,B,C}. An index Y with a
							// matching code and 2+1 = 3 elements in that set blocks the insert
							// into X, which keeps two indexes from sharing one set.
							sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " + 
								"SELECT ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
								"FROM VPATTRINDEXELEMENT MAIN " +
								"WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "' " +
								"AND ATCID NOT IN " + 
								"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "') AND " +
								"NOT EXISTS " + 
								"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " + 
								"WHERE I.ATCID = E.ATCID " + 
								"AND I.ATCAGGCODE IN (" +
								"SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') ATTRLIST) " + 
								"AND E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') "+
								"GROUP BY E.ATCID " +
								"HAVING COUNT(*) = " +
								"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1))";
							break;
					}
				}
				else 
				{
					// Builds the quoted, comma-separated IN list, so {"7","9"} becomes '7','9'.
					// Each id goes through EscapeSqlLiteral because it is spliced into the SQL
					// text.
					string indexIds = "";
					for (int i = 0; i < exceptionIndexIds.GetLength(0); i ++)
					{
						if (i > 0) 
							indexIds += ",";
						indexIds += "'" + EscapeSqlLiteral(exceptionIndexIds[i]) + "'";
					}

					switch (gDbType)
					{
						case JalrolioDbType.Firebird:
							// Same insert as above, except that the NOT IN subquery also unions
							// the excepted index ids, so those indexes never receive newAttrId.
							sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
								"SELECT MAIN.ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
								"FROM VPATTRINDEXELEMENT MAIN " +
								"WHERE MAIN.ATID = '" + EscapeSqlLiteral(oldAttrId) + "' " +
								"AND MAIN.ATCID NOT IN " +
								"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "' UNION SELECT ATCID FROM VPATTRINDEX WHERE ATCID IN (" + indexIds + ")) AND " +
								"NOT EXISTS " +
								"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
								"WHERE I.ATCID = E.ATCID " +
								"AND (E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID ) OR E.ATID IN ( SELECT '" + EscapeSqlLiteral(newAttrId) + "'  " + gdbFromTableSQL + "))" +
								"GROUP BY E.ATCID " +
								"HAVING COUNT(*) = " +
								"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1))";
 							break;
						default:
							sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
								"SELECT MAIN.ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
								"FROM VPATTRINDEXELEMENT MAIN " +
								"WHERE MAIN.ATID = '" + EscapeSqlLiteral(oldAttrId) + "' " +
								"AND MAIN.ATCID NOT IN " +
								"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "' UNION SELECT ATCID FROM VPATTRINDEX WHERE ATCID IN (" + indexIds + ")) AND " +
								"NOT EXISTS " +
								"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
								"WHERE I.ATCID = E.ATCID " +
								"AND I.ATCAGGCODE IN (" +
								"SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') ATTRLIST) " +
								"AND E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') " +
								"GROUP BY E.ATCID " +
								"HAVING COUNT(*) = " +
								"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1))";
							break;
					}
				}

				// The count is one row per MAIN element row holding oldAttrId that passed every
				// filter.
				int count = RunNonQuery(sql);
				// The refresh runs only after the insert, so UpdateIndexAttrCodeAndCount sees the
				// new element rows for each id the helper returns.
				string[] indexIdsWithAttr = GetIndexIdsWithAttrIdWithAttrId(oldAttrId, newAttrId);
				foreach (string indexId in indexIdsWithAttr)
				{
					UpdateIndexAttrCodeAndCount(indexId);
				}


				string selectUnique = "";
				switch(gDbType)
				{
					case JalrolioDbType.Firebird:
						selectUnique = "SELECT COUNT(*) FROM COUNTTABLE";
						break;
					default:
						// Counts the ATCCODE values held by more than one VPATTRINDEX row. For
						// example, codes 5,5,8,8,8,9 give 2.
						selectUnique = "SELECT COUNT(*) FROM (SELECT ATCCODE FROM VPATTRINDEX GROUP BY ATCCODE HAVING COUNT(*) > 1) COUNTTABLE";
						break;
				}

				gIDbCommand.CommandText = selectUnique;
				int duplicateAttrCodes = (int)gIDbCommand.ExecuteScalar();
				
				// A nonzero result does not undo or stop anything. The insert has already run, the
				// SQL is only logged with a null exception, and count is still returned.
				if (duplicateAttrCodes > 0) 
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Publishing sql that changed dup count: " + sql, null);
				}

				return count;
			}
			catch (Exception e)
			{
				// log and propagate
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error copying attr to indexes of other attr", e);
				// Logging happens before the rethrow, so every failure is recorded here, including
				// the argument checks.
				throw e;
			}
		}

		/// <summary>
		/// Adds newAttrId to each index whose attributes include all of oldIndexId's attributes,
		/// which covers oldIndexId itself. It uses the same skip rules as CopyAttrToIndexes and
		/// returns the inserted row count, or 0 when oldIndexId has no attributes.
		/// </summary>
		public int CopyAttrToCommonIndexes(string oldIndexId, string newAttrId, string[] exceptionIndexIds)
		{
			try
			{
				if (oldIndexId == null || oldIndexId.Trim().Length == 0)
					throw new ArgumentNullException("oldIndexId");

				if (newAttrId == null || newAttrId.Trim().Length == 0)
					throw new ArgumentNullException("newAttrId");

				if (!IsDbOpen())
					Open();

				string sql = null;

				bool addingreplace = true;
				if (exceptionIndexIds == null || exceptionIndexIds.GetLength(0) == 0 || exceptionIndexIds[0] == null)
				{
					addingreplace = false;
				}

				// retrieve attrids of index
				if (!IsDbOpen())
					Open();
				// A null result and an empty array both end in 0. An empty array leaves whereAttr
				// null, which the check below catches.
				string[] attrIds = GetAttrIdsByIndexId(oldIndexId);

				// fail if no indexes are found
				if (attrIds == null)
					return 0;

				// create list of index joins to get relevant indexes
				string whereAttr = null;
				// Each attribute adds one IN test, and the tests are joined with AND, so MAIN must
				// belong to an index that contains every attribute. For {A,B} the text becomes
				// WHERE MAIN.ATCID IN (... ATID = 'A') AND MAIN.ATCID IN (... ATID = 'B'), with a
				// trailing space before the next AND.
				for(int toplevel = 0; toplevel < attrIds.GetLength(0); toplevel++)
				{
					string attrId = attrIds[toplevel];
					if (toplevel == 0)
						whereAttr = "WHERE ";
					else
						whereAttr += "AND ";

					whereAttr = whereAttr + "MAIN.ATCID IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(attrId) + "') ";
				}

				if (whereAttr == null)
					return 0;

				// Every element row of a matching index passes the WHERE, so the final GROUP BY
				// MAIN.ATCID collapses them into one inserted row per index. Without it, an index
				// with three elements would receive newAttrId three times.
				if (!addingreplace)
				{
					if (gDbType == JalrolioDbType.Firebird)
						sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
							"SELECT ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
							"FROM VPATTRINDEXELEMENT MAIN " +
							whereAttr +
							"AND ATCID NOT IN " +
							"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "') AND " +
							"NOT EXISTS " +
							"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
							"WHERE I.ATCID = E.ATCID " +
							"AND ( I.ATCAGGCODE IN (SELECT " + gdbChecksum + "FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID ) or I.ATCAGGCODE IN "+
							"(SELECT '" + EscapeSqlLiteral(newAttrId) + "') "+ gdbFromTableSQL + ") "+ 
							"AND E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') " +
							"GROUP BY E.ATCID " +
							"HAVING COUNT(*) = " +
							"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1)) " +
							"GROUP BY MAIN.ATCID";
					else
						sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
							"SELECT ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
							"FROM VPATTRINDEXELEMENT MAIN " +
							whereAttr +
							"AND ATCID NOT IN " +
							"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "') AND " +
							"NOT EXISTS " +
							"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
							"WHERE I.ATCID = E.ATCID " +
							"AND I.ATCAGGCODE IN (" +
							"SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') ATTRLIST) " +
							"AND E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') " +
							"GROUP BY E.ATCID " +
							"HAVING COUNT(*) = " +
							"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1)) " + 
							"GROUP BY MAIN.ATCID";

				}
				else 
				{
					string indexIds = "";
					for (int i = 0; i < exceptionIndexIds.GetLength(0); i ++)
					{
						if (i > 0) 
							indexIds += ",";
						indexIds += "'" + EscapeSqlLiteral(exceptionIndexIds[i]) + "'";
					}

					// With exceptions, a single statement serves every database type and uses the
					// CHECKSUM_AGG test from the default branch.
					sql = "INSERT INTO VPATTRINDEXELEMENT(ATCID, ATID, ATREL) " +
						"SELECT MAIN.ATCID, '" + EscapeSqlLiteral(newAttrId) + "', 0 " +
						"FROM VPATTRINDEXELEMENT MAIN " +
						whereAttr +
						"AND MAIN.ATCID NOT IN " +
						"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(newAttrId) + "' UNION SELECT ATCID FROM VPATTRINDEX WHERE ATCID IN (" + indexIds + ")) AND " +
						"NOT EXISTS " +
						"(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
						"WHERE I.ATCID = E.ATCID " +
						"AND I.ATCAGGCODE IN (" +
						"SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') ATTRLIST) " +
						"AND E.ATID IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') " +
						"GROUP BY E.ATCID " +
						"HAVING COUNT(*) = " +
						"((SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = MAIN.ATCID) + 1)) " +
						"GROUP BY MAIN.ATCID";
				}

				int count = RunNonQuery(sql);
				// The indexes to refresh come from GetCommonIndexIds(oldIndexId), not from the
				// rows the insert touched.
				string[] commonIndexIds = GetCommonIndexIds(oldIndexId);
				foreach (string commonIndexId in commonIndexIds)
				{
					UpdateIndexAttrCodeAndCount(commonIndexId);
				}
				
				// Unlike CopyAttrToIndexes, this duplicate-code check uses one query for all
				// database types.
				string selectUnique = "SELECT COUNT(*) FROM (SELECT ATCCODE FROM VPATTRINDEX GROUP BY ATCCODE HAVING COUNT(*) > 1) COUNTTABLE";
				gIDbCommand.CommandText = selectUnique;
				int duplicateAttrCodes = (int)gIDbCommand.ExecuteScalar();

				if (duplicateAttrCodes > 0) 
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Publishing sql that changed dup count: " + sql, null);
				}

				return count;
			}
			catch (Exception e)
			{
				// log and propagate
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error copying attr to indexes of other attr", e);
				throw e;
			}
		}

		/// <summary>
		/// Reassigns oldIndexId's objects to newIndexId, then clears oldIndexId's object rows, and
		/// returns updated plus deleted rows. Example: old holds objects {1,2} and new holds {2}.
		/// Object 1 is moved (1), old's row for 2 is deleted (1), and the method returns 2.
		/// </summary>
		public int MoveObjectsToIndex(string oldIndexId, string newIndexId)
		{
			try
			{
				if (oldIndexId == null || oldIndexId.Trim().Length == 0)
					throw new ArgumentNullException("oldIndexId");

				if (newIndexId == null || newIndexId.Trim().Length == 0)
					throw new ArgumentNullException("newIndexId");

				if (!IsDbOpen())
					Open();

				string sql = null;

				// make indexids and remove objects that exist in both
				sql = "UPDATE VPATTRINDEXOBJECT SET ATCID = '" + EscapeSqlLiteral(newIndexId) + "' "  +
					"WHERE ATCID = '" + EscapeSqlLiteral(oldIndexId) + "' " + 
					"AND OBJID NOT IN (SELECT OBJID FROM VPATTRINDEXOBJECT WHERE ATCID = '" + EscapeSqlLiteral(newIndexId) + "')";

				int count = RunNonQuery(sql);

				// The delete must follow the update, because running it first would remove old
				// rows not yet moved. After the update, the only rows left here are objects that
				// newIndexId already held.
				sql = "DELETE FROM VPATTRINDEXOBJECT WHERE ATCID = '" + EscapeSqlLiteral(oldIndexId) + "'";
				count += RunNonQuery(sql);

				return count;
			}
			catch (Exception e)
			{
				// log and propagate
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error moving objects to index", e);
				throw e;
			}
		}

		/// <summary>
		/// Replaces oldAttrId with newAttrId across all indexes. An index that would become
		/// identical to an existing one after the swap is merged into it. Other indexes with
		/// oldAttrId have that element renamed, or deleted where newAttrId is already present. The
		/// merge steps are not added to the returned count.
		/// </summary>
		public int FindAndReplaceAttrInIndexes(string oldAttrId, string newAttrId) 
		{
			// Declared outside the try so the catch can log whichever statement was built last.
			string sql = "";
			
			try 
			{
				int updatedcount = 0;

				if (oldAttrId == null || oldAttrId.Trim().Length == 0)
					throw new ArgumentNullException("oldAttrId");

				if (newAttrId == null || newAttrId.Trim().Length == 0)
					throw new ArgumentNullException("newAttrId");

				if (newAttrId.Equals(oldAttrId))
					return 0;

				if (!IsDbOpen())
					Open();

				// Finds pairs of indexes with equal ATCATTRCOUNT in which OLD holds oldAttrId but
				// not newAttrId and NEW holds the reverse. The two must also share all but one
				// attribute, or both hold just one attribute. Example: OLD {A,B} and NEW {C,B}
				// with A replaced by C both count 2 and share only B (1 = 2 - 1), so OLD is merged
				// into NEW.
				if (gDbType == JalrolioDbType.Firebird) 
				{
					sql = "SELECT OLD.ATCID OLD_ATCID, NEW.ATCID NEW_ATCID, OLD.ATCATTRCOUNT " +
						"FROM VPATTRINDEX OLD, VPATTRINDEX NEW, VPATTRINDEXELEMENT OLDIE, VPATTRINDEXELEMENT NEWIE " +
						"WHERE OLD.ATCID = OLDIE.ATCID AND OLDIE.ATID = '" + EscapeSqlLiteral(oldAttrId) + "' " +
						"AND OLD.ATCID NOT IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(newAttrId) + "') " +
						"AND NEW.ATCID = NEWIE.ATCID AND NEWIE.ATID = '" + EscapeSqlLiteral(newAttrId) + "' " +
						"AND NEW.ATCID NOT IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(oldAttrId) + "') " +
						"AND OLD.ATCATTRCOUNT = NEW.ATCATTRCOUNT " +
						"AND (OLD.ATCID IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A, VPATTRINDEXELEMENT B WHERE A.ATCID = OLD.ATCID AND B.ATCID = NEW.ATCID AND A.ATID = B.ATID GROUP BY A.ATCID HAVING COUNT(*) = (OLD.ATCATTRCOUNT - 1)) " +
						"OR OLD.ATCID IN (SELECT B.ATCID FROM VPATTRINDEX B WHERE B.ATCID = OLD.ATCID AND B.ATCATTRCOUNT = 1) OR OLD.ATCID IN (SELECT C.ATCID FROM VPATTRINDEX C WHERE C.ATCID = NEW.ATCID AND C.ATCATTRCOUNT = 1)) ";
				}
				else 
				{
					// The default branch also requires NEW's ATCAGGCODE to equal CHECKSUM_AGG of
					// OLD's attributes with oldAttrId swapped for newAttrId.
					sql = "SELECT OLD.ATCID OLD_ATCID, NEW.ATCID NEW_ATCID, OLD.ATCATTRCOUNT " +
						"FROM VPATTRINDEX OLD, VPATTRINDEX NEW " +
						"WHERE OLD.ATCID IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "') " +
						"AND OLD.ATCID NOT IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(newAttrId) + "') " +
						"AND NEW.ATCID IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(newAttrId) + "') " +
						"AND NEW.ATCID NOT IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A WHERE A.ATID = '" + EscapeSqlLiteral(oldAttrId) + "') " +
						"AND OLD.ATCATTRCOUNT = NEW.ATCATTRCOUNT AND NEW.ATCAGGCODE IN (SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = OLD.ATCID AND ATID <> '" + EscapeSqlLiteral(oldAttrId) + "' UNION SELECT '" + EscapeSqlLiteral(newAttrId) + "') " +
						"ATTRLIST) AND OLD.ATCID IN (SELECT A.ATCID FROM VPATTRINDEXELEMENT A, VPATTRINDEXELEMENT B WHERE A.ATCID = OLD.ATCID AND B.ATCID = NEW.ATCID AND A.ATID = B.ATID GROUP BY A.ATCID HAVING COUNT(*) = (OLD.ATCATTRCOUNT - 1) " +
						"UNION SELECT B.ATCID FROM VPATTRINDEX B WHERE B.ATCID = OLD.ATCID AND B.ATCATTRCOUNT = 1 UNION SELECT C.ATCID FROM VPATTRINDEX C WHERE C.ATCID = NEW.ATCID AND C.ATCATTRCOUNT = 1) ";
				}
				
				gIDbCommand.CommandText = sql;
				gIDReader = gIDbCommand.ExecuteReader();

				// Keyed by new index id, with the old index id as the value. When several old
				// indexes pair with the same new one, only the first pair read is kept.
				Hashtable replacedNewIds = new Hashtable(10);
				while (gIDReader.Read()) 
				{
					string newId = gIDReader.GetString(1);
					if (!replacedNewIds.Contains(newId)) 
					{
						replacedNewIds.Add(newId, gIDReader.GetString(0));
					}
				}
				
				// The reader is closed and cleared before the merge loop, because that loop reuses
				// gIDbCommand and gIDReader.
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// move object from one index with attr to another
				IDictionaryEnumerator enumerator = replacedNewIds.GetEnumerator();
				while (enumerator.MoveNext()) 
				{

					string oldIndexId = (string)enumerator.Value;
					string newIndexId = (string)enumerator.Key;
					
					// For each pair, objects move first, then OLD's element rows and index row are
					// deleted. After that its folders' children are reparented, its folder rows
					// are removed, and finally NEW is refreshed.
					MoveObjectsToIndex(oldIndexId, newIndexId);

					sql = "DELETE FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlLiteral(oldIndexId) + "'";
					RunNonQuery(sql);
				
					sql = "DELETE FROM VPATTRINDEX WHERE ATCID = '" + EscapeSqlLiteral(oldIndexId) + "'";
					RunNonQuery(sql);
				
					// Old-index folders with FLDRTYPE below MDSpecial_Start that share a parent
					// with a new-index folder hand their child hierarchy rows to that folder.
					// Children the new index's folders already hold are excluded. Firebird reads
					// the old folder ids first and updates them one at a time, while the default
					// branch does the same work in a single UPDATE.
					if (gDbType == JalrolioDbType.Firebird)
					{
						sql = "SELECT O.FLDRID FROM VPFOLDERHIERARCHY OH, VPFOLDERHIERARCHY NH, VPFOLDER O, VPFOLDER N " +
							"WHERE O.ATCID = '" + EscapeSqlLiteral(oldIndexId) + "' AND O.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID " + 
							"AND O.FLDRID = OH.CHILDFLDRID AND O.FLDRTYPE < " + (int)MetaDataFolderType.MDSpecial_Start + " "+
							"AND OH.PARENTFLDRID = NH.PARENTFLDRID  " + 
							"AND NH.CHILDFLDRID = N.FLDRID AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "'";
								
						gIDbCommand.CommandText = sql;
						gIDReader = gIDbCommand.ExecuteReader();

						// The ids are read in full and the reader is closed before any UPDATE is
						// issued, so no statement runs while the reader is still open.
						ArrayList tempList = new ArrayList();
						while (gIDReader.Read())
						{
							tempList.Add(gIDReader.GetString(0));
						}
						gIDReader.Close();

						foreach (string value in tempList) {
							
							sql = "UPDATE VPFOLDERHIERARCHY SET PARENTFLDRID = " + 
								"(SELECT N.FLDRID FROM VPFOLDERHIERARCHY OH, VPFOLDERHIERARCHY NH, VPFOLDER O, VPFOLDER N " +
								"WHERE O.ATCID = '" + EscapeSqlLiteral(oldIndexId) + "' AND O.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID " + 
								"AND O.FLDRID = OH.CHILDFLDRID AND O.FLDRTYPE < " + (int)MetaDataFolderType.MDSpecial_Start + " "+
								"AND OH.PARENTFLDRID = NH.PARENTFLDRID  " + 
								"AND NH.CHILDFLDRID = N.FLDRID AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "') " +
								"WHERE PARENTFLDRID IN ('" + EscapeSqlLiteral(value) + "') "+
								"AND CHILDFLDRID NOT IN " +
								"(SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY H, VPFOLDER N WHERE H.PARENTFLDRID = N.FLDRID AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "')";
							RunNonQuery(sql);
						}

						tempList = null;
					}
					else 
					{
						sql = "UPDATE VPFOLDERHIERARCHY SET PARENTFLDRID = " + 
							"(SELECT N.FLDRID FROM VPFOLDERHIERARCHY OH, VPFOLDERHIERARCHY NH, VPFOLDER O, VPFOLDER N " +
							"WHERE O.ATCID = '" + EscapeSqlLiteral(oldIndexId) + "' AND O.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID " + 
							"AND O.FLDRID = OH.CHILDFLDRID AND O.FLDRTYPE < " + (int)MetaDataFolderType.MDSpecial_Start + " "+
							"AND OH.PARENTFLDRID = NH.PARENTFLDRID  " + 
							"AND NH.CHILDFLDRID = N.FLDRID " +
							"AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "') " +
							"WHERE PARENTFLDRID IN " +
							"(SELECT O.FLDRID FROM VPFOLDERHIERARCHY OH, VPFOLDERHIERARCHY NH, VPFOLDER O, VPFOLDER N " +
							"WHERE O.ATCID = '" + EscapeSqlLiteral(oldIndexId) + "' AND O.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID " + 
							"AND O.FLDRID = OH.CHILDFLDRID AND O.FLDRTYPE < " + (int)MetaDataFolderType.MDSpecial_Start + " "+
							"AND OH.PARENTFLDRID = NH.PARENTFLDRID  " + 
							"AND NH.CHILDFLDRID = N.FLDRID " +
							"AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "') " +
							"AND CHILDFLDRID NOT IN " +
							"(SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY H, VPFOLDER N WHERE H.PARENTFLDRID = N.FLDRID AND N.ATCID = '" + EscapeSqlLiteral(newIndexId) + "')";
						RunNonQuery(sql);
					}

					// Old folder rows are deleted only after their children have been reparented
					// above.
					sql = "DELETE FROM VPFOLDER WHERE ATCID = '" + EscapeSqlLiteral(oldIndexId) + "'";
					RunNonQuery(sql);
				
					UpdateIndexAttrCodeAndCount(newIndexId);

				}

				// make a list of indexids with only old attrid
				// for those indexes that do not have the new id
				// UPDATE the attributes
				// update the attribute code/grouping
				string[] indexIdsWithoutAttr = GetIndexIdsWithAttrIdWithoutAttrId(oldAttrId, newAttrId);
				// This runs after the merge loop, so indexes merged away above no longer hold
				// oldAttrId and are not renamed here. Each index is refreshed right after its own
				// update.
				foreach (string indexWithoutAttr in indexIdsWithoutAttr)
				{
					sql = "UPDATE VPATTRINDEXELEMENT SET ATID = '" + EscapeSqlLiteral(newAttrId) + "' WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "' AND ATCID = '" + EscapeSqlLiteral(indexWithoutAttr) + "'";
					updatedcount += RunNonQuery(sql);
				
					UpdateIndexAttrCodeAndCount(indexWithoutAttr);
				}
				
				// Indexes that still hold oldAttrId here are the ones the rename pass skipped, so
				// their old element is deleted rather than renamed.
				string[] indexIdsWithAttr = GetIndexIdsWithAttrId(oldAttrId);
			
				foreach (string indexWithAttr in indexIdsWithAttr)
				{
					sql = "DELETE FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "' AND ATCID = '" + EscapeSqlLiteral(indexWithAttr) + "'";
					updatedcount += RunNonQuery(sql);
				
					UpdateIndexAttrCodeAndCount(indexWithAttr);
				}
			
				updatedcount += RunNonQuery(sql);

				// remove attribute from VPATTRINDEXELEMENT, VPATTRINDEX and VPFOLDER
			
				sql = "DELETE FROM VPFOLDER WHERE ATCID IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "') ";
				// The VPFOLDER and VPATTRINDEX deletes find their targets through
				// VPATTRINDEXELEMENT rows for oldAttrId. They must therefore run before the
				// element delete that follows, or their subqueries would match nothing.
				updatedcount += RunNonQuery(sql);
				
				sql = "DELETE FROM VPATTRINDEX WHERE ATCID IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "')";
				updatedcount += RunNonQuery(sql);
				
				sql = "DELETE FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlLiteral(oldAttrId) + "' ";
				updatedcount += RunNonQuery(sql);


				return updatedcount;
			}
			catch (Exception e) 
			{
				// Closes a reader that is still open so the shared gIDReader is not left open for
				// the next call. A failure while closing is logged separately and does not replace
				// the original exception.
				try 
				{
					if (gIDReader != null && !gIDReader.IsClosed) 
					{
						gIDReader.Close();
						gIDReader.Dispose();
						gIDReader = null;
					}
				} 
				catch (Exception exception) 
				{
					// log and propagate
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
						"Error closing reader when finding and replacing attr in indexes", exception);
				}

				// The message includes the last SQL text built, which is either the statement that
				// failed or the one built just before it.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error finding and replacing attr in indexes: " + sql, e);
				throw e;
			}
		}

		/// <summary>
		/// Moves oldFolderId's child hierarchy rows under newFolderId and returns how many were
		/// moved. Unlike the other methods, it neither checks its ids nor opens the database first.
		/// </summary>
		public int MoveSubFolders(string oldFolderId, string newFolderId)
		{
			try
			{
				// Children already under newFolderId are removed from oldFolderId first, so
				// reparenting cannot create a second identical parent-child row. Example: old has
				// children {1,2} and new has {2}. Row old→2 is deleted, only 1 is moved, and the
				// method returns 1.
				string sql = "DELETE FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = '" + EscapeSqlLiteral(oldFolderId) + 
					"' AND CHILDFLDRID IN (SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = '" + EscapeSqlLiteral(newFolderId) + "')";
				RunNonQuery(sql);

				// Read after the delete, so the list holds only the children still to move. Each
				// child is saved separately through UpdateObject.
				ArrayList subFolders = GetSubFolderHierarchyItems(oldFolderId);

				foreach (MetaDataFolderHierarchy subfolder in subFolders) 
				{
					subfolder.ParentId = newFolderId;
					this.UpdateObject(subfolder);
				}

				return subFolders.Count;
			}
			catch (Exception e)
			{
				// log and propagate
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error moving sub folders", e);
				throw e;
			}
		}

	}
}
