/*
 * Prepares reusable parameterized insert commands for batch loading, one statement shape per
 * metadata object type, chosen by the object's runtime type name. Only the MSDE branch builds a
 * command: a SqlCommand on the shared connection with typed parameters that have no values yet.
 * For any other database type, or for an unrecognised object type, the caller gets null and must
 * handle that before filling rows.
 */
using System;
using System.Data;
using System.Security.Cryptography;
using System.Data.SqlClient;
using System.Configuration.Assemblies;
using System.Data.OleDb;
using MetaDataExceptionManagement;
namespace MetaDataServices
{
	/// <summary>
	/// This is the main database processing class thate manages interface with Microsoft SQL Server
	/// It provides all the method for inserting, updating, querying, and deleting objects from the database
	/// </summary>
	public partial class MetaDatabase 
	{
		/// <summary>
		/// Builds an unexecuted insert command whose parameters are declared but given no values,
		/// so the caller must fill each one per row in the order added. Named "@" markers mean
		/// parameter name, matched to the "@" markers, decides which column gets which value.
		/// </summary>
		private IDbCommand GetBatchInsertCommandObject(MetaDataObject dataObject, IDbTransaction trans)
		{
			try
			{
				// Get Type for match case statement
				String type = dataObject.GetType().Name;
				String sqlCommand = null;
				// This stays null unless an MSDE branch below assigns it, and that null is what
				// the caller receives for other database types.
				IDbCommand insertIDbCommand = null;

				// Sql command
				switch (type)
				{
					// The labels are compared with GetType().Name, the exact class name without
					// its namespace, so a subclass of one of these types matches no case and falls
					// through to default.
					case "MetaDataAttr":
						MetaDataAttr metaDataAttr = (MetaDataAttr)dataObject;
						sqlCommand = "INSERT INTO VPATTR (ATNAME, ATID, ATTYPE) VALUES (@ATNAME,@ATID,@ATTYPE)";

						// The inner switch picks the provider: MSDE is its only real case, and
						// default leaves the command unset.
						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								// The cast throws InvalidCastException if the shared connection is
								// not a SqlConnection, and the catch below then reports and
								// rethrows it.
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmATNAME = new SqlParameter("ATNAME", SqlDbType.VarChar);
								SqlParameter parmATID = new SqlParameter("ATID", SqlDbType.VarChar);
								SqlParameter parmATTYPE = new SqlParameter("ATTYPE", SqlDbType.VarChar);

								// Parameters are added in the same order as the VALUES list, so
								// position 0 is ATNAME here, not ATID.
								insertIDbCommand.Parameters.Add(parmATNAME);
								insertIDbCommand.Parameters.Add(parmATID);
								insertIDbCommand.Parameters.Add(parmATTYPE);
								break;

							default:
								break;
						}
						break;


					// Index rows carry the id, the code string, the aggregate code and the number
					// of attributes, the same four values ReadMetaDataAttrIndex reads back.
					case "MetaDataAttrIndex": 
						sqlCommand = "INSERT INTO VPATTRINDEX (ATCID, ATCCODE, ATCAGGCODE, ATCATTRCOUNT) VALUES (@ATCID,@ATCCODE,@ATCAGGCODE,@ATCATTRCOUNT)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmATCID = new SqlParameter("ATCID", SqlDbType.VarChar);
								SqlParameter parmATCCODE = new SqlParameter("ATCCODE", SqlDbType.VarChar);
								// The aggregate code and attribute count are typed Int, so each
								// row's values must fit in a 32-bit integer.
								SqlParameter parmATCAGGCODE = new SqlParameter("ATCAGGCODE", SqlDbType.Int);
								SqlParameter parmATCATTRCOUNT = new SqlParameter("ATCATTRCOUNT", SqlDbType.Int);

								insertIDbCommand.Parameters.Add(parmATCID);
								insertIDbCommand.Parameters.Add(parmATCCODE);
								insertIDbCommand.Parameters.Add(parmATCAGGCODE);
								insertIDbCommand.Parameters.Add(parmATCATTRCOUNT);
								break;

							default:
								break;
						}
						break;

					// This insert puts the folder id first, while the MetaDataFolder load select
					// returns the name first.
					case "MetaDataFolder": 
						MetaDataFolder folder = (MetaDataFolder)dataObject;
						sqlCommand = "INSERT INTO VPFOLDER (FLDRID, FLDRNAME, FLDRTYPE, ATCID) VALUES (@FLDRID,@FLDRNAME,@FLDRTYPE,@ATCID)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmFLDRID = new SqlParameter("FLDRID", SqlDbType.VarChar);
								SqlParameter parmFLDRNAME = new SqlParameter("FLDRNAME", SqlDbType.VarChar);
								// The folder type is sent as Int, the same integer
								// ReadMetaDataFolder casts to MetaDataFolderType.
								SqlParameter parmFLDRTYPE = new SqlParameter("FLDRTYPE", SqlDbType.Int);
								SqlParameter parmATCID = new SqlParameter("ATCID", SqlDbType.VarChar);

								insertIDbCommand.Parameters.Add(parmFLDRID);
								insertIDbCommand.Parameters.Add(parmFLDRNAME);
								insertIDbCommand.Parameters.Add(parmFLDRTYPE);
								insertIDbCommand.Parameters.Add(parmATCID);
								break;

							default:
								break;
						}
						break;

					// Hierarchy rows take three VarChar values: the row id, then the parent folder
					// id and the child folder id.
					case "MetaDataFolderHierarchy": 
						MetaDataFolderHierarchy hierarchy = (MetaDataFolderHierarchy)dataObject;
						sqlCommand = "INSERT INTO VPFOLDERHIERARCHY (HID, PARENTFLDRID, CHILDFLDRID) VALUES (@HID,@PARENTFLDRID,@CHILDFLDRID)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmHID = new SqlParameter("HID", SqlDbType.VarChar);
								SqlParameter parmPARENTFLDRID = new SqlParameter("PARENTFLDRID", SqlDbType.VarChar);
								SqlParameter parmCHILDFLDRID = new SqlParameter("CHILDFLDRID", SqlDbType.VarChar);

								insertIDbCommand.Parameters.Add(parmHID);
								insertIDbCommand.Parameters.Add(parmPARENTFLDRID);
								insertIDbCommand.Parameters.Add(parmCHILDFLDRID);
								break;

							default:
								break;
						}
						break;

					case "MetaDataIndexElement":
						sqlCommand = "INSERT INTO VPATTRINDEXELEMENT (ATCID, ATID, ATREL) VALUES (@ATCID,@ATID,@ATREL)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmATCID = new SqlParameter("ATCID", SqlDbType.VarChar);
								SqlParameter parmATID = new SqlParameter("ATID", SqlDbType.VarChar);
								// ATREL is sent as Int, the integer ReadMetaDataIndexElement turns
								// into an AttrIndexRelevance.
								SqlParameter parmATREL = new SqlParameter("ATREL", SqlDbType.Int);

								insertIDbCommand.Parameters.Add(parmATCID);
								insertIDbCommand.Parameters.Add(parmATID);
								insertIDbCommand.Parameters.Add(parmATREL);
								break;

							default:
								break;
						}
						break;

					// Each row links one index id to one object id, and both are VarChar.
					case "MetaDataIndexItem": 
						sqlCommand = "INSERT INTO VPATTRINDEXOBJECT (ATCID, OBJID) VALUES (@ATCID,@OBJID)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmATCID = new SqlParameter("ATCID", SqlDbType.VarChar);
								SqlParameter parmOBJID = new SqlParameter("OBJID", SqlDbType.VarChar);

								insertIDbCommand.Parameters.Add(parmATCID);
								insertIDbCommand.Parameters.Add(parmOBJID);
								break;

							default:
								break;
						}
						break;

					case "MetaDataItem": 
						// Eight columns and eight named markers; the parameters below must
						// stay in this exact order.
						sqlCommand = "INSERT INTO VPOBJECT (OBJID, OBJNAME, OBJPATH, OBJTYPE, OBJSIZE, OBJMODIFIED, OBJAPPID, OBJAPPID2) VALUES (@OBJID,@OBJNAME,@OBJPATH,@OBJTYPE,@OBJSIZE,@OBJMODIFIED,@OBJAPPID,@OBJAPPID2)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmOBJID = new SqlParameter("OBJID", SqlDbType.VarChar);
								SqlParameter parmOBJNAME = new SqlParameter("OBJNAME", SqlDbType.VarChar);
								SqlParameter parmOBJPATH = new SqlParameter("OBJPATH", SqlDbType.VarChar);
								SqlParameter parmOBJTYPE = new SqlParameter("OBJTYPE", SqlDbType.VarChar);
								// Size is sent as Float and the modified time as DateTime; this
								// insert lists OBJSIZE before OBJMODIFIED, while the load select
								// returns the modified column first.
								SqlParameter parmOBJSIZE = new SqlParameter("OBJSIZE", SqlDbType.Float);
								SqlParameter parmOBJMODIFIED = new SqlParameter("OBJMODIFIED", SqlDbType.DateTime);
								SqlParameter parmOBJAPPID = new SqlParameter("OBJAPPID", SqlDbType.VarChar);
								SqlParameter parmOBJAPPID2 = new SqlParameter("OBJAPPID2", SqlDbType.VarChar);

								insertIDbCommand.Parameters.Add(parmOBJID);
								insertIDbCommand.Parameters.Add(parmOBJNAME);
								insertIDbCommand.Parameters.Add(parmOBJPATH);
								insertIDbCommand.Parameters.Add(parmOBJTYPE);
								insertIDbCommand.Parameters.Add(parmOBJSIZE);
								insertIDbCommand.Parameters.Add(parmOBJMODIFIED);
								insertIDbCommand.Parameters.Add(parmOBJAPPID);
								insertIDbCommand.Parameters.Add(parmOBJAPPID2);
								break;

							default:
								break;
						}
						break;

					// Pairs a folder id with an index id, with the folder id parameter first, as
					// in the column list.
					case "MetaDataFolderIndex":
						MetaDataFolderIndex folderIndex = (MetaDataFolderIndex)dataObject;
						sqlCommand = "INSERT INTO VPFOLDERATTRINDEX (FLDRID, ATCID) VALUES (@FLDRID,@ATCID)";

						switch(gDbType)
						{
							// MSDE
							case JalrolioDbType.MSDE:
								insertIDbCommand = new SqlCommand();
								insertIDbCommand.Connection = (SqlConnection)gIDbConn;
								insertIDbCommand.CommandText = sqlCommand;

								SqlParameter parmFLDRID = new SqlParameter("FLDRID", SqlDbType.VarChar);
								SqlParameter parmATCID = new SqlParameter("ATCID", SqlDbType.VarChar);

								insertIDbCommand.Parameters.Add(parmFLDRID);
								insertIDbCommand.Parameters.Add(parmATCID);
								break;

							default:
								break;
						}
						break;
					// Any other type name returns null straight away, before any command is
					// created.
					default: 
						return null;
				}
				return insertIDbCommand;
			}
			catch(Exception e)
			{
				// Failures while building the command, such as the connection cast, go to
				// HandleMethodException, and the same exception object is rethrown.
				ExceptionHandler.HandleMethodException("Error getting sql statement for insert", e);
				throw e;
			}
		}
	}
}
