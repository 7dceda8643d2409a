using System;
using System.Collections;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;

using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Mananges the synonym and merge rules for meta data creation processes
	/// </summary>
	public class MetaDataRuleServer : MarshalByRefObject
	{

		/// <summary>
		/// Both tables are assigned only by LoadRules in XML file mode; in database mode they stay
		/// null and the file-mode branches must not be reached.
		/// </summary>
		DataTable				synonymTable;				// Holds meta data synoym rules
		DataTable				mergeTable;					// Holds meta data merge rules
		/// <summary>
		/// Maps an upper-cased synonym name to a Hashtable of upper-cased target name to
		/// MetaDataAttr, so one synonym can point at several targets.
		/// </summary>
		Hashtable				synonymRules;				// Object index of synonym rules
		
		/// <summary>
		/// Maps an upper-cased merged name to its DataRow; each merged name has at most one merge
		/// rule.
		/// </summary>
		Hashtable				mergeRules;					// Object index of merge rules

		MetaDataRuleSchema		ds;							// The dataset for the rules

		string					ruleFileName;				// The rule file name

		bool					changed = false;			// Flags change of rules

		/// <summary>
		/// Static, so the server and database given on the first construction are reused by every
		/// later instance in the process.
		/// </summary>
		private static MetaDatabase db = null;				// Used in database access mode
		/// <summary>
		/// Static switch that selects database mode or XML file mode for every instance and every
		/// method.
		/// </summary>
		private static bool useDatabase = true;				// If useDatabase is true, we access db directly

		#region constructors

		/// <summary>
		/// The constructor for the MetaDataRuleServer object
		/// that pulls rules from the database.
		/// </summary>
		/// <param name="serverName">The database server name</param>
		/// <param name="databaseName">The database name</param>
		/// <param name="dbType">The database type</param>
		private MetaDataRuleServer(string serverName, string databaseName, string dbType)
		{

			try
			{

				if (serverName == null || serverName.Trim().Length == 0)
					throw new ArgumentNullException("serverName");

				if (databaseName == null || databaseName.Trim().Length == 0)
					throw new ArgumentNullException("databaseName");

				// An empty or missing type falls back to MSDE, unlike server and database names,
				// which are required.
				if (dbType == null || dbType.Trim().Length == 0)
					dbType = "MSDE";

				// Later calls with other server or database names do not replace the connection
				// already created.
				if (db == null)
					db = new MetaDatabase(serverName, databaseName, dbType);

				synonymRules = new Hashtable();

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new private meta data pref", e);
				throw e;
			}

		}

		/// <summary>
		/// The default constructor for the class.
		/// </summary>
		public MetaDataRuleServer()
		{

			try
			{
				
				// instantiate the rule indexes
				synonymRules = new Hashtable();
				mergeRules = new Hashtable();

				// create the rule file dataset
				ds = new MetaDataRuleSchema();

				// find the rule file
				ruleFileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\MetaDataRules.xml";

				// load the rules
				LoadRules();

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing meta data rules", e);
				throw e;
			}

		}

		#endregion constructors

		#region remoting

		/// <summary>
		/// A null lease keeps the remoted instance alive until the process ends, instead of letting
		/// it expire between client calls.
		/// </summary>
		public override object InitializeLifetimeService() 
		{ 
			return null;
		}

		#endregion remoting

		#region public methods

		/// <summary>
		/// Writes the rule metadata to xml
		/// </summary>
		public void Write()
		{

			try
			{

				if (! useDatabase)
				{
					// Every file-mode change to the dataset, the indexes and the changed flag
					// takes this same lock, because remoting calls can arrive on several threads.
					lock (this)
					{
						ds.WriteXml(ruleFileName);
						changed = false;
					}
				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error disposing of metadata rule manager", e);
				throw e;
			}
		}

		/// <summary>
		/// Adds a merge rule
		/// </summary>
		/// <param name="targetAttr"></param>
		/// <param name="mergedAttr"></param>
		/// <returns></returns>
		public MetaDataMergeRule AddMergeRule(MetaDataAttr targetAttr, MetaDataAttr mergedAttr)
		{

			try
			{

				if (targetAttr == null)
					throw new ArgumentNullException("targetAttr");

				if (mergedAttr == null)
					throw new ArgumentNullException("mergeAttr");

				MetaDataMergeRule outRule = null;

				if (useDatabase)
				{

					// Database-mode rules carry index 0; RuleIndex is only a row position in file
					// mode.
					outRule = new MetaDataMergeRule(mergedAttr.AttrName, mergedAttr.AttrId, mergedAttr.AttrTypeString, targetAttr.AttrName, targetAttr.AttrId, targetAttr.AttrTypeString, 0);
					db.InsertRule(outRule);

				}
				else
				{
					// Any earlier rule for the merged name is replaced, so adding "A into B" and
					// then "a into C" leaves only A into C, because keys are upper-cased.
					lock (this)
					{

						// create new merge rule

						DataRow dr = mergeTable.NewRow();

						// check if merged attr is already in ruleset

						if (mergeRules.Contains(mergedAttr.AttrName.ToUpper()))
						{

							DataRow curRow = (DataRow)mergeRules[mergedAttr.AttrName.ToUpper()];
							if (curRow != null)
								mergeTable.Rows.Remove(curRow);

							mergeRules.Remove(mergedAttr.AttrName.ToUpper());

						}		

						// Required fields
						dr["MergedAttr"] = mergedAttr.AttrName;
						dr["MergedAttrId"] = mergedAttr.AttrId;
						dr["MergedAttrType"] = mergedAttr.AttrTypeString;
						dr["TargetAttr"] = targetAttr.AttrName;
						dr["TargetAttrId"] = targetAttr.AttrId;
						dr["TargetAttrType"] = targetAttr.AttrTypeString;
						dr["RuleName"] = "Merge " + mergedAttr.AttrName + " into " + targetAttr.AttrName;

						mergeTable.Rows.Add(dr);

						// index merge rule
						mergeRules.Add(mergedAttr.AttrName.ToUpper(), dr);

						// flag that server has unfinalized rule changes
						changed = true;

					}

					// RuleIndex is the position of the new row, which is last in the table;
					// DeleteMergeRule later removes by this position, so it only matches while no
					// earlier row has been removed.
					outRule = new MetaDataMergeRule(mergedAttr.AttrName,  mergedAttr.AttrId, mergedAttr.AttrTypeString, targetAttr.AttrName, targetAttr.AttrId, targetAttr.AttrTypeString, (mergeTable.Rows.Count-1));

				}

				return outRule;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding merge rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Adds a synonym rule
		/// </summary>
		/// <param name="targetAttr"></param>
		/// <param name="synonymAttr"></param>
		/// <returns></returns>
		public MetaDataSynonymRule AddSynonym(MetaDataAttr targetAttr, MetaDataAttr synonymAttr)
		{

			try
			{
				
				if (targetAttr == null)
					throw new ArgumentNullException("targetAttr");

				if (synonymAttr == null)
					throw new ArgumentNullException("synonymAttr");

				MetaDataSynonymRule outRule = null;

				if (useDatabase)
				{

					outRule = new MetaDataSynonymRule(synonymAttr.AttrName, synonymAttr.AttrId, synonymAttr.AttrTypeString, targetAttr.AttrName, targetAttr.AttrId, targetAttr.AttrTypeString, 0);

					// check if already in rules

					if (synonymRules.Contains(synonymAttr.AttrName.ToUpper()))
					{

						Hashtable h = (Hashtable)synonymRules[synonymAttr.AttrName.ToUpper()];

						// insert to db only if synonym is unique
						if (! h.Contains(targetAttr.AttrName.ToUpper()))
						{
							h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
							db.InsertRule(outRule);
						}

						synonymRules[synonymAttr.AttrName.ToUpper()] = h;

					}
					else
					{
						Hashtable h = new Hashtable();
						h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
						synonymRules.Add(synonymAttr.AttrName.ToUpper(), h);

						db.InsertRule(outRule);

					}
				}
				else
				{

					int ruleIndex = -1;

					lock (this)
					{

						// create new synonym rule

						DataRow dr = synonymTable.NewRow();

						// Required fields
						dr["SynonymAttr"] = synonymAttr.AttrName;
						dr["SynonymAttrId"] = synonymAttr.AttrId;
						dr["SynonymAttrType"] = synonymAttr.AttrTypeString;
						dr["TargetAttr"] = targetAttr.AttrName;
						dr["TargetAttrId"] = targetAttr.AttrId;
						dr["TargetAttrType"] = targetAttr.AttrTypeString;
						dr["RuleName"] = synonymAttr.AttrName + " is a synonym for " + targetAttr.AttrName;

						// check if already in rules

						if (synonymRules.Contains(synonymAttr.AttrName.ToUpper()))
						{

							Hashtable h = (Hashtable)synonymRules[synonymAttr.AttrName.ToUpper()];

							// insert to table only if synonym is unique
							if (! h.Contains(targetAttr.AttrName.ToUpper()))
							{
								h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
								synonymTable.Rows.Add(dr);
							}
							else
							{
								foreach (DataRow cur in synonymTable.Rows)
								{
									if (((string)cur["SynonymAttr"]).ToUpper().Equals(synonymAttr.AttrName.ToUpper()) && ((string)cur["TargetAttr"]).ToUpper().Equals(targetAttr.AttrName.ToUpper()))
										dr = cur;
								}
							}
							synonymRules[synonymAttr.AttrName.ToUpper()] = h;

						}
						else
						{
							Hashtable h = new Hashtable();
							h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
							synonymRules.Add(synonymAttr.AttrName.ToUpper(), h);

							synonymTable.Rows.Add(dr);

						}

						// flag that server has unfinalized rule changes
						changed = true;

						ruleIndex = synonymTable.Rows.IndexOf(dr);

					}

					// As with merge rules, the index is the position of the rule's row, which is
					// the existing row when the rule was already present.
					outRule = new MetaDataSynonymRule(synonymAttr.AttrName, synonymAttr.AttrId, synonymAttr.AttrTypeString, targetAttr.AttrName, targetAttr.AttrId, targetAttr.AttrTypeString, ruleIndex);

				}

				return outRule;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding synonym rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Delete synonym rules by object
		/// </summary>
		/// <param name="rule"></param>
		public void DeleteSynonymRule(MetaDataSynonymRule rule)
		{

			try
			{

				if (useDatabase)
				{
					db.DeleteRule(rule);
				}
				else
				{

					lock (this)
					{
						// Relies on RuleIndex still matching the row's current position in the
						// table.
						RemoveSynonymFromIndex(synonymTable.Rows[rule.RuleIndex]);
						synonymTable.Rows.RemoveAt(rule.RuleIndex);
						changed = true;
					}

				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error deleting synonym rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Delete synonym rule by attribute name
		/// </summary>
		/// <param name="synonymAttr"></param>
		public void DeleteSynonymRuleByAttr(string synonymAttr)
		{

			try
			{

				if (synonymAttr == null || synonymAttr.Length == 0)
					throw new ArgumentNullException("synonymAttr");

				if (useDatabase)
				{

					db.DeleteRuleByAttr(synonymAttr, MetaDataRuleTypes.Synonym);

				}
				else
				{

					lock (this)
					{

						if (synonymRules.Contains(synonymAttr.ToUpper()))
						{
							ArrayList rows = new ArrayList();
							foreach (DataRow dr in synonymTable.Rows)
							{
								if (((string)dr["SynonymAttr"]).ToUpper().Equals(synonymAttr.ToUpper()))
									rows.Add(dr);
							}
							foreach (DataRow dr in rows)
							{
								synonymTable.Rows.Remove(dr);
							}
							synonymRules.Remove(synonymAttr.ToUpper());
							changed = true;
						}

					}
				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error deleting synonym rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Delete merge rule by object
		/// </summary>
		/// <param name="rule"></param>
		public void DeleteMergeRule(MetaDataMergeRule rule)
		{

			try
			{

				if (useDatabase)
				{
					db.DeleteRule(rule);
				}
				else
				{

					lock (this)
					{
						mergeRules.Remove(((string)mergeTable.Rows[rule.RuleIndex]["MergedAttr"]).ToUpper());
						mergeTable.Rows.RemoveAt(rule.RuleIndex);
						changed = true;
					}
				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error deleting merge rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Delete merge rule by merge attribute name
		/// </summary>
		/// <param name="mergeAttr"></param>
		public void DeleteMergeRuleByAttr(string mergeAttr)
		{

			try
			{

				if (mergeAttr == null || mergeAttr.Length == 0)
					throw new ArgumentNullException("mergeAttr");

				if (useDatabase)
				{

					db.DeleteRuleByAttr(mergeAttr, MetaDataRuleTypes.Merge);

				}
				else
				{

					lock (this)
					{

						if (mergeRules.Contains(mergeAttr.ToUpper()))
						{
							DataRow dr = (DataRow)mergeRules[mergeAttr.ToUpper()];
							mergeTable.Rows.Remove(dr);
							mergeRules.Remove(mergeAttr.ToUpper());
							changed = true;
						}
					}
				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error deleting merge rule", e);
				throw e;
			}

		}

		/// <summary>
		/// Loads the rules from the XML file into the tables. There can be two buildups of the dataset:
		/// 1) If the rule server is starting for the first time (or after a ClearRules operation) the method will simply initalize the synonymTable and mergeTable references.
		/// 2) If loading after the first time, it will take added changes and add them to the synonymRules and mergeRules Hashtables.
		/// </summary>
		/// <returns>The number of rules in the dataset (synonym + merge)</returns>
		public int LoadRules()
		{

			try
			{

				 // if handling rules directly in database, then we should never need to call this method
				if (! useDatabase)
				{

					int numRules = 0;

					// If the file exists, then load into dataset
					FileInfo f = new FileInfo(ruleFileName);

					lock (this)
					{
						if (f.Exists)
						{

							// ReadXml merges the file into the existing dataset, so on a reload
							// the indexes skip keys they already hold.
							ds.ReadXml(ruleFileName);

							if (ds.Tables.Contains("SynonymRule"))
							{

								synonymTable = ds.Tables["SynonymRule"];
								numRules += synonymTable.Rows.Count;

								lock(synonymTable.Rows)
								{

									foreach (DataRow dr in synonymTable.Rows)
									{

										MetaDataRuleSchema.SynonymRuleRow sr = (MetaDataRuleSchema.SynonymRuleRow)dr;

										// get all the attributes in the synonym rule
										MetaDataAttr synonymAttr = new MetaDataAttr(sr.SynonymAttrId, sr.SynonymAttr, sr.SynonymAttrType);
										MetaDataAttr targetAttr = new MetaDataAttr(sr.TargetAttrId, sr.TargetAttr, sr.TargetAttrType);

										// Rows with the same synonym name collapse into one entry
										// of target names; a duplicate target is ignored.
										if (synonymRules.Contains(synonymAttr.AttrName.ToUpper()))
										{

											Hashtable h = (Hashtable)synonymRules[synonymAttr.AttrName.ToUpper()];

											if (! h.Contains(targetAttr.AttrName.ToUpper()))
											{
												h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
											}

											synonymRules[synonymAttr.AttrName.ToUpper()] = h;

										}
										else
										{
											Hashtable h = new Hashtable();
											h.Add(targetAttr.AttrName.ToUpper(), targetAttr);
											synonymRules.Add(synonymAttr.AttrName.ToUpper(), h);
										}

									}

								}

							}
							else
							{

								synonymTable = new MetaDataRuleSchema.SynonymRuleDataTable();
								ds.Tables.Add(synonymTable);

							}

							if (ds.Tables.Contains("MergeRule"))
							{

								mergeTable = ds.Tables["MergeRule"];
								numRules += mergeTable.Rows.Count;

								lock(mergeTable.Rows)
								{

									// first determine which rows are already merged

									ArrayList rowIdxForDeletion = new ArrayList();

									// The first row for each merged name wins. Later duplicates
									// are collected and removed after the loop, because removing
									// rows inside foreach would break the enumeration.
									foreach (DataRow dr in mergeTable.Rows)
									{

										string key = (string)dr["MergedAttr"];

										if (mergeRules.Contains(key.ToUpper()))
										{
											rowIdxForDeletion.Add(dr);
										}
										else
										{
											mergeRules.Add(key.ToUpper(), dr);
										}

									}

									foreach (DataRow dr in rowIdxForDeletion)
									{
										mergeTable.Rows.Remove(dr);
									}

								}

							}
							else
							{
								mergeTable = new MetaDataRuleSchema.MergeRuleDataTable();
								ds.Tables.Add(mergeTable);
							}

						}
						else
						{

							// When there is no file, the tables are still created so that the Add
							// methods never work on a null table.
							if (ds.Tables.Contains("SynonymRule"))
							{
								synonymTable = ds.Tables["SynonymRule"];
							}
							else
							{
								synonymTable = new MetaDataRuleSchema.SynonymRuleDataTable();
								ds.Tables.Add(synonymTable);
							}

							if (ds.Tables.Contains("MergeRule"))
							{
								mergeTable = ds.Tables["MergeRule"];
							}
							else
							{
								mergeTable = new MetaDataRuleSchema.MergeRuleDataTable();
								ds.Tables.Add(mergeTable);
							}

						}
					}

					return numRules;

				}
				else
				{
					// because we are accessing the rules directly in the database
					// this function is meaningless; however, we need to have it
					// return something
					return 0;
				}

			}
			catch (Exception e)
			{

				// this works around a .NET bug where loading the xml can
				// cause a primary key issue - it will fix problem by reseting
				// rule file, so that it can be reloaded again

				if (e.Message.IndexOf("has already been added") > 0)
				{
					// Deleting the rule file lets the next load start empty; the exception is
					// still rethrown to the caller.
					ClearRules();
					ExceptionHandler.HandleMethodException("Error loading rules from xml file - File has been reset. Try again.", e);
				}
				else
				{
					ExceptionHandler.HandleMethodException("Error loading rules from xml file", e);
				}
				throw e;

			}

		}

		/// <summary>
		/// Clears the rules from the dataset and their indexes
		/// </summary>
		public void ClearRules()
		{

			try
			{

				if (useDatabase)
				{

					db.ClearAllRules();

				}
				else
				{

					// if the file exists, then delete
					FileInfo f = new FileInfo(ruleFileName);

					lock (this)
					{

						// The file is deleted when it exists, and the dataset and the in-memory
						// indexes are cleared.
						if (f.Exists)
						{
							f.Delete();
						}
						ds.Clear();
						synonymRules.Clear();
						mergeRules.Clear();
						changed = true;

					}

				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error loading rules from xml file", e);
				throw e;
			}

		}

		/// <summary>
		/// Given a name, this returns the first synonym, if it exists
		/// </summary>
		/// <param name="attrName"></param>
		/// <param name="attrType"></param>
		/// <returns></returns>
		public string GetFirstSynonymNameForAttrName(string attrName, MetaDataAttr.AttrTypes attrType)
		{

			try
			{

				if (attrName == null || attrName.Length == 0)
					throw new ArgumentNullException("attrName");

				if (useDatabase)
				{
					MetaDataAttr attrObj = db.GetFirstAttrByRuleAttr(attrName, attrType, MetaDataRuleTypes.Synonym);
					if (attrObj != null)
						return attrObj.AttrName;
				}
				else
				{

					// Returns the first target whose type matches; Hashtable order is not defined,
					// so with several matches the one chosen is arbitrary.
					object o = synonymRules[attrName.ToUpper()];

					if (o != null)
					{

						Hashtable h = (Hashtable)o;

						foreach (DictionaryEntry de in h)
						{
							MetaDataAttr attrObj = (MetaDataAttr)de.Value;
							if (attrObj.AttrType == attrType)
								return attrObj.AttrName;
						}

						return null;

					}

				}


				return null;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting first synonym name for attr name", e);
				throw e;
			}

		}

		/// <summary>
		/// Searches through meta data objects to see if any of them match a given synonym
		/// </summary>
		/// <param name="attrName"></param>
		/// <returns></returns>
		public MetaDataAttr[] GetSynonymsForAttr(string attrName)
		{

			try
			{

				if (attrName == null || attrName.Length == 0)
					throw new ArgumentNullException("attrName");

				if (useDatabase)
				{
					return db.GetAttrsByRuleAttr(attrName, MetaDataRuleTypes.Synonym);
				}
				else
				{

					object o = synonymRules[attrName.ToUpper()];

					if (o != null)
					{

						Hashtable h = (Hashtable)o;

						MetaDataAttr[] retAttrs = new MetaDataAttr[h.Count];

						IDictionaryEnumerator ide = h.GetEnumerator();
						int i = 0;

						while (ide.MoveNext())
						{
							retAttrs[i++] = (MetaDataAttr)ide.Value;
						}

						return retAttrs;
			
					}

				}

				return null;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting synonym attr by attr", e);
				throw e;
			}

		}


		/// <summary>
		/// Does a system-wide lookup of attributes matching the first instance of a matched merge attribute
		///  i.e., fname, first_name, firstname -> fname, first_nm -> fname
		/// </summary>
		/// <param name="attrName"></param>
		/// <returns></returns>
		public MetaDataAttr GetAttrByMergeAttr(string attrName)
		{

			try
			{

				if (attrName == null || attrName.Length == 0)
					throw new ArgumentNullException("attrName");

				if (useDatabase)
				{

					// get first level attrname
					MetaDataAttr[] attrs = db.GetAttrsByRuleAttr(attrName, MetaDataRuleTypes.Merge);

					// Database mode follows at most two levels of merge rules and takes the first
					// result at each level.
					if (attrs != null && attrs.GetLength(0) > 0)
					{

						// get second level attrname
						MetaDataAttr[] merges = db.GetAttrsByRuleAttr(attrs[0].AttrName, MetaDataRuleTypes.Merge);

						if (merges != null && merges.GetLength(0) > 0)
						{
							return merges[0];
						}
						else
						{
							return attrs[0];
						}

					}

				}
				else
				{

					lock (this)
					{

						object o = mergeRules[attrName.ToUpper()];

						if (o != null)
						{

							DataRow dr = (DataRow)o;
							string outAttrType = (string)dr["TargetAttrType"]; 
							MetaDataAttr outAttrObj = new MetaDataAttr((string)dr["TargetAttrId"], (string)dr["TargetAttr"], (string)dr["TargetAttrType"]);

							// see if there are still more matches
							MetaDataAttr recurseOut = null;
							Hashtable seen = new Hashtable();
							seen.Add(attrName.ToUpper(), null);
							string next = outAttrObj.AttrName;
							while (! seen.Contains(next.ToUpper()) && mergeRules[next.ToUpper()] != null)
							{
								seen.Add(next.ToUpper(), null);
								DataRow nr = (DataRow)mergeRules[next.ToUpper()];
								recurseOut = new MetaDataAttr((string)nr["TargetAttrId"], (string)nr["TargetAttr"], (string)nr["TargetAttrType"]);
								next = recurseOut.AttrName;
							}

							if (recurseOut != null)
							{
								return recurseOut;
							}
							else
							{
								return outAttrObj;
							}

						}
			
					}

					return null;
				}

				return null;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting merge attr by attr", e);
				throw e;
			}

		}

		
		/// <summary>
		/// Does a system-wide lookup of attributes matching the first instance of a matched merge attribute
		///  i.e., fname, first_name, firstname -> fname, first_nm -> fname							
		/// </summary>
		/// <param name="attrName"></param>
		/// <returns></returns>
		public string GetAttrNameByMergeAttrName(string attrName)
		{

			try
			{

				// Unlike the other lookups, a null or empty name is returned unchanged rather than
				// throwing.
				if (attrName == null || attrName.Length == 0)
					return attrName;

				if (useDatabase)
				{

					if (useDatabase)
					{

						// get first level attrname
						MetaDataAttr[] attrs = db.GetAttrsByRuleAttr(attrName, MetaDataRuleTypes.Merge);

						if (attrs != null && attrs.GetLength(0) > 0)
						{

							// get second level attrname
							MetaDataAttr[] merges = db.GetAttrsByRuleAttr(attrs[0].AttrName, MetaDataRuleTypes.Merge);

							if (merges != null && merges.GetLength(0) > 0)
							{
								return merges[0].AttrName;
							}
							else
							{
								return attrs[0].AttrName;
							}

						}

					}

				}
				else
				{

					lock (this)
					{

						object o = mergeRules[attrName.ToUpper()];

						if (o != null)
						{

							DataRow dr = (DataRow)o;
							string outAttrName = (string)dr["TargetAttr"]; 

							// see if there are still more matches; a name met before ends a cycle
							string recurseOut = outAttrName;
							Hashtable seen = new Hashtable();
							seen.Add(attrName.ToUpper(), null);
							while (! seen.Contains(recurseOut.ToUpper()) && mergeRules[recurseOut.ToUpper()] != null)
							{
								seen.Add(recurseOut.ToUpper(), null);
								recurseOut = (string)((DataRow)mergeRules[recurseOut.ToUpper()])["TargetAttr"];
							}

							if (recurseOut != null)
							{
								return recurseOut;
							}
							else
							{
								return outAttrName;
							}

						}
			
					}

				}

				// A name with no merge rule resolves to itself.
				return attrName;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting merge attr by attr", e);
				throw e;
			}

		}

		/// <summary>
		/// Tests if the object is available (this is done in order to test
		/// if the object has been discovered over the .NET Remoting service)
		/// </summary>
		/// <returns>returns true if the object still exists</returns>
		public bool IsObjectValid()
		{

			try
			{

				// On a remoting proxy this call fails when the server cannot be reached, so simply
				// making the call is the test.
				return true;

			}
			catch
			{
				return false;
			}

		}


		/// <summary>
		/// Checks to see if the rule server instance has unsaved changes.
		/// </summary>
		public bool HasUnwrittenChanges()
		{

			try
			{
				return changed;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error testing if rule server has changes", e);
				throw e;
			}

		}

		#endregion public methods

		/// <summary>
		/// Removes the target of a synonym row from the synonym index.
		/// </summary>
		private void RemoveSynonymFromIndex(DataRow dr)
		{
			string key = ((string)dr["SynonymAttr"]).ToUpper();
			Hashtable h = (Hashtable)synonymRules[key];
			if (h != null)
			{
				h.Remove(((string)dr["TargetAttr"]).ToUpper());
				if (h.Count == 0)
					synonymRules.Remove(key);
			}
		}


		/// <summary>
		/// Returns a new instance to a MetaData rule server object - this keeps a local copy
		/// of the rules
		/// </summary>
		/// <returns></returns>
		public static MetaDataRuleServer GetRuleServer()
		{

			try
			{

				if (useDatabase)
				{

					string server = ConfigurationSettings.AppSettings["Server"];
					string database = ConfigurationSettings.AppSettings["Database"];
					string dbType = ConfigurationSettings.AppSettings["DBType"];
					return new MetaDataRuleServer(server, database, dbType);

				}
				else
				{

					// An existing TCP channel is reused, since registering a second channel with
					// the same name throws.
					bool channelExists = false;

					int numHosts = ChannelServices.RegisteredChannels.GetLength(0);

					try
					{
						for (int i = 0; i < numHosts; i++)
						{
							if (ChannelServices.RegisteredChannels[i].ChannelName.ToUpper().Equals("TCP"))
							{
								channelExists = true;
								break;
							}
						}
					}
					catch
					{

					}

					if (! channelExists)
					{
						ChannelServices.RegisterChannel(new TcpClientChannel());
					}

					// A port from configuration that is missing or not numeric leaves -1, which
					// falls back to 9932.
					int channelPort = -1;

					try
					{
						string tcpPort = ConfigurationSettings.AppSettings["Rule Server Channel"];
						channelPort = Int32.Parse(tcpPort);
					}
					catch
					{
					}

					if (channelPort < 0)
					{
						channelPort = 9932;
					}

					MetaDataRuleServer m = null;

					try
					{
						// GetObject only builds a proxy; IsObjectValid forces a round trip. On
						// failure, a local instance that reads the XML file itself is returned
						// instead.
						m = (MetaDataRuleServer)Activator.GetObject(typeof(MetaDataRuleServer), "tcp://localhost:" + channelPort.ToString() + "/MetaDataRuleServer");
						m.IsObjectValid();
					}
					catch
					{
						m = null;
					}

					if (m == null)
					{
						m = new MetaDataRuleServer();
					}

					return m;

				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting new instance of meta data rule server class", e);
				throw e;
			}

		}

	}
}
