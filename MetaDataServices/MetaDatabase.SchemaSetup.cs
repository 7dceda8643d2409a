/*
 * Creates, drops and checks the database schema: a Firebird stored procedure, guarded per-table
 * index and primary-key DDL, table truncation, SQL Server memory settings and a version check that
 * runs upgrade steps. GetDatabaseVersion creates the version table on first run, and
 * CheckDatabaseVersion compares its value and upgrades. The query helpers share the instance's
 * gIDbCommand and gIDReader, so each one sets CommandText, reads, then closes and nulls the reader
 * before returning, also on error. Every public method logs failures through ExceptionHandler and
 * rethrows them. CheckData doubles quotes so values can be spliced into quoted SQL literals.
 */
namespace MetaDataServices {
	using System;
	using System.Data;
	using MetaDataExceptionManagement;

	public partial class MetaDatabase {
		/// <summary>
		/// Only Firebird has a case, so on any other database type this method runs nothing. The
		/// procedure finds attributes of type ATTRTYPE that are not in index INDEXID and whose
		/// elements share an index with every attribute of INDEXID. Each row carries, in ATCID, the
		/// index that has exactly ATTRCOUNT+1 attributes (or '' if none). MINATTRCOUNT and
		/// MAXATTRCOUNT give how many attributes beyond ATTRCOUNT+1 the matching indexes hold. Both
		/// E and SUB elements must have relevance within MINRELEVANCE..MAXRELEVANCE.
		/// </summary>
		public void CreateStoredProcedures() {
			try {
				switch (gDbType) {
					case JalrolioDbType.Firebird: {
						// SUB/SUBE join keeps only elements of E's index whose attribute also
						// belongs to INDEXID, and HAVING COUNT(DISTINCT SUB.ATID) = ATTRCOUNT
						// keeps indexes holding ATTRCOUNT such attributes. The loop merges rows by
						// ATNAME alone. It keeps the first row's ATID, ATTYPE and ATCID and widens
						// min and max. Example with ATTRCOUNT 2: rows for "Red" from indexes of 3
						// and 5 attributes give TMIN 0 and 2, emitted as one row with MINATTRCOUNT
						// 0 and MAXATTRCOUNT 2. The trailing suspend emits the last name, and
						// nothing is emitted when no row matched.
						string sql = "CREATE PROCEDURE GETSUBATTRSBYTYPE(\r\n" +
							"ATTRTYPE VARCHAR(50), \r\n" +
							"INDEXID VARCHAR(50), \r\n" +
							"ATTRCOUNT INTEGER, \r\n" +
							"MINRELEVANCE INTEGER, \r\n" +
							"MAXRELEVANCE INTEGER ) \r\n" +
							"RETURNS ( \r\n" +
								"ATNAME VARCHAR(255), \r\n" +
								"ATID VARCHAR(50), \r\n" +
								"ATTYPE VARCHAR(20), \r\n" +
								"ATCID VARCHAR(50), \r\n" +
								"MINATTRCOUNT INTEGER, \r\n" +
								"MAXATTRCOUNT INTEGER) \r\n" +
							"AS \r\n" +
							"DECLARE VARIABLE TATNAME VARCHAR(255); \r\n" +
							"DECLARE VARIABLE TATID VARCHAR(50); \r\n" +
							"DECLARE VARIABLE TATTYPE VARCHAR(20); \r\n" +
							"DECLARE VARIABLE TATCID VARCHAR(50); \r\n" +
							"DECLARE VARIABLE TMIN INTEGER; \r\n" +
							"DECLARE VARIABLE TMAX INTEGER; \r\n" +
							"DECLARE VARIABLE OLDNAME VARCHAR(255); \r\n" +
							"begin \r\n" +
							"atname = ''; \r\n" +
							"oldname = ''; \r\n" +
							"minattrcount = 1000; \r\n" +
							"maxattrcount = -1; \r\n" +
							"FOR SELECT A.ATNAME, A.ATID, A.ATTYPE, \r\n" +
							"      MAX(CASE I.ATCATTRCOUNT WHEN (:attrcount + 1) THEN E.ATCID ELSE '' END) ATCID, \r\n" +
							"       (Min(I.ATCATTRCOUNT) - (:attrcount + 1)) MINATTRCOUNT, \r\n" +
							"       (MAX(I.ATCATTRCOUNT) - (:attrcount + 1)) MAVPATTRCOUNT \r\n" +
							"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I, VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT SUBE \r\n" +
							"WHERE E.ATID = A.ATID \r\n" +
							"AND E.ATREL >= :minrelevance \r\n" +
							"AND E.ATREL <= :maxrelevance \r\n" +
							"AND I.ATCID = E.ATCID \r\n" +
							"AND A.ATTYPE = :attrtype \r\n" +
							"AND E.ATCID = SUB.ATCID \r\n" +
							"AND SUB.ATID = SUBE.ATID \r\n" +
							"AND SUB.ATREL >= :minrelevance \r\n" +
							"AND SUB.ATREL <= :maxrelevance \r\n" +
							"AND SUBE.ATCID = :indexid \r\n" +
							"AND A.ATID NOT IN \r\n" +
							"    (SELECT ATID \r\n" +
							"    FROM VPATTRINDEXELEMENT \r\n" +
							"    WHERE ATCID = :indexid) \r\n" +
							"GROUP BY A.ATNAME, A.ATID, A.ATTYPe, SUB.ATCID \r\n" +
							"HAVING COUNT(DISTINCT SUB.ATID) = :attrcount \r\n" +
							"ORDER BY A.ATNAME \r\n" +
							"INTO :tatname,  :Tatid,  :TATTYPE, :Tatcid, :TMIN, :TMAX \r\n" +
							"     DO BEGIN \r\n" +
							"        if (oldname='') then begin \r\n" +
							"             oldname = tatname; \r\n" +
							"             atname = tatname; \r\n" +
							"             attype = tattype; \r\n" +
							"             atid = tatid; \r\n" +
							"             atcid = tatcid; \r\n" +
							"             minattrcount = tmin; " +
							"             maxattrcount = tmax; \r\n" +
							"        end \r\n" +
							"        else if (oldname<>tatname) then begin \r\n" +
							"             suspend; \r\n" +
							"             oldname = tatname; \r\n" +
							"             atname = tatname; \r\n" +
							"             attype = tattype; \r\n" +
							"             atid = tatid; \r\n" +
							"             atcid = tatcid; \r\n" +
							"            minattrcount = tmin; \r\n" +
							"            maxattrcount = tmax; \r\n" +
							"       end \r\n" +
							"       else begin \r\n" +
							"            if (tmin<minattrcount) then begin \r\n" +
							"               minattrcount = tmin; \r\n" +
							"            end \r\n" +
							"            if (tmax>maxattrcount) then begin \r\n" +
							"               maxattrcount = tmax; \r\n" +
							"            end \r\n" +
							"         end \r\n" +
							"   END \r\n" +
							" if (atname <> '') then \r\n" +
							" suspend; \r\n" +
							"end ";
						// When CREATE fails, for example because the procedure already exists, the
						// same text is retried as ALTER PROCEDURE so the body is replaced. A
						// failure of the ALTER too reaches the outer catch.
						try {
							RunNonQuery(sql);
						}
						catch {
							sql = sql.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
							RunNonQuery(sql);
						}
						break;
					}
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error creating new stored procedures in database", e);
				throw e;
			}
		}
		/// <summary>
		/// Each index or key is created only when IndexExists reports it missing, so the method can
		/// be rerun to add only what is absent. An unknown table name matches no case and does
		/// nothing. gdbNoCheck, gdbNonClustered and gdbClustered are instance fragments spliced
		/// into the DDL text as they stand.
		/// </summary>
		public void CreateIndexes(string tableName) {
			try {
				switch (tableName) {
					case "VPATTR":
						if(!this.IndexExists("PK_VPATTR")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTR " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPATTR PRIMARY KEY " + this.gdbNonClustered + " (atid)");
						}
						if(!this.IndexExists("XIEAttr1")) {
							// Firebird gets a narrower index here, and several later cases skip an
							// index entirely on Firebird or create it only there.
							if(this.gDbType == JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr1 ON VPATTR(atname) ");
							}
							else {
								this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr1 ON VPATTR(atname, atid) ");
							}
						}
						if(!this.IndexExists("XIEAttr2")) {
							if(this.gDbType == JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr2 ON VPATTR(attype, atid) ");
							}
							else {
								this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr2 ON VPATTR(attype, atname, atid) ");
							}
						}
						if(!this.IndexExists("XIEAttr3")) {
							if(this.gDbType != JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr3 ON VPATTR(attype, atid, atname) ");
							}
						}
						if(!this.IndexExists("XIEAttr4")) {
							this.RunNonQueryWithoutTimeout("CREATE  INDEX XIEAttr4 ON VPATTR(attype) ");
						}
						break;
					case "VPATTRINDEX":
						if(!this.IndexExists("XIE_ATTRINDEX_C")) {
							// This is the only CREATE INDEX that splices gdbClustered. It runs
							// before the primary key below, which splices gdbNonClustered.
							this.RunNonQueryWithoutTimeout("CREATE " + this.gdbClustered + " INDEX XIE_ATTRINDEX_C on VPATTRINDEX(atcid, atccode) ");
						}
						if(!this.IndexExists("PK_VPATTRINDEX")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEX " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPATTRINDEX PRIMARY KEY  " + this.gdbNonClustered + " \t(atcid)   ");
						}
						if(!this.IndexExists("XIEAttrIndex1")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEAttrIndex1 ON VPATTRINDEX(atccode) ");
						}
						if(!this.IndexExists("XIEAttrIndex2")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEAttrIndex2 ON VPATTRINDEX(atcaggcode) ");
						}
						break;
					case "VPATTRINDEXELEMENT":
						if(!this.IndexExists("PK_VPATTRINDEXELEMENT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEXELEMENT " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPATTRINDEXELEMENT PRIMARY KEY  " + this.gdbNonClustered + " \t(atid,atcid\t)   ");
						}
						if(!this.IndexExists("XIEAttrIndexElement3")) {
							// UNIQUE over the same two columns as the primary key in reverse
							// order, so a duplicate (atcid, atid) pair is rejected by either.
							this.RunNonQueryWithoutTimeout("CREATE UNIQUE INDEX XIEAttrIndexElement3 ON VPATTRINDEXELEMENT (atcid,atid)   ");
						}
						if(!this.IndexExists("XIEAttrIndexElement1")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEAttrIndexElement1 ON VPATTRINDEXELEMENT(atid, atcid, atrel) ");
						}
						if(!this.IndexExists("XIEAttrIndexElement2")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEAttrIndexElement2 ON VPATTRINDEXELEMENT(atcid, atrel) ");
						}
						break;
					case "VPATTRINDEXOBJECT":
						if(!this.IndexExists("PK_VPATTRINDEXOBJECT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEXOBJECT " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPATTRINDEXOBJECT PRIMARY KEY  " + this.gdbNonClustered + " (atcid,\tobjid)   ");
						}
						if(!this.IndexExists("XIEAttrIndeVPOBJECT1")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEAttrIndeVPOBJECT1 ON VPATTRINDEXOBJECT(objid, atcid) ");
						}
						break;
					case "VPFOLDER":
						if(!this.IndexExists("PK_VPFOLDER")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDER " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPFOLDER PRIMARY KEY  " + this.gdbNonClustered + "(fldrid)   ");
						}
						if(!this.IndexExists("XIEFolder1")) {
							if(this.gDbType != JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE INDEX XIEFolder1 ON VPFOLDER(fldrname, fldrid) ");
							}
						}
						if(!this.IndexExists("XIEFolder2")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEFolder2 ON VPFOLDER(atcid, fldrid) ");
						}
						break;
					case "VPFOLDERATTRINDEX":
						if(!this.IndexExists("PK_VPFOLDERATTRINDEX")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDERATTRINDEX " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPFOLDERATTRINDEX PRIMARY KEY  " + this.gdbClustered + " \t(fldrid,atcid\t)");
						}
						if(!this.IndexExists("XIEFolderAttrIndex1")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEFolderAttrIndex1 ON VPFOLDERATTRINDEX(atcid, fldrid) ");
						}
						break;
					case "VPFOLDERHIERARCHY":
						if(!this.IndexExists("PK_VPFOLDERHIERARCHY")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDERHIERARCHY " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPFOLDERHIERARCHY PRIMARY KEY  " + this.gdbNonClustered + " (hid)   ");
						}
						if(!this.IndexExists("XIEFolderHierarchy1")) {
							this.RunNonQueryWithoutTimeout("CREATE INDEX XIEFolderHierarchy1 ON VPFOLDERHIERARCHY(parentfldrid, childfldrid) ");
						}
						break;
					case "VPOBJECT":
						if(!this.IndexExists("PK_VPOBJECT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPOBJECT " + this.gdbNoCheck + " ADD CONSTRAINT PK_VPOBJECT PRIMARY KEY  " + this.gdbNonClustered + " (objid)   ");
						}
						if(!this.IndexExists("XIEObject1")) {
							if( this.gDbType != JalrolioDbType.Firebird ) {
								this.RunNonQueryWithoutTimeout("CREATE INDEX XIEObject1 ON VPOBJECT(objname, objid) ");
							}
						}
						if(!this.IndexExists("XIEObject2")) {
							if(this.gDbType != JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE INDEX XIEObject2 ON VPOBJECT(objpath, objid)");
							}
						}
						if(!this.IndexExists("XIEObject3")) {
							if(this.gDbType == JalrolioDbType.Firebird) {
								this.RunNonQueryWithoutTimeout("CREATE INDEX XIEObject3 ON VPOBJECT(objmodified)");
							}
						}
						break;
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error creating indexes for table " + tableName, e);
				throw e;
			}
		}
		public void CreateStartingData() {
		}
		/// <summary>
		/// Truncates the eight tables in a fixed order. A failure stops the remaining truncations
		/// and is rethrown after logging.
		/// </summary>
		public void ClearTables() {
			try {
				this.TruncateObject("VPATTR");
				this.TruncateObject("VPATTRINDEX");
				this.TruncateObject("VPATTRINDEXELEMENT");
				this.TruncateObject("VPATTRINDEXOBJECT");
				this.TruncateObject("VPFOLDER");
				this.TruncateObject("VPFOLDERHIERARCHY");
				this.TruncateObject("VPOBJECT");
				this.TruncateObject("VPFOLDERATTRINDEX");
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error clearing all tables", e);
				throw e;
			}
		}
		/// <summary>
		/// Calls DropIndexes for the same eight table names that CreateIndexes handles. The first
		/// failure stops the rest.
		/// </summary>
		public void DropAllIndexes() {
			try {
				this.DropIndexes("VPATTR");
				this.DropIndexes("VPATTRINDEX");
				this.DropIndexes("VPATTRINDEXELEMENT");
				this.DropIndexes("VPATTRINDEXOBJECT");
				this.DropIndexes("VPFOLDER");
				this.DropIndexes("VPFOLDERATTRINDEX");
				this.DropIndexes("VPFOLDERHIERARCHY");
				this.DropIndexes("VPOBJECT");
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error droppping all indexes", e);
				throw e;
			}
		}
		/// <summary>
		/// Drops secondary indexes before the table's primary-key constraint, and each drop is
		/// guarded by IndexExists so missing objects are skipped. Index names not listed in a case
		/// are left in place.
		/// </summary>
		public void DropIndexes(string tableName) {
			try {
				string sTableName = "";
				// On MSDE the index name is qualified with its table, giving for example "DROP
				// INDEX VPATTR.XIEAttr4", as SQL Server's table.index form expects; other types
				// drop by bare name.
				if(this.gDbType == JalrolioDbType.MSDE) {
					sTableName = tableName + ".";
				}

				switch (tableName) {
					case "VPATTR":
						if(this.IndexExists("XIEAttr4")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttr4");
						}
						if(this.IndexExists("XIEAttr3")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttr3");
						}
						if(this.IndexExists("XIEAttr2")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttr2");
						}
						if(this.IndexExists("XIEAttr1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttr1");
						}
						if(this.IndexExists("PK_VPATTR")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTR DROP CONSTRAINT PK_VPATTR");
						}
						break;
					case "VPATTRINDEX":
						if(this.IndexExists("XIEAttrIndex1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndex1");
						}
						if(this.IndexExists("XIEAttrIndex2")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndex2");
						}
						if(this.IndexExists("PK_VPATTRINDEX")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEX DROP CONSTRAINT PK_VPATTRINDEX");
						}
						break;
					case "VPATTRINDEXELEMENT":
						if(this.IndexExists("XIEAttrIndexElement2")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndexElement2");
						}
						if(this.IndexExists("XIEAttrIndexElement1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndexElement1");
						}
						if(this.IndexExists("XIEAttrIndexElement3")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndexElement3");
						}
						if(this.IndexExists("PK_VPATTRINDEXELEMENT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEXELEMENT DROP CONSTRAINT PK_VPATTRINDEXELEMENT");
						}
						break;
					case "VPATTRINDEXOBJECT":
						if(this.IndexExists("XIEAttrIndeVPOBJECT1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEAttrIndeVPOBJECT1");
						}
						if(this.IndexExists("PK_VPATTRINDEXOBJECT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPATTRINDEXOBJECT DROP CONSTRAINT PK_VPATTRINDEXOBJECT");
						}
						break;
					case "VPFOLDER":
						if(this.IndexExists("XIEFolder1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEFolder1");
						}
						if(this.IndexExists("XIEFolder2")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEFolder2");
						}
						if(this.IndexExists("PK_VPFOLDER")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDER DROP CONSTRAINT PK_VPFOLDER");
						}
						break;
					case "VPFOLDERATTRINDEX":
						if(this.IndexExists("XIEFolderAttrIndex1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEFolderAttrIndex1");
						}
						if(this.IndexExists("PK_VPFOLDERATTRINDEX")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDERATTRINDEX DROP CONSTRAINT PK_VPFOLDERATTRINDEX");
						}
						break;
					case "VPFOLDERHIERARCHY":
						if(this.IndexExists("XIEFolderHierarchy1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEFolderHierarchy1");
						}
						if(this.IndexExists("PK_VPFOLDERHIERARCHY")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPFOLDERHIERARCHY DROP CONSTRAINT PK_VPFOLDERHIERARCHY");
						}
						break;
					case "VPOBJECT":
						if(this.IndexExists("XIEObject1")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEObject1");
						}
						if(this.IndexExists("XIEObject2")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEObject2");
						}
						if(this.IndexExists("XIEObject3")) {
							this.RunNonQueryWithoutTimeout("DROP INDEX " + sTableName + "XIEObject3");
						}
						if(this.IndexExists("PK_VPOBJECT")) {
							this.RunNonQueryWithoutTimeout("ALTER TABLE VPOBJECT DROP CONSTRAINT PK_VPOBJECT");
						}
						break;
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error dropping indexes for table " + tableName, e);
				throw e;
			}
		}
		/// <summary>
		/// Convert.ToInt16 turns null into 0, which takes the else branch. Non-numeric text throws
		/// FormatException, and values above 32767 throw OverflowException, both logged and
		/// rethrown. The original string, not iMemory, is spliced into the SQL.
		/// </summary>
		public void SetServerMemory(string servermemory) {
			try {
				int iMemory = Convert.ToInt16(servermemory);
				// A positive value pins both min and max server memory to the same size, e.g.
				// "512" sets both to 512 MB, and turns on set working set size. Zero or a negative
				// value only turns that option off.
				if(iMemory > 0) {
					// Advanced options must be shown and reconfigured before sp_configure accepts
					// the memory and working-set options that follow.
					RunNonQuery("sp_configure 'show advanced options', 1");
					RunNonQuery("RECONFIGURE");
					RunNonQuery("exec sp_configure N'min server memory (MB)'," + servermemory);
					RunNonQuery("exec sp_configure N'max server memory (MB)'," + servermemory);
					RunNonQuery("exec sp_configure N'set working set size', 1");
					RunNonQuery("reconfigure with override");
				}
				else {
					RunNonQuery("sp_configure 'show advanced options', 1");
					RunNonQuery("RECONFIGURE");
					RunNonQuery("exec sp_configure N'set working set size', 0");
					RunNonQuery("reconfigure with override");
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error setting memory options", e);
				throw e;
			}
		}
		/// <summary>
		/// The stored version is compared with CURRENTVERSION by string CompareTo, so versions
		/// order as text. Only "1.00.0000" has an upgrade step. Any older version, once its case
		/// has run, has its VPVERSION row stamped with CURRENTVERSION. An equal or newer version
		/// leaves the database unchanged.
		/// </summary>
		public void CheckDatabaseVersion() {
			try {
				string dbVersion = GetDatabaseVersion();
				if(dbVersion.CompareTo(CURRENTVERSION) < 0) {
					switch(dbVersion) { //Add all database version checks here
						case "1.00.0000":
							UpgradeTo_1_00_0001();
							break;
					}
					RunNonQuery("UPDATE VPVERSION SET DBVERSION = '" + CURRENTVERSION + "', LASTMODIFIED = " + this.gdbDtCurrentdate);
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error checking database version", e);
				throw e;
			}
		}
		/// <summary>
		/// Looks up VPVERSION in SYSOBJECTS first. When it is absent, Firebird builds every table
		/// through CreateTables and is stamped 1.00.0001, while other types create only VPVERSION
		/// and are stamped 1.00.0000, so CheckDatabaseVersion will then run the upgrade for them.
		/// Returns null when the table has no row.
		/// </summary>
		public string GetDatabaseVersion() {
			try {
				string sql = null;
				sql = "SELECT COUNT(*) FROM SYSOBJECTS WHERE NAME = 'VPVERSION'";
				this.gIDbCommand.CommandText = sql;
				// The cast needs ExecuteScalar to return a boxed Int32; any other type throws
				// InvalidCastException here.
				int tableCount = (int)this.gIDbCommand.ExecuteScalar();
				if(tableCount == 0) {
					switch(this.gDbType) {
						case JalrolioDbType.Firebird:
							CreateTables();
							RunNonQuery("UPDATE VPVERSION SET DBVERSION = '1.00.0001', LASTMODIFIED = " + this.gdbDtCurrentdate);
						break;
						default:
							this.CreateTable("VPVERSION");
							RunNonQuery("UPDATE VPVERSION SET DBVERSION = '1.00.0000', LASTMODIFIED = GETDATE()");
						break;
					}
				}
				
				sql = "SELECT DBVERSION FROM VPVERSION";
				string dbVersion = null;
				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				if(this.gIDReader.Read()) {
					dbVersion = this.gIDReader.GetString(0);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return dbVersion;
			}
			catch(Exception e) {
				// Closes a reader left open by a failure, so the shared gIDReader is null for the
				// next query.
				if(this.gIDReader != null) {
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting database version", e);
				throw e;
			}
		}
		/// <summary>
		/// Renames special "Favorites" folders and the "Jalrolio Favorites" attribute to their
		/// Workspace names, adds two VPOBJECT columns and creates three tables. Firebird compares
		/// through UPPER so any letter case matches, while the other branch matches only the exact
		/// text.
		/// </summary>
		public void UpgradeTo_1_00_0001() {
			try {
				string sql = null;
				switch (this.gDbType) {
					case JalrolioDbType.Firebird:
						// Only folders whose FLDRTYPE is greater than the integer value of
						// MDSpecial_Start are renamed.
						sql = "UPDATE VPFOLDER SET FLDRNAME = 'Workspace' WHERE UPPER(FLDRNAME) = UPPER('Favorites') AND FLDRTYPE > " + ((int)MetaDataFolderType.MDSpecial_Start).ToString();
						this.RunNonQueryWithoutTimeout(sql);
						sql = "UPDATE VPATTR SET ATNAME = 'Jalrolio Workspace' WHERE UPPER(ATNAME) = UPPER('Jalrolio Favorites')";
						this.RunNonQueryWithoutTimeout(sql);
						break;
					default:
						sql = "UPDATE VPFOLDER SET FLDRNAME = 'Workspace' WHERE FLDRNAME = 'Favorites' AND FLDRTYPE > " + ((int)MetaDataFolderType.MDSpecial_Start).ToString();
						this.RunNonQueryWithoutTimeout(sql);
						sql = "UPDATE VPATTR SET ATNAME = 'Jalrolio Workspace' WHERE ATNAME = 'Jalrolio Favorites'";
						this.RunNonQueryWithoutTimeout(sql);
						break;
				}

				// Failures of each ALTER are swallowed, for example when the column already
				// exists, so a rerun of the upgrade does not stop here. Widths come from the class
				// constants VPOBJECT_OBJFLAG and VPOBJECT_OBJAUX.
				sql = "ALTER TABLE VPOBJECT ADD objflag VARCHAR(" + MetaDatabase.VPOBJECT_OBJFLAG + ")";
				try {
					this.RunNonQueryWithoutTimeout(sql);
				}
				catch {}
				sql = "ALTER TABLE VPOBJECT ADD objaux VARCHAR(" + MetaDatabase.VPOBJECT_OBJAUX + ")";
				try {
					this.RunNonQueryWithoutTimeout(sql);
				}
				catch {}

				// One try wraps all three creations, so if VPPREF fails the later two are not
				// attempted, and the failure is swallowed.
				try {
					CreateTable("VPPREF");
					CreateTable("VPPREFLIST");
					CreateTable("VPRULES");
				}
				catch {}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error upgrading to 1.00.0001", e);
				throw e;
			}
		}
		/// <summary>
		/// Doubles every single quote so the value fits inside a quoted SQL literal, e.g. "O'Brien"
		/// becomes "O''Brien". Null returns an empty string.
		/// </summary>
		public string CheckData(string aData) {
			try {
				if(aData == null) {
					return "";
				}
				return aData.Replace("'", "''");
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error checking data for errors." , e);
				throw e;
			}
		}
		/// <summary>
		/// Replaces each single quote with '?', e.g. "O'Brien" becomes "O?Brien". Unlike CheckData,
		/// null input throws NullReferenceException, which is logged and rethrown.
		/// </summary>
		public string CheckQueryData(string aData) {
			try {
				string results = aData.Replace("'", "?");
				return results;
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error checking data for errors." , e);
				throw e;
			}
		}
		/// <summary>
		/// Returns the input unchanged when it parses under the current culture and its year lies
		/// between 1801 and 2999 inclusive, otherwise an empty string. Unparsable text returns ""
		/// rather than throwing. Null parses to DateTime.MinValue, year 1, so it also returns "".
		/// </summary>
		public string CheckDate(string datestring) {
			try {
				DateTime dtFile = new DateTime();
				try {
					dtFile = Convert.ToDateTime(datestring);
				}
				catch {
					return "";
				}
				if(dtFile.Year > 1800 && dtFile.Year < 3000) {
					return datestring;
				}
				else {
					return "";
				}
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error converting a file modified Date.", e);
				throw e;
			}
		}
		/// <summary>
		/// Counts the element rows of one index, opening the connection first if needed. The id
		/// passes through CheckData before it is quoted into the SQL.
		/// </summary>
		public int GetAttrCount(string indexId) {
			try {
				if(!this.IsDbOpen()) {
					this.Open();
				}
				this.gIDbCommand.CommandText = "SELECT COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID = '" + this.CheckData(indexId) + "'";
				int attrCount = (int)this.gIDbCommand.ExecuteScalar();
				return attrCount;
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error getting attr count", e);
				throw e;
			}
		}
		/// <summary>
		/// For each index linked to the folder, counts its elements and returns the smallest count.
		/// E.g. counts 4, 2 and 3 give 2. A folder with no linked index returns 0.
		/// </summary>
		public int GetMinAttrCountByFolderId(string folderId) {
			try {
				if(!this.IsDbOpen()) {
					this.Open();
				}
				this.gIDbCommand.CommandText = "SELECT ATCID, COUNT(*) FROM VPATTRINDEXELEMENT WHERE ATCID IN (SELECT ATCID FROM VPFOLDERATTRINDEX WHERE FLDRID = '" + this.CheckData(folderId) + "') GROUP BY ATCID";
				int attrCount = 0;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				while(this.gIDReader.Read()) {
					int iCount = this.gIDReader.GetInt32(1);
					// COUNT(*) per group is at least 1, so attrCount is 0 only before the first
					// row is read.
					if(attrCount == 0) {
						attrCount = iCount;
					}
					else if(iCount < attrCount) {
						attrCount = iCount;
					}
				}

				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return attrCount;
			}
			catch(Exception e) {
				// IsClosed is checked so a reader that was already closed before the failure is
				// not closed again.
				if((this.gIDReader != null) && !this.gIDReader.IsClosed) {
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting attr count", e);
				throw e;
			}
		}
		/// <summary>
		/// Counts hierarchy rows whose parent is the given folder, which are its direct children
		/// only.
		/// </summary>
		public int GetSubFolderCount(string fldrId) {
			try {
				if(!this.IsDbOpen()) {
					this.Open();
				}
				this.gIDbCommand.CommandText = "SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = '" + this.CheckData(fldrId) + "'";
				int attrCount = (int)this.gIDbCommand.ExecuteScalar();
				return attrCount;
			}
			catch(Exception e) {
				ExceptionHandler.HandleMethodException("Error getting attr count", e);
				throw e;
			}
		}
		/// <summary>
		/// Blank or null ids throw ArgumentNullException, which the catch logs and rethrows like
		/// any other failure. If several rows match, the last one read is returned. No match
		/// returns null.
		/// </summary>
		public MetaDataAttr GetAttrById(string attrId) {
			try {
				if((attrId == null) || (attrId.Trim().Length == 0)) {
					throw new ArgumentNullException("attrId", "Error getting attr by id");
				}
				if(!this.IsDbOpen()) {
					this.Open();
				}
				string sql = null;
				sql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE ATID = '" + this.CheckData(attrId) + "'";
				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
				MetaDataAttr metaDataAttr = null;
				while(this.gIDReader.Read()) {
					string aName = this.gIDReader.GetString(0);
					string aID = this.gIDReader.GetString(1);
					string aType = this.gIDReader.GetString(2);
					metaDataAttr = new MetaDataAttr(aID, aName, aType);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;
				return metaDataAttr;
			}
			catch(Exception e) {
				if((this.gIDReader != null) && !this.gIDReader.IsClosed) {
					this.gIDReader.Close();
					this.gIDReader.Dispose();
					this.gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting attrs by index id", e);
				throw e;
			}
		}
	}
}
