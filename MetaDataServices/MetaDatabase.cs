using System;
using System.Threading;
using System.Data;
using System.Windows.Forms;
using System.Reflection;
using System.Security.Cryptography;

namespace MetaDataServices
{
	/// <summary>
	/// MetaDatabase encapsulates all operations needed to access a metadata database.
	/// </summary>
	public partial class MetaDatabase
	{
		//Private variables
		private string gsDbName = null;
		private string gsServerName = null;
		private string gsUserName = null;
		private string gsPass = null;
		private string gsDataProcessingType = null;  
		private System.Data.DataSet goDataSet;
		private Assembly goAssembly;
		private string gsDbType="";
		private string gdbDtDatatype="DATETIME";
		private string gdbDtCurrentdate="GETDATE()";
		private string gdbNoCheck=" WITH NOCHECK ";
		private string gdbClustered=" CLUSTERED ";
		private string gdbNonClustered=" NONCLUSTERED ";
		private string gdbNull="NULL";
		private string gdbFromTableSQL="";
		private string gdbChecksum=" CHECKSUM_AGG(CHECKSUM(ATID)) ";

		private JalrolioDbType gDbType;
		private IDbConnection gIDbConn;
		private IDbDataAdapter gIDAdapt;
		private IDbCommand gIDbCommand;
		private IDataReader gIDReader;
		private HashAlgorithm hasher;
		private string gsConnection = null;

        private int queryTimeout = 30;
		private bool useHashAlgorithm = true;
		private int statusCount=1000;

		//Call back method management

		public event DatabaseInsertStatusEventHandler DatabaseInsertStatusEvent;



		//Properties
		public string DatabaseVersion
		{
			get
			{
				return CURRENTVERSION;
			}

		}


		public int QueryTimeout
		{
			get
			{
				return queryTimeout;
			}
			
			set
			{
				queryTimeout = value;
			}
		}
		public string Server
		{
			get
			{
				return this.gsServerName;
			}
		}

		public string Database
		{
			get
			{
				return this.gsDbName;
			}
		}

		public string DbType
		{
			get
			{
				return this.gsDbType;
			}
			set
			{
				this.gsDbType = value;
			}
		}

		public MetaDatabase(string connectionString)
		{
			try
			{
				this.gsConnection = connectionString;
				goDataSet = new System.Data.DataSet("MetaDatabase");
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error assigning connection string to new MetaDatabase", e);
				throw e;
			}
		}

		/// <summary>
		/// An empty dbtype falls through to the non-Firebird branch, so this overload always
		/// selects MSDE.
		/// </summary>
		public MetaDatabase(string server, string database) : this(server, database, "")
		{

		}

		public MetaDatabase(string server, string database, string dbtype)
		{
			try
			{

				if(dbtype=="Firebird")
				{
					this.gDbType = JalrolioDbType.Firebird;
					this.gsDbType=this.gDbType.ToString();
					this.gsServerName = server;
					this.gsDbName = database;
					goDataSet = new System.Data.DataSet("MetaDatabase");
				}
				else
				{
					this.gsDbType=this.gDbType.ToString();
					this.gDbType = JalrolioDbType.MSDE;
					//This forces us to connect to the local instance of MSDE
 			        if(server != null && server.Equals("JALROLIO"))
					{
						//get the machine name and add the instance name tag to it
						server = System.Environment.MachineName + "\\JALROLIO"; 
                    
					}
					// For the name "JALROLIO" the stored server becomes "<machine name>\JALROLIO",
					// a named instance on the local machine.
					this.gsServerName = server;
					this.gsDbName = database;
					goDataSet = new System.Data.DataSet("MetaDatabase");

				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error assigning server and database to new MetaDatabase", e);
				throw e;
			}

		}

		/// <summary>
		/// This chains to the two-argument constructor, so the database type is always MSDE here.
		/// The user and password are stored, but the connection strings built in this class use
		/// integrated security.
		/// </summary>
		public MetaDatabase(string server, string database, string user, string password) : this(server, database)
		{
			try
			{
				this.gsUserName = user;
				this.gsPass = password;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error assigning user and password to new MetaDatabase", e);
				throw e;
			}

		}

		/// <summary>
		/// Any state other than Closed counts as open, including Connecting, Executing, Fetching
		/// and Broken. Close() therefore also calls Close on a broken connection.
		/// </summary>
		public bool IsDbOpen()
		{
			try
			{
				//assume false
				if(this.gIDbConn==null)
				{
					return false;
				}

				ConnectionState state=this.gIDbConn.State;
				if(state==ConnectionState.Closed)
				{
					return false;
				}
				else //case ConnectionState.Open and other states (connecting, executing, fetching, broken
				{
					return true;
				}


			}
			catch (Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error check database state.", e);
				throw e;
			}


		}


		/// <summary>
		/// This opens the connection if needed, so it may create the database as a side effect.
		/// Only the fixed name MetaDataDB is checked, not gsDbName.
		/// </summary>
		public bool CheckDB()
		{
			try
			{
				//made it so programmer doesn't need to call db.open
				if(!IsDbOpen())
				{
					this.Open();
				}
				
                
				//check if DB is there
				string scmd = "SELECT COUNT(*) FROM master.dbo.sysdatabases WHERE name= 'MetaDataDB'";
				this.gIDbCommand.CommandText = scmd;
				int z;
				// COUNT(*) returns an int, so the cast holds. Exactly one match means the database
				// exists; zero means it does not.
				z = (int) this.gIDbCommand.ExecuteScalar();

				if(z==1)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error checking database existence.", e);
				throw e;
			}
		}

		public void Close()
		{
			try
			{
				//Only close that database when it is actually open
				if(IsDbOpen())
				{
					this.gIDbConn.Close();
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error closing database", e);
				throw e;
			}
		}

		/// <summary>
		/// This calls Open(true), so a missing database is created, except for Firebird, where
		/// Open(bool) forces creation off.
		/// </summary>
		public void Open()
		{
			//Always create new DB for non Firebird databases
			Open(true);
		}

		/// <summary>
		/// Returns false only if DatabaseOpen returns false. The version check runs only after a
		/// successful open or creation.
		/// </summary>
		public bool Open(bool createDB)
		{
			try
			{
				bool bCreateTrue=createDB;
				if(this.gDbType == JalrolioDbType.Firebird)
				{
					bCreateTrue=false;
				}


				// bCreateTrue is false for Firebird whatever the caller passes. The create path
				// only knows how to build a SQL Server database.
				if(DatabaseOpen(bCreateTrue))
				{
					//Exceptions are handled in the called method
					this.CheckDatabaseVersion();
					return true;
				}
				return false;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error opening database", e);
				throw e;
			}
		}

		/// <summary>
		/// Used for testing only.  It will destroy the MetaDataDatabase and its tables and restore
		/// to a fresh, clean, state
		/// </summary>
		public void KillDB()
		{
			try
			{
				string command;
				command = "drop DATABASE MetaDataDB ";
				
				gIDbCommand.CommandText = command;
				gIDbCommand.ExecuteNonQuery();

				this.CreateDB();
				this.CreateTables();
			}
			catch(Exception e)
			{
				//Attach DB if ldf file has moved during our testing
				if(e.Message.IndexOf("Device activation") == 0)
				{
					string scmd;
					scmd = "CREATE DATABASE MetaDataDB ON (NAME = N'MDDB_Data', FILENAME = N'" + Application.StartupPath + "\\MDDB_Data.MDF' , SIZE = 20, FILEGROWTH = 20) LOG ON (NAME = N'MDDB_Log', FILENAME = N'" + Application.StartupPath + "\\MDDB_Log.LDF' , SIZE = 10, FILEGROWTH = 5) ";
					this.RunNonQuery(scmd);

					// After the plain CREATE DATABASE, the connection is rebuilt against
					// MetaDataDB, so later commands run inside the new database instead of the
					// previous catalog.
					this.gsConnection = "Data Source=" +  gsServerName  +";Initial Catalog=MetaDataDB ;Integrated Security=sspi;";
					this.gIDbConn =  new System.Data.SqlClient.SqlConnection(this.gsConnection);
					this.gIDbCommand =  new System.Data.SqlClient.SqlCommand();
					this.gIDbCommand.Connection = this.gIDbConn;
					this.gIDAdapt =  new System.Data.SqlClient.SqlDataAdapter();
					this.gsDataProcessingType = "System.Data.SqlClient.Sql";
					//Open the new database connection
					this.gIDbConn.Open();
					this.SetDBOptions();
				}
				else
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
						"Error creating database", e);
					throw e;
				}
			}	
		}

		/// <summary>
		/// Checks whether the DB is already existing or not. If it is existing, it is opened. If not, a new one is created.
		/// </summary>
		/// <param name="createDB">Decides whether the database should be created if necessary</param>
		/// <returns></returns>
		private bool DatabaseOpen(bool createDB)
		{
			try
			{
				switch(this.gDbType)
				{
					case JalrolioDbType.MySql:
						this.gsConnection = "DSN=SampleDsn";
						this.gIDbConn =  new System.Data.Odbc.OdbcConnection(this.gsConnection);
						this.gIDbCommand =  new System.Data.Odbc.OdbcCommand();
						this.gIDbCommand.Connection = this.gIDbConn;
						this.gIDAdapt =  new System.Data.Odbc.OdbcDataAdapter();
						this.gsDataProcessingType = "System.Data.Odbc.Odbc";
						break;

					case JalrolioDbType.MSDE:
						//"Integrated Security=SSPI" failed for MSDE on ASPdotnet Server
						// "Integrated Security=SSPI" was successful with XP
						this.gsConnection = "Data Source=" +  gsServerName  +";Initial Catalog="+gsDbName+";Integrated Security=sspi;";
						this.gIDbConn =  new System.Data.SqlClient.SqlConnection(this.gsConnection);
						this.gIDbCommand =  new System.Data.SqlClient.SqlCommand();
						this.gIDbCommand.CommandTimeout = this.queryTimeout;
						this.gIDbCommand.Connection = this.gIDbConn;
						this.gIDAdapt =  new System.Data.SqlClient.SqlDataAdapter();
						this.gsDataProcessingType = "System.Data.SqlClient.Sql";
						break;

					case JalrolioDbType.Access:
						this.gsConnection = "Provider=Microsoft.Jet.OLEDB.4.0;" +
							"Data Source=" + System.Environment.CurrentDirectory + "\\MetaObjectDB.mdb";
						this.gIDbConn =  new System.Data.OleDb.OleDbConnection(this.gsConnection);
						this.gIDbCommand =  new System.Data.OleDb.OleDbCommand();
						this.gIDbCommand.Connection = this.gIDbConn;
						this.gIDAdapt =  new System.Data.OleDb.OleDbDataAdapter();
						this.gsDataProcessingType = "System.Data.OleDb.OleDb";
						break;

					// Firebird has no case here, so opening a Firebird instance throws this
					// exception.
					default:
						throw new ApplicationException("Unknown database type passed to function");
				}


				// goAssembly records the provider assembly of the live connection. It is refreshed
				// again if the fallback switches to SqlClient.
				this.goAssembly = Assembly.GetAssembly(this.gIDbConn.GetType());

				//actually do this as two try blocks - one for the first open, and then gracefully handle creating the DB
				try
				{
					this.gIDbConn.Open();
					//If I get here the database has been successfully opened
					return true;
				}
				catch(Exception de)
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
						"Error opening database", de);
					//the database attach file (.mdf) might not have been there (error could be "cannot open database
					//'<dbName>' version 539.  Upgrade to SQL Server before opening")
					if(createDB)
					{
						//open Master database on mssql server
						this.gsConnection = "Data Source=" +  gsServerName  +";Initial Catalog=Master;Integrated Security=sspi;";
						this.gIDbConn =  new System.Data.SqlClient.SqlConnection(this.gsConnection);
						this.gIDbCommand =  new System.Data.SqlClient.SqlCommand();
						this.gIDbCommand.Connection = this.gIDbConn;
						this.gIDAdapt =  new System.Data.SqlClient.SqlDataAdapter();
						this.gsDataProcessingType = "System.Data.SqlClient.Sql";
						this.goAssembly = Assembly.GetAssembly(this.gIDbConn.GetType());
						this.gIDbConn.Open();
						//Create the new database
						this.CreateDB();
						this.gIDbConn.ChangeDatabase("MetaDataDB");
						//Wait 3 seconds - Seems to prevent timing issues on some MSDE installations
						Thread.Sleep(3000);
						//Create Tables and Structures
						this.CreateTables();
						return true;
					}
					// When createDB is false, the original open error goes to the outer catch,
					// where it is reported a second time and rethrown.
					throw de;
				}

			}  
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error opening database", e);
				throw e;
			}
		}

		/// <summary>
		/// The CreateDB method attempts to add the MetaDataDB database to the local instance of MSDE
		/// </summary>
		public void CreateDB()
		{
			string sql;

			try
			{
				//Attempt to create the database on the MSDE server - normal condition is DB not there already
				sql = "CREATE DATABASE MetaDataDB ON (NAME = N'MDDB_Data', FILENAME = N'" + Application.StartupPath + "\\MDDB_Data.MDF' , SIZE = 20, FILEGROWTH = 20) LOG ON (NAME = N'MDDB_Log', FILENAME = N'" + Application.StartupPath + "\\MDDB_Log.LDF' , SIZE = 10, FILEGROWTH = 5) for attach ";
				gIDbCommand.CommandText = sql;
				gIDbCommand.ExecuteNonQuery();

				// The options are applied on the current connection. They name MetaDataDB
				// explicitly, so the connection does not need to be on that catalog.
				this.SetDBOptions();

			}
			catch(Exception e)
			{
				//Attach DB if ldf file has moved during our testing
				if(e.Message.IndexOf("Device activation") == 0)
				{
					string scmd;
					scmd = "CREATE DATABASE MetaDataDB ON (NAME = N'MDDB_Data', FILENAME = N'" + Application.StartupPath + "\\MDDB_Data.MDF' , SIZE = 20, FILEGROWTH = 20) LOG ON (NAME = N'MDDB_Log', FILENAME = N'" + Application.StartupPath + "\\MDDB_Log.LDF' , SIZE = 10, FILEGROWTH = 5) ";
					RunNonQuery(scmd);

					gsConnection = "Data Source=" +  gsServerName  +";Initial Catalog=MetaDataDB ;Integrated Security=sspi;";
					gIDbConn =  new System.Data.SqlClient.SqlConnection(gsConnection);
					gIDbCommand =  new System.Data.SqlClient.SqlCommand();
					gIDbCommand.Connection = gIDbConn;
					gIDAdapt =  new System.Data.SqlClient.SqlDataAdapter();
					gsDataProcessingType = "System.Data.SqlClient.Sql";

					//Open the new database connection
					gIDbConn.Open();
					this.SetDBOptions();
				}
				else
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
						"Error creating database", e);
					throw e;
				}
			}
            
		}
		/// <summary>
		/// The folder of the database files, where CreateDB attaches them from.
		/// </summary>
		private string GetWorkingDir()
		{
			return Application.StartupPath;
		}

		/// <summary>
		/// helper function to convert .mdf and .ldf
		/// </summary>

		public void convertToLatestSQLServerFormat()
		{
			
                  string sWorkingDir = this.GetWorkingDir();
			      string sql = "EXEC sp_attach_db @dbname = N'"+MetaDataGlobals.DATABASENAME+"', @filename1 = N'" + sWorkingDir +"\\"+ MetaDataGlobals.DATABASE_DATA+".mdf';";
				  gIDbCommand.CommandText = sql;
				  // The timeout is raised tenfold for the attach. For example, the default of 30
				  // gives 300 seconds. It stays at that value for the rest of this method.
				  gIDbCommand.CommandTimeout=queryTimeout*10;
				  gIDbCommand.ExecuteNonQuery();
				  sql = "ALTER DATABASE "+MetaDataGlobals.DATABASENAME+" SET COMPATIBILITY_LEVEL = 80;";
				  gIDbCommand.CommandText = sql;
				  gIDbCommand.ExecuteNonQuery();
				  sql = "exec sp_dbcmptlevel '"+MetaDataGlobals.DATABASENAME+"', 80, 'RESET'; ";
				  gIDbCommand.CommandText = sql;
                  gIDbCommand.ExecuteNonQuery();
				  sql =  "exec sp_dbcmptlevel '"+MetaDataGlobals.DATABASENAME+"', 80, 'SET'; UPDATE statistics "+MetaDataGlobals.DATABASENAME+".dbo.V OK;";
				  gIDbCommand.CommandText = sql;
				  gIDbCommand.ExecuteNonQuery();
				  sql =  "exec sp_detach_db @dbname = N'"+MetaDataGlobals.DATABASENAME+"',@skipchecks = 'false';";
				  gIDbCommand.CommandText = sql;
				  gIDbCommand.ExecuteNonQuery();
		}

		/// <summary>
		/// Sets the options for the sql server database since they are reused in
		/// different contexts.
		/// </summary>
		public void SetDBOptions()
		{
			string sql;
			// Simple recovery keeps the log from growing without log backups.
			sql = "ALTER DATABASE MetaDataDB SET RECOVERY SIMPLE";
			gIDbCommand.CommandText = sql;
			gIDbCommand.ExecuteNonQuery();

			//This is required when upsizing from .mdb to MSDE. Or else, uspUpdateObject will fail due to
			//the truncation of the logs.
            sql = "exec sp_dboption N'MetaDataDB', N'autoshrink', N'false'";
			gIDbCommand.CommandText = sql;
			gIDbCommand.ExecuteNonQuery();

			// Autoclose is turned off so the database stays open between connections instead of
			// being shut down when the last one closes.
			sql = "exec sp_dboption N'MetaDataDB', N'autoclose', N'false'";
			gIDbCommand.CommandText = sql;
			gIDbCommand.ExecuteNonQuery();

		}

		/// <summary>
		/// CreateTables takes the database structure defined in the constants area and calls the overridden
		/// CreateTable method.
		/// </summary>
		public void CreateTables()
		{
			try
			{
				//Call overloaded CreateTable Method
				CreateTable("VPATTR");
				CreateTable("VPATTRINDEX");
				CreateTable("VPATTRINDEXELEMENT");
				CreateTable("VPATTRINDEXOBJECT");
				CreateTable("VPFOLDER");
				CreateTable("VPFOLDERATTRINDEX");
				CreateTable("VPFOLDERHIERARCHY");
				CreateTable("VPOBJECT");
				CreateTable("VPVERSION");
				CreateTable("VPPREF");
				CreateTable("VPPREFLIST");
				CreateTable("VPRULES");

				CreateAllIndexes();
				CreateStoredProcedures();
				CreateViews();
				// This runs after VPVERSION was seeded with '1.00.0000', so a fresh database is
				// raised to the current version.
				this.UpdateDatabaseVersionToCurrent();
				CreateStartingData();

			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error creating tables, indexes, and view", e);
				throw e;
			}
		}

		/// <summary>
		/// Creates a table in the database - if the table name is already used (CountTables method returns
		/// a non-zero number), then the method does nothing and silently passes
		/// </summary>
		/// <param name="tableName"></param>
		public  void CreateTable(string tableName)
		{
			try
			{
				string sql = null;

				// The table name is concatenated into the SQL text, so only the fixed names used
				// in this class should be passed.
				sql = "SELECT COUNT(*) FROM SYSOBJECTS WHERE NAME = '" + tableName + "'";
				gIDbCommand.CommandText = sql;
				int numTab = (int) gIDbCommand.ExecuteScalar();
				if(numTab > 0)
				{
					//If it already exists, leave...there is nothing more to do
					return;
				}

				switch(tableName)
				{
					case "VPATTR":
						sql = "CREATE TABLE VPATTR ( atid varchar (" + VPATTR_ATID + ") NOT NULL ,atname varchar (" + 
							VPATTR_ATNAME + ") " + gdbNull + ", attype varchar (" + VPATTR_ATTYPE + ") " + gdbNull +
							" ) ";
						this.RunNonQuery(sql);
						break;

					case "VPATTRINDEX":
						sql = "CREATE TABLE VPATTRINDEX (atcid varchar (" + VPATTRINDEX_ATCID + ") NOT NULL ,atccode varchar(" +
							VPATTRINDEX_ATCCODE + ") " + gdbNull + ",atcaggcode int " + gdbNull +
							",atcattrcount int " + gdbNull +") ";
						this.RunNonQuery(sql);
						break;

					case "VPATTRINDEXELEMENT":
						sql = "CREATE TABLE VPATTRINDEXELEMENT (atcid varchar (" + VPATTRINDEXELEMENT_ATCID + ") NOT NULL ,atid varchar (" +
							VPATTRINDEXELEMENT_ATID + ") NOT NULL,atrel int " + gdbNull + ") ";
						this.RunNonQuery(sql);
						break;

					case "VPATTRINDEXOBJECT":
						sql = "CREATE TABLE VPATTRINDEXOBJECT (atcid varchar (" + VPATTRINDEXOBJECT_ATCID + ") NOT NULL ,objid varchar (" +
							VPATTRINDEXOBJECT_OBJID + ") NOT NULL )";
						this.RunNonQuery(sql);
						break;

					case "VPFOLDER":
						sql = "CREATE TABLE VPFOLDER (fldrid varchar (" + VPFOLDER_FLDRID + ") NOT NULL ,fldrname varchar (" +
							VPFOLDER_FLDRNAME + ") " + gdbNull + " ,atcid varchar (" + VPFOLDER_ATCID + ") " + gdbNull +
							" ,fldrtype int " + gdbNull + " )";
						this.RunNonQuery(sql);
						break;

					case "VPFOLDERATTRINDEX":
						sql = "CREATE TABLE VPFOLDERATTRINDEX (fldrid varchar (" + VPFOLDERATTRINDEX_FLDRID + ") NOT NULL ,atcid varchar (" +
							VPFOLDERATTRINDEX_ATCID + ") NOT NULL )";
						this.RunNonQuery(sql);
						break;

					case "VPFOLDERHIERARCHY":
						sql = "CREATE TABLE VPFOLDERHIERARCHY (hid varchar (" + VPFOLDERHIERARCHY_HID + ") NOT NULL ,parentfldrid varchar (" +
							VPFOLDERHIERARCHY_PARENTFLDRID + ") " + gdbNull + " ,childfldrid varchar (" + VPFOLDERHIERARCHY_CHILDFLDRID + ") " +
							gdbNull + " )";
						this.RunNonQuery(sql);
						break;

					case "VPOBJECT":
						sql = "CREATE TABLE VPOBJECT (objid varchar (" + VPOBJECT_OBJID + ") NOT NULL ,objname varchar (" +
							VPOBJECT_OBJNAME + ") " + gdbNull + " ,objpath varchar (" + VPOBJECT_OBJPATH + ") " + gdbNull +
							" ,objsize numeric(18, 5) " + gdbNull + " ,objmodified " + gdbDtDatatype + 
							" " + gdbNull + " ,objtype varchar (" + VPOBJECT_OBJTYPE + ") " + gdbNull + " ,objappid varchar (" + VPOBJECT_OBJAPPID + 
							") " + gdbNull + " ,objappid2 varchar (" + VPOBJECT_OBJAPPID2 + ") " + gdbNull + " ,objflag varchar (" + VPOBJECT_OBJFLAG +
							") " + gdbNull + " ,objaux varchar (" + VPOBJECT_OBJAUX + ") " + gdbNull + " ) ";
						this.RunNonQuery(sql);
						break;

					case "VPVERSION":
						sql = "CREATE TABLE VPVERSION (dbversion varchar (" + VPVERSION_DBVERSION + ") NOT NULL ," +
							"lastmodified " + gdbDtDatatype + " " + gdbNull + " )";
						this.RunNonQuery(sql);
						// Every new database starts with exactly one version row. It is inserted
						// only when the table is first created.
						this.RunNonQuery("INSERT INTO VPVERSION (DBVERSION, LASTMODIFIED) VALUES ('1.00.0000'," + gdbDtCurrentdate + ")");
						break;

					case "VPPREF":
						sql = "CREATE TABLE VPPREF (prefid varchar (" + VPPREF_PREFID + ") NOT NULL ,prefname varchar (" +
							VPPREF_PREFNAME + ") NOT NULL ,prefvalue varchar (" + VPPREF_PREFVALUE + ") " + gdbNull +
							" ,preftype varchar (" + VPPREF_PREFTYPE + ") " + gdbNull + " ) ";
						this.RunNonQuery(sql);
						break;

					case "VPPREFLIST":
						// Firebird has no IDENTITY column, so preflistid is filled by a
						// before-insert trigger from the VPGEN generator. That generator must
						// already exist.
						if(this.gDbType == JalrolioDbType.Firebird)
						{
							sql = "CREATE TABLE VPPREFLIST (preflistid int NOT NULL ,prefid varchar (" +
								VPPREF_PREFID +") NOT NULL ,prefkey varchar ("+
								VPPREFLIST_PREFKEY +") "+gdbNull +" ,prefvalue1 varchar (" +
								VPPREFLIST_PREFVALUE1 +") NOT NULL ,prefvalue2 varchar ("+
								VPPREFLIST_PREFVALUE2 +") "+gdbNull +" ,prefvalue3 varchar (" +
								VPPREFLIST_PREFVALUE3 +") "+gdbNull +" ,prefvalue4 varchar (" +
								VPPREFLIST_PREFVALUE4 +") "+gdbNull +" ,prefvalue5 varchar (" +
								VPPREFLIST_PREFVALUE5 +") "+gdbNull +
								" ) ";
							RunNonQuery(sql);
							RunNonQuery("CREATE TRIGGER VPPREFLISTID FOR VPPREFLIST  ACTIVE BEFORE INSERT AS BEGIN NEW.PREFLISTID= GEN_ID(VPGEN, 1); END ");
						}
						else
						{
							sql = "CREATE TABLE VPPREFLIST (preflistid int IDENTITY (1, 1) NOT NULL ,prefid varchar ("+
								VPPREF_PREFID +") NOT NULL ,prefkey varchar ("+
								VPPREFLIST_PREFKEY +") "+gdbNull +" ,prefvalue1 varchar (" +
								VPPREFLIST_PREFVALUE1 +") NOT NULL ,prefvalue2 varchar ("+
								VPPREFLIST_PREFVALUE2 +") "+gdbNull +" ,prefvalue3 varchar (" +
								VPPREFLIST_PREFVALUE3 +") "+gdbNull +" ,prefvalue4 varchar (" +
								VPPREFLIST_PREFVALUE4 +") "+gdbNull +" ,prefvalue5 varchar (" +
								VPPREFLIST_PREFVALUE5 +") "+gdbNull +
								" ) ";							
							RunNonQuery(sql);
						}
						break;

					case "VPRULES":
						//the VPRULES create table code has to be split into a SQL-Server version and
						//a firebird version because firebird doesn't automatically generate a RULEID key
						if(this.gDbType != JalrolioDbType.Firebird)
						{
							sql = "CREATE TABLE VPRULES (ruleid int IDENTITY (1, 1) NOT NULL ,ruletype int NOT NULL ,targetattr varchar (" +
								VPRULES_ATTR + ") NOT NULL ,targetattrid varchar (" + VPRULES_ATTRID + ") NOT NULL ,targetattrtype varchar (" + 
								VPRULES_ATTRTYPE + ") NOT NULL ,sourceattr varchar (" + VPRULES_ATTR + 
								") " + gdbNull + " ,sourceattrid varchar (" + VPRULES_ATTRID + ") " + gdbNull + " ,sourceattrtype varchar (" +
								VPRULES_ATTRTYPE + ") " + gdbNull + " )";
							RunNonQuery(sql);
						}
						else  //need to special-case Firebird here
						{
							sql = "CREATE TABLE VPRULES (ruleid int NOT NULL ,ruletype int NOT NULL ,targetattr varchar (" +
								VPRULES_ATTR + ") NOT NULL ,targetattrid varchar (" + VPRULES_ATTRID + ") NOT NULL ,targetattrtype varchar (" + 
								VPRULES_ATTRTYPE + ") NOT NULL ,sourceattr varchar (" + VPRULES_ATTR + 
								") " + gdbNull + " ,sourceattrid varchar (" + VPRULES_ATTRID + ") " + gdbNull + " ,sourceattrtype varchar (" +
								VPRULES_ATTRTYPE + ") " + gdbNull + " )";
							RunNonQuery(sql);
							// As with VPPREFLIST, ruleid comes from the shared VPGEN generator, so
							// rule ids and preference-list ids draw from one sequence.
							RunNonQuery("CREATE TRIGGER VPRULEID FOR VPRULES ACTIVE BEFORE INSERT AS BEGIN NEW.RULEID = GEN_ID(VPGEN, 1); END ");
						}

						break;
				} 

			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error creating table", e);
				throw e;
			}
		}

		/// <summary>
		/// Method calls the overloaded CreateIndexes method once for each table in the
		/// MetaDataServices production database
		/// </summary>
		public void CreateAllIndexes()
		{
			try
			{
				CreateIndexes("VPATTR");
				CreateIndexes("VPATTRINDEX");
				CreateIndexes("VPATTRINDEXELEMENT");
				CreateIndexes("VPATTRINDEXOBJECT");
				CreateIndexes("VPFOLDER");
				CreateIndexes("VPFOLDERATTRINDEX");
				CreateIndexes("VPFOLDERHIERARCHY");
				CreateIndexes("VPOBJECT");
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error creating all indexes", e);
				throw e;
			}
		}

		/// <summary>
		/// Creates a view in the database - if the view name is already used (count of ViewName returns
		/// a non-zero number) then the method does nothing and silently passes
		/// </summary>
		public void CreateViews()
		{
			
			try
			{
				string sql = null;

				sql = "SELECT COUNT(*) FROM SYSOBJECTS WHERE NAME = 'VPATTRINDEXVIEW'";
				gIDbCommand.CommandText = sql;
				int numViews = (int) gIDbCommand.ExecuteScalar();
				if(numViews > 0)
				{
					//If it already exists, leave...there is nothing more to do
					return;
				}
				sql = "CREATE VIEW VPATTRINDEXVIEW (ATCID, ATCATTRCOUNT, ATCOBJCOUND) AS " +
					"SELECT A.ATCID, " +
					"(SELECT COUNT(*) FROM VPATTRINDEXELEMENT E WHERE E.ATCID = A.ATCID) ATCATTRCOUNT, " +
					"(SELECT COUNT(*) FROM VPATTRINDEXOBJECT O WHERE O.ATCID = A.ATCID) ATCOBJCOUNT " +
					"FROM VPATTRINDEX A";

				// The view is built without the usual query timeout.
				this.RunNonQueryWithoutTimeout(sql);

				//special handling for firebird, since we don't have a dedicated
				//   view for managing this table
				if(this.gDbType == JalrolioDbType.Firebird)
				{
					sql="CREATE VIEW COUNTTABLE(ATCCODE) AS SELECT ATCCODE FROM VPATTRINDEX GROUP BY ATCCODE HAVING COUNT(*) > 1";
					RunNonQuery(sql);
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
					"Error creating views", e);
				throw e;
			}
		}

	}
}
