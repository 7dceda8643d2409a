/*
 * Applies merge and synonym rules to one database's indexes, using the rule server to find which
 * attributes relate to a given one. Every lookup is by attribute name against the database, and
 * only ids from the database reach its index-rewriting calls. A rule whose attributes are missing
 * from this database is skipped and counts as zero. Each public method returns the number of
 * indexes the database reports as modified, and errors are passed to ExceptionHandler and then
 * rethrown.
 */
using System;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Applies merge and synonym rules to the indexes of a meta database.
	/// </summary>
	public class MetaDataRuleEnforcer
	{
		/// <summary>
		/// Both references are set once, in the constructor, which rejects null for either, so
		/// later methods use them without null checks.
		/// </summary>
		private MetaDatabase db;
		private MetaDataRuleServer server;

		public MetaDataRuleEnforcer(MetaDatabase database, MetaDataRuleServer ruleServer)
		{
			try
			{
				if (database == null)
				{
					throw new ArgumentNullException("database");
				}
				if (ruleServer == null)
				{
					throw new ArgumentNullException("ruleServer");
				}

				db = database;
				server = ruleServer;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing meta data rules", ex);
				throw ex;
			}
		}
		#region Rule Application Methods
		public int ApplyMergeRule(MetaDataMergeRule mergeRule)
		{
			try
			{
				MetaDataAttr mergedAttr = db.GetAttrByName(mergeRule.MergedAttrName);
				MetaDataAttr targetAttr = db.GetAttrByName(mergeRule.TargetAttrName);
				// If either name from the rule is absent from this database, nothing changes and 0
				// is returned.
				if (mergedAttr != null && targetAttr != null)
				{
					return db.FindAndReplaceAttrInIndexes(mergedAttr.AttrId, targetAttr.AttrId);
				}
				else
				{
					//Rule is not applicable to current db. Do not need to apply it.
					return 0;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error applying merge rule", ex);
				throw ex;
			}
		}

		public int ApplyMergeRuleByAttr(string oldAttrName)
		{
			try
			{
				// A null or empty name throws ArgumentNullException, which the catch below also
				// hands to the handler before rethrowing.
				if (oldAttrName == null || oldAttrName.Length == 0)
				{
					throw new ArgumentNullException("oldAttrName");
				}
				MetaDataAttr mergedAttr = db.GetAttrByName(oldAttrName);
				if (mergedAttr == null)
				{
					//This db does not have indexes with "merged" attr. Do not need to apply.
					return 0;
				}
				// The server resolves the merge target from its rules; null means no merge rule
				// names this attribute.
				MetaDataAttr targetAttr = server.GetAttrByMergeAttr(oldAttrName);
				if (targetAttr == null)
				{
					//Rule is not applicable to any dbs so do not need to apply.
					return 0;
				}
				// Looks the target up again by name in this database, so the id passed to
				// FindAndReplaceAttrInIndexes belongs to this database; only the name is taken
				// from the server's attribute.
				targetAttr = db.GetAttrByName(targetAttr.AttrName);
				
				if (targetAttr == null)
				{
					//target does not exist in current db.
					return 0;
				}		
				else
					return db.FindAndReplaceAttrInIndexes(mergedAttr.AttrId, targetAttr.AttrId);
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error applying merge rule ", ex);
				throw ex;
			}
		}

		public int AddSynonymstoIndexesWithAttr(string attrName)
		{
			try
			{
				if (attrName == null || attrName.Length == 0)
				{
					throw new ArgumentNullException("attrName");
				}

				MetaDataAttr attrMain = db.GetAttrByName(attrName);
				if (attrMain == null)
				{
					return 0;
				}

				// Each synonym from the server is matched by name in this database and skipped if
				// absent; the counts from each copy are summed, and a null array gives 0.
				MetaDataAttr[] synonyms = server.GetSynonymsForAttr(attrName);
				int numIndexesModified = 0;
				if (synonyms != null)
				{
					foreach(MetaDataAttr sAttr in synonyms)
					{
						MetaDataAttr attrSynonym = db.GetAttrByName(sAttr.AttrName);
						if (attrSynonym == null)
						{
							continue;
						}
						// The main attribute's id goes first and the synonym's second, the same
						// order ApplySynonymToIndexes uses for the rule's target and synonym.
						numIndexesModified += db.CopyAttrToIndexes(attrMain.AttrId, attrSynonym.AttrId);
					}
				}

				return numIndexesModified;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error applying synonym rule ", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Uses only the rule passed in, without asking the server, and returns 0 when either
		/// attribute is missing from this database.
		/// </summary>
		public int ApplySynonymToIndexes(MetaDataSynonymRule synonymRule)
		{
			try
			{
				MetaDataAttr synonymAttr = db.GetAttrByName(synonymRule.SynonymAttrName);
				MetaDataAttr targetAttr = db.GetAttrByName(synonymRule.TargetAttrName);
				if (synonymAttr == null || targetAttr == null)
				{
					return 0;
				}
				return db.CopyAttrToIndexes(targetAttr.AttrId, synonymAttr.AttrId);
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error applying synonym rule ", ex);
				throw ex;
			}
		}

		public int ApplyAllRulesByAttr(string attrName)
		{
			try
			{
				// Merge runs before the synonym step, and a null or empty name throws from the
				// merge step, so the synonym step is never reached. The result is the sum of both
				// counts: for example, 3 indexes rewritten by the merge plus 2 by synonym copies
				// gives 5.
				int numIndexesModified = 0;
				//apply merge rule
				numIndexesModified += ApplyMergeRuleByAttr(attrName);
				//apply synonym rule
				numIndexesModified += AddSynonymstoIndexesWithAttr(attrName);
			
				return numIndexesModified;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error applying all rules by attr", ex);
				throw ex;
			}
		}
		#endregion
	}
}
