using System;
using System.Collections;

using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// This object is used to get an instance of a MetaDatabase.
	/// </summary>
	public partial class MetaDatabase
	{	
		#region Shared Methods
		/// <summary>
		/// Gets attrs by search string
		/// </summary>
		/// <param name="searchString"></param>
		/// <returns></returns>
		public ArrayList GetAttrsBySearchString(string searchString)
		{
			try
			{
				if(!this.IsDbOpen())
				{
					Open();
				}
				
				string strsql = null;

				if(searchString != null)
				{
					switch(this.gDbType)
					{
						case JalrolioDbType.Firebird:
							strsql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE UPPER(ATNAME) LIKE UPPER('%" + searchString.Replace("'", "''") + "%')";
							break;
						case JalrolioDbType.MSDE:
						default:
							strsql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE ATNAME LIKE '%" + searchString.Replace("'", "''") + "%'";
							break;
					}
				}
				else
				{
					strsql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR ";
				}

				//Preload information so attrs can be changed by client
				//and reloaded into array!
				gIDbCommand.CommandText = strsql;
				ArrayList attrs = new ArrayList();
                gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string attrId = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);

					MetaDataAttr attr = new MetaDataAttr(attrId, name, type);
					attrs.Add(attr);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return attrs;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting attrs by search string",eErr);

				throw eErr;
			}
		}

		/// <summary>
		/// Gets attrs by index id
		/// </summary>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public ArrayList GetAttrsByIndexId(string indexId)
		{
			try
			{
				if(indexId == null || indexId.Trim().Length==0)
					throw new ArgumentNullException("indexId", "Error getting attrs by index id");

				if(!this.IsDbOpen())
				{
					Open();
				}
				
				string strsql = null;

				strsql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE ATID IN " 
							+ "(SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + indexId.Replace("'", "''") +"')";

				gIDbCommand.CommandText = strsql;

				ArrayList attrs = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string attrId = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);

					MetaDataAttr attr = new MetaDataAttr(attrId, name, type);
                    attrs.Add(attr);
				}
                this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return attrs;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting attrs by index id",eErr);

				throw eErr;
			}

		}
		
		/// <summary>
		/// Gets the attributes of <paramref name="attrType"/> that the object having <paramref name="objectId"/> is related with.  
		/// </summary>
		/// <param name="objectId">id of the object we want to get its associated attributes</param>
		/// <param name="attrType">type of attributes we want to get</param>
		/// <returns>ArrayList of found type attributes</returns>
		public ArrayList GetAttrsByObjectIdAndType(string objectId, MetaDataAttr.AttrTypes attrType)
		{
			string strsql = "";
			
			try
			{
				//Validate passed parameters
				if(objectId == null || objectId.Trim().Length==0)
					throw new ArgumentNullException("objectId", "Error getting attrs by object id and attr type");

				if(!this.IsDbOpen())
				{
					Open();
				}

				//Get attr type as string
				string strAttrType = attrType.ToString("G");

				strsql = 
						"SELECT A.ATNAME, A.ATID, A.ATTYPE, MAX(E.ATREL) ATREL " + 
						"FROM VPATTR A, " +
						"VPATTRINDEXELEMENT E, " +
						"VPATTRINDEXOBJECT O " +
						"WHERE ATTYPE = '" + strAttrType + "' " +
						"AND A.ATID = E.ATID " +
						"AND E.ATCID IN " +
						"(SELECT O.ATCID FROM VPATTRINDEXOBJECT O WHERE O.OBJID = '" + objectId.Replace("'", "''") + "') " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE";

				gIDbCommand.CommandText = strsql;
				ArrayList attrs = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();

				//Preload information so attrs can be changed by client
				//and reloaded into array!
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string attrId = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);
					int attrRel = gIDReader.GetInt32(3);

					MetaDataAttr attr =  new MetaDataAttr(attrId, name, type, (AttrIndexRelevance)attrRel);
					attrs.Add(attr);
				}

				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

                return attrs;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
                }

				ExceptionHandler.HandleMethodException("Error getting attrs by object id and type: " + strsql,eErr);

				throw eErr;
			}
		}

		/// <summary>
		/// Gets attrs by attribute type
		/// </summary>
		/// <param name="attrType"></param>
		/// <returns></returns>
		public MetaDataAttr[] GetAttrsByType(string attrType)
		{
			string strsql = "";
			
			try
			{
				//Validate passed parameters
				if(attrType == null || attrType.Trim().Length==0)
					throw new ArgumentNullException("attrType", "Error getting attrs by attr type");

				if(!this.IsDbOpen())
				{
					Open();
				}

				strsql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR " +
						"WHERE ATTYPE = '" + attrType.Replace("'", "''") + "'";
				
				gIDbCommand.CommandText = strsql;

				ArrayList attrs = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string attrId = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);

					MetaDataAttr attr = new MetaDataAttr(attrId, name, type);
                    attrs.Add(attr);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				MetaDataAttr[] attrArr = (MetaDataAttr[])attrs.ToArray(typeof(MetaDataAttr));

                return attrArr;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting attrs by index id: " + strsql,eErr);

				throw eErr;
			}
		}

		/// <summary>
		/// This overload of GetRelatedAttrsByType takes one additional parameter from its related function - 
		/// relatedType.  The relatedType is the type of attr the client is searching for in through the 
		/// specified items.
		/// </summary>
		/// <param name="attrId"></param>
		/// <param name="relationshipType"></param>
		/// <param name="relatedType"></param>
		/// <param name="minimumAttrRelevance"></param>
		/// <param name="minimumRelatedAttrRelevance"></param>
		/// <returns></returns>
		public ArrayList GetRelatedAttrsByType(string attrId, MetaDataAttr.AttrTypes relationshipType, MetaDataAttr.AttrTypes relatedType, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance minimumRelatedAttrRelevance)
		{
			return GetRelatedAttrsByType(attrId, relationshipType, new MetaDataAttr.AttrTypes[]{relatedType}, minimumAttrRelevance, minimumRelatedAttrRelevance);
		}

		/// <summary>
		/// This overload of GetRelatedAttrsByType takes one additional parameter from its related function - 
		/// relatedType.  The relatedType is the type of attr the client is searching for in through the 
		/// specified items.
		/// </summary>
		/// <param name="attrId"></param>
		/// <param name="relationshipType"></param>
		/// <param name="relatedTypes"></param>
		/// <param name="minimumAttrRelevance"></param>
		/// <param name="minimumRelatedAttrRelevance"></param>
		/// <returns></returns>
		public ArrayList GetRelatedAttrsByType(string attrId, MetaDataAttr.AttrTypes relationshipType, MetaDataAttr.AttrTypes[] relatedTypes, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance minimumRelatedAttrRelevance)
		{
			string strsql = "";
			
			try
			{
				//Validate passed parameters
				if (attrId == null || attrId.Trim().Length==0)
					throw new ArgumentNullException("attrId");

				if(!this.IsDbOpen())
				{
					Open();
				}

				string strTypes = "";
				foreach(MetaDataAttr.AttrTypes relatedType in relatedTypes)
				{
					if (strTypes.Equals(""))
					{
						strTypes = "'" + relatedType.ToString("G") + "'";
					}
					else
					{
						strTypes = strTypes + ",'" + relatedType.ToString("G") + "'";
					}
				}

				//Get relationship type as string
				string strRelationshipType = relationshipType.ToString("G");

				string safeAttrId = attrId.Replace("'", "''");
			
				strsql = "SELECT A.ATNAME, A.ATID, A.ATTYPE FROM VPATTR A " 
					+ "WHERE A.ATID IN (SELECT  F.ATID FROM VPATTRINDEXELEMENT F " 
					+ "WHERE F.ATID <> '" + safeAttrId + "' AND F.ATREL >= " 
					+ ((int)minimumRelatedAttrRelevance).ToString("")
					+ " AND F.ATCID IN (SELECT E.ATCID FROM VPATTRINDEXELEMENT E WHERE E.ATID IN"
					+ " (SELECT D.ATID FROM VPATTR D WHERE D.ATTYPE = '" + strRelationshipType + "'"
					+ " AND D.ATID IN (SELECT C.ATID FROM VPATTRINDEXELEMENT C WHERE C.ATCID IN"
					+ " (SELECT B.ATCID FROM VPATTRINDEXELEMENT B WHERE B.ATID = '" + safeAttrId + "' AND B.ATREL >= " 
					+ ((int)minimumAttrRelevance).ToString("") + ") ))))AND A.ATTYPE IN (" + strTypes + ")";

				gIDbCommand.CommandText = strsql;
				ArrayList attrs = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string attrIdResult = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);

					MetaDataAttr attr = new MetaDataAttr(attrIdResult, name, type);
                    attrs.Add(attr);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return attrs;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting related attrs by type through attr: " + strsql,eErr);

				throw eErr;
			}
		}

		/// <summary>
		/// Gets related attrs by type.
		/// </summary>
		/// <param name="attrId"></param>
		/// <param name="relatedType"></param>
		/// <returns></returns>
		public ArrayList GetRelatedAttrsByType(string attrId, MetaDataAttr.AttrTypes relatedType)
		{
			string strsql = "";
			try
			{
				//Validate passed parameters
				if (attrId == null || attrId.Trim().Length==0)
					throw new ArgumentNullException("attrId");

				if(!this.IsDbOpen())
				{
					Open();
				}

				//Get relationship type as string
				string strRelatedType = relatedType.ToString("G");

			   strsql = "SELECT ATID, ATNAME, ATTYPE FROM VPATTR WHERE ATTYPE = '" + strRelatedType + "'" +
					 " AND ATID IN" +
					 " (SELECT A.ATID FROM VPATTRINDEXELEMENT A, VPATTRINDEXELEMENT B" +
					 " WHERE A.ATCID = B.ATCID" +
					 " AND B.ATID = '" + attrId.Replace("'", "''") + "'" +
					 " AND B.ATID <> A.ATID)";
				
				gIDbCommand.CommandText = strsql;
				ArrayList attrs = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string attrIdResult = gIDReader.GetString(0);
					string name = gIDReader.GetString(1);
					string type = gIDReader.GetString(2);

					MetaDataAttr attr = new MetaDataAttr(attrIdResult, name, type);
                    attrs.Add(attr);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return attrs;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error processing get related attrs by type: " + strsql,eErr);

				throw eErr;
			}
		}

		/// <summary>
		/// Gets attrs for special indexes
		/// </summary>
		/// <param name="specialIndexType"></param>
		/// <returns></returns>
		public MetaDataAttr[] GetAttrsForSpecialIndexes(MetaDataSpecialIndexes specialIndexType)
		{
			string currentYear;
			string currentMonth;
			int weekDayIndexOffset;
			string currentDayOfMonth;
			MetaDataAttr[] attrs;
            DateTime now;
			DayOfWeek dayOfWeek;
			int index;
			int i;

			try
			{
				currentYear = null;
				currentMonth = null;
				weekDayIndexOffset = 0;
				currentDayOfMonth = null;
				attrs = null;
				now = DateTime.Now;

				switch(specialIndexType)
				{
					case MetaDataSpecialIndexes.Today:
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						currentDayOfMonth = now.ToString("dd");
						attrs = new MetaDataAttr[3];
						attrs[0] = this.GetAttrByNameOrCreate(currentDayOfMonth, MetaDataAttr.AttrTypes.Day);
						attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
						attrs[2] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
						break;
					case MetaDataSpecialIndexes.Yesterday:
						now = now.AddDays(-1);
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						currentDayOfMonth = now.ToString("dd");
						attrs = new MetaDataAttr[3];
						attrs[0] = this.GetAttrByNameOrCreate(currentDayOfMonth, MetaDataAttr.AttrTypes.Day);
						attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
						attrs[2] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);

						break;
					case MetaDataSpecialIndexes.ThisWeek:
						dayOfWeek = now.DayOfWeek;
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						now = now.AddDays(-(int)dayOfWeek);
						if(!currentYear.Equals(now.ToString("yyyy")))
						{
							attrs = new MetaDataAttr[11];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							currentYear = now.ToString("yyyy");
							currentMonth = now.ToString("MMMM");
							attrs[2] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[3] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 4;
						}
						else if(!currentMonth.Equals(now.ToString("MMMM")))
						{
							attrs = new MetaDataAttr[10];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							currentMonth = now.ToString("MMMM");
							attrs[2] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 3;
						}
						else
						{
							attrs = new MetaDataAttr[9];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 2;
						}
						for(i=weekDayIndexOffset; i < attrs.GetLength(0); i++)
						{
							currentDayOfMonth = now.ToString("dd");
							attrs[i] = this.GetAttrByNameOrCreate(currentDayOfMonth, MetaDataAttr.AttrTypes.Day);
							now = now.AddDays(1);
						}
						break;
					case MetaDataSpecialIndexes.LastWeek:
						now = now.AddDays(-7);
						dayOfWeek = now.DayOfWeek;
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						now = now.AddDays(-(int)dayOfWeek);
						if(!currentYear.Equals(now.ToString("yyyy")))
						{
							attrs = new MetaDataAttr[11];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							currentYear = now.ToString("yyyy");
							currentMonth = now.ToString("MMMM");
							attrs[2] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[3] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 4;
						}
						else if(!currentMonth.Equals(now.ToString("MMMM")))
						{
							attrs = new MetaDataAttr[10];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							currentMonth = now.ToString("MMMM");
							attrs[2] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 3;
						}
						else
						{
							attrs = new MetaDataAttr[9];
							attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
							attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
							weekDayIndexOffset = 2;
						}
						for (index = weekDayIndexOffset;index<attrs.GetLength(0);index++)
						{
							currentDayOfMonth = now.ToString("dd");
							attrs[index] = this.GetAttrByNameOrCreate(currentDayOfMonth, MetaDataAttr.AttrTypes.Day);
							now = now.AddDays(1);
						}
						break;
					case MetaDataSpecialIndexes.ThisMonth:
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						attrs = new MetaDataAttr[2];
						attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
						attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
						break;
					case MetaDataSpecialIndexes.LastMonth:
						now = now.AddMonths(-1);
						currentYear = now.ToString("yyyy");
						currentMonth = now.ToString("MMMM");
						attrs = new MetaDataAttr[2];
						attrs[0] = this.GetAttrByNameOrCreate(currentYear, MetaDataAttr.AttrTypes.Year);
						attrs[1] = this.GetAttrByNameOrCreate(currentMonth, MetaDataAttr.AttrTypes.Month);
						break;
				}

				return attrs;
			}
			catch(Exception eErr)
			{
				ExceptionHandler.HandleMethodException("Error getting attrs for special indexes",eErr);

				throw eErr;
			}
		}

		
		/// <summary>
		/// Gets all root folders with the passed in name.
		/// </summary>
		/// <param name="folderName"></param>
		/// <returns></returns>
		public MetaDataFolder GetRootMetaDataFolderByName(string folderName)
		{
			MetaDataFolder foundFolder = null;
			string strsql = null;

			try
			{
				//makes sure the db connection is open
				if (!this.IsDbOpen())
				{
					this.Open();
				}

				string safeFolderName = (folderName == null) ? null : folderName.Replace("'", "''");

				switch(this.gDbType)
				{
					case JalrolioDbType.Firebird:
						strsql = 
								"SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
								"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
								"FROM VPFOLDER F " +
								"WHERE FLDRID IN " + 
								"(SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY, VPFOLDER " +
								"WHERE VPFOLDER.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID AND VPFOLDER.ATCID = 'START') " +
								"AND UPPER(FLDRNAME) = UPPER('" + safeFolderName + "')";
						break;
					case JalrolioDbType.MSDE:
					default:
						strsql = 
								"SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
								"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
								"FROM VPFOLDER F " +
								"WHERE FLDRID IN " + 
								"(SELECT CHILDFLDRID FROM VPFOLDERHIERARCHY, VPFOLDER " +
								"WHERE VPFOLDER.FLDRID = VPFOLDERHIERARCHY.PARENTFLDRID AND VPFOLDER.ATCID = 'START') " +
								"AND FLDRNAME ='" + safeFolderName + "'";
						break;
				}

				gIDbCommand.CommandText = strsql;

				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store attr id and stuff needed to display
					string name = gIDReader.GetString(0);
					string folderId = gIDReader.GetString(1);
					MetaDataFolderType type = (MetaDataFolderType)gIDReader.GetInt32(2);
					string attrId = gIDReader.GetString(3);
					int subFolderCount = gIDReader.GetInt32(4);

					if(type >= MetaDataFolderType.MDSpecial_Start)
					{
						subFolderCount = 1;
					}

					foundFolder = new MetaDataFolder(folderId, name, type, attrId, subFolderCount);
				}
				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return foundFolder;
			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting folder by type",eErr);

				throw eErr;
			}

		}

		/// <summary>
		/// Attempts to find subfolders missing in <paramref name="newFolderId"/> that are present in the <paramref name="oldFolderId"/>
		/// </summary>
		/// <param name="oldFolderId">considered old folder</param>
		/// <param name="newFolderId">folder to compare with the old one</param>
		/// <returns>Found missing folder objects</returns>
		public ArrayList GetMissingSubFolders(string oldFolderId, string newFolderId)
		{
			try
			{
				if(oldFolderId == null || oldFolderId.Trim().Length==0)
					throw new ArgumentNullException("oldFolderId");
				
				if(newFolderId == null || newFolderId.Trim().Length==0)
					throw new ArgumentNullException("newFolderId");

				if(!this.IsDbOpen())
				{
					Open();
				}

				ArrayList folders = new ArrayList();
				
				//Order by folder name first
				string orderByClause = "ORDER BY F.FLDRNAME";				

				string strsql = 
					"SELECT F.FLDRNAME, F.FLDRID, F.FLDRTYPE, F.ATCID, " +
					"(SELECT COUNT(*) FROM VPFOLDERHIERARCHY WHERE PARENTFLDRID = F.FLDRID) SUBFOLDERCOUNT " +
					"FROM VPFOLDER F, VPFOLDERHIERARCHY H WHERE F.FLDRID = H.CHILDFLDRID AND H.PARENTFLDRID = '" + oldFolderId.Replace("'", "''") + "' " +
					"AND F.FLDRNAME NOT IN (SELECT F2.FLDRNAME FROM VPFOLDER F2, VPFOLDERHIERARCHY H2 WHERE F2.FLDRID = H2.CHILDFLDRID AND H2.PARENTFLDRID = '" + newFolderId.Replace("'", "''") + "') " +
					orderByClause;
			

				gIDbCommand.CommandText = strsql;
				gIDReader = gIDbCommand.ExecuteReader();
				while(gIDReader.Read())
				{
					//Just store folder id and stuff needed to display
					string name = gIDReader.GetString(0);
					string folderId = gIDReader.GetString(1);
					MetaDataFolderType type = (MetaDataFolderType)gIDReader.GetInt32(2);
					string attrId = gIDReader.GetString(3);
					int subFolderCount = gIDReader.GetInt32(4);

					if(type >= MetaDataFolderType.MDSpecial_Start)
					{
						subFolderCount = 1;
					}

					MetaDataFolder folder = new MetaDataFolder(folderId, name, type, attrId, subFolderCount);
					folders.Add(folder);
				}

				this.gIDReader.Close();
				this.gIDReader.Dispose();
				this.gIDReader = null;

				return folders;

			}
			catch(Exception eErr)
			{
				if(gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting missing sub folders by name",eErr);

				throw eErr;
			}

		}
		
		/// <summary>
		/// Returns all subfolders of the folder.  This function will return a list in which the primary folder type is returned 
		/// first and then all other folders appear in alphabetical order.
		/// </summary>
		/// <param name="folderId"></param>
		/// <param name="primaryType"></param>
		/// <returns></returns>
		public ArrayList GetSubFoldersByType(string folderId, MetaDataFolderType primaryType)
		{
			try
			{
				//Order by folder type first then by folder name
				string orderByClause = "ORDER BY CASE WHEN F.FLDRTYPE = " + ((int)primaryType).ToString() + " THEN -1 ELSE F.FLDRTYPE END, F.FLDRNAME";
				ArrayList folders = this.GetSubFolders(folderId, false, orderByClause);

				return folders;
			}
			catch(Exception eErr)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folders ordered by type",eErr);

				throw eErr;
			}

		}


		/// <summary>
		/// Returns all subfolders of the folder ordered by folder type and then by folder name.
		/// </summary>
		/// <param name="folderId"></param>
		/// <returns></returns>
		public ArrayList GetSubFoldersByType(string folderId)
		{
			try
			{
				//Order by folder type first then by folder name
				string orderByClause = "ORDER BY F.FLDRTYPE, F.FLDRNAME";
				return this.GetSubFolders(folderId, false, orderByClause);
			}
			catch(Exception eErr)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folders",eErr);

				throw eErr;
			}
		}


		/// <summary>
		/// Gets all sub folders sort by their ASCII value, so they are IN the correct
		/// order no matter what the platform SORT ORDER is.
		/// </summary>
		/// <param name="folderId"></param>
		/// <returns></returns>
		public ArrayList GetSubFolders(string folderId)
		{
			return GetSubFolders(folderId, false);
		}

		public ArrayList GetSubFolders(string folderId, bool unassigned)
		{
			return GetSubFolders(folderId, unassigned, false);
		}

		public ArrayList GetSubFolders(string folderId, bool unassigned, bool orderMetaDataFirst)
		{
			try
			{
				string ascii = "";
				switch(this.gDbType)
				{
					case JalrolioDbType.Firebird:
						ascii = "ORD(SUBSTR(F.FLDRNAME,1,1))";
						break;
					case JalrolioDbType.MSDE:
					default:
						ascii = "ASCII(F.FLDRNAME)";
						break;
				}

				//Order by ASCII Value
				string orderByClause = 
				"ORDER BY CASE WHEN((" + ascii + " > 64 AND " + ascii + " < 91) OR (" + ascii + " > 96 AND " + ascii + " < 123)) THEN F.FLDRNAME ELSE 'zzzzzz' + F.FLDRNAME END ";

				//Order by starts with special character (meta data) first
				if(orderMetaDataFirst)
				{
					orderByClause = 
						"ORDER BY CASE WHEN F.FLDRTYPE >= " + ((int)MetaDataFolderType.MDSpecial_Start).ToString() + 
						" THEN 0 ELSE 1 END, CASE WHEN((" + ascii + " > 64 AND " + ascii + " < 91) OR (" + ascii + " > 96 AND " + ascii + " < 123)) THEN F.FLDRNAME ELSE 'zzzzzz' + F.FLDRNAME END ";
				}

				ArrayList folders = this.GetSubFolders(folderId, unassigned, orderByClause);

				return folders;
			}
			catch(Exception eErr)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folders",eErr);

				throw eErr;
			}
		}


		#endregion
	}
}
