/*
 * Defines serializable rule objects that tie a source attribute to a target attribute, each with a
 * rule kind and an index. The base class keeps names, ids and parsed AttrTypes values in protected
 * fields. The merge, synonym and delete subclasses expose those source fields under their own
 * property names and fix the rule kind in their constructors. Constructors are internal, so rules
 * are built inside this assembly, and a construction failure is passed to ExceptionHandler and
 * then rethrown.
 */
using System;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Base class for meta data rules linking a source attr to a target attr.
	/// </summary>
	[Serializable]
	public class MetaDataRule
	{
		/// <summary>
		/// Shared storage for every rule kind; subclass properties such as MergedAttrName read and
		/// write these same fields, so setting an alias also changes the base SourceAttr
		/// properties.
		/// </summary>
		protected string sourceName;
		protected string sourceId;
		protected MetaDataAttr.AttrTypes sourceType;
		protected string targetName;
		protected string targetId;
		protected MetaDataAttr.AttrTypes targetType;
		protected MetaDataRuleTypes ruleType;
		/// <summary>
		/// Position of the rule, stored as given; nothing here checks its range or uniqueness.
		/// </summary>
		protected int index;

		public int RuleIndex
		{
			set {index = value;}
			get {return index;}
		}
		public MetaDataRuleTypes RuleType
		{
			set {ruleType = value;}
			get {return ruleType;}
		}
		public string SourceAttrName
		{
			set{sourceName = value;}
			get {return sourceName;}
		}
		public string SourceAttrId
		{
			set {sourceId = value;}
			get {return sourceId;}
		}
		public MetaDataAttr.AttrTypes SourceAttrType
		{
			set {sourceType = value;}
			get {return sourceType;}
		}
		public string TargetAttrName
		{
			set{targetName = value;}
			get {return targetName;}
		}
		public string TargetAttrId
		{
			set {targetId = value;}
			get {return targetId;}
		}
		public MetaDataAttr.AttrTypes TargetAttrType
		{
			set {targetType = value;}
			get {return targetType;}
		}

		/// <summary>
		/// Names and ids are stored without checks and may be null; only the two type strings are
		/// validated, and ruleType is assigned last, after both parses succeed.
		/// </summary>
		internal MetaDataRule(string sourceAttrName, string sourceAttrId, string sourceAttrType, string targetAttrName, string targetAttrId, string targetAttrType, MetaDataRuleTypes metaDataRuleType, int ruleIndex)
		{
			try
			{
				// initialize object properties
				sourceName = sourceAttrName;
				sourceId = sourceAttrId;
				targetName = targetAttrName;
				targetId = targetAttrId;
				index = ruleIndex;

				// sourceType still holds its default value here, so GetType() just yields the
				// AttrTypes enum type. IsDefined on a string needs an exact, case-sensitive match
				// of a member name, so a lowercase spelling of a defined name is rejected before
				// the case-insensitive Parse is reached, and so is a numeric string.
				if (Enum.IsDefined(sourceType.GetType(),sourceAttrType))
				{
					sourceType = (MetaDataAttr.AttrTypes)Enum.Parse(sourceType.GetType(), sourceAttrType, true);
				}
				else
				{
					// The type string is passed as the parameter-name argument, so the bad value
					// appears in the exception where a parameter name would.
					throw new ArgumentOutOfRangeException(sourceAttrType, "String value for source attr type is not a defined AttrTypes value");
				}
				if (Enum.IsDefined(targetType.GetType(), targetAttrType))
				{
					targetType = (MetaDataAttr.AttrTypes)Enum.Parse(targetType.GetType(), targetAttrType, true);
				}
				else
				{
					throw new ArgumentOutOfRangeException(targetAttrType, "String value for target attr type is not a defined AttrTypes value");
				}
				ruleType = metaDataRuleType;
			}
			catch(Exception ex)
			{
				// Passes the failure to the shared handler first, then rethrows, so the caller
				// still receives the exception.
				ExceptionHandler.HandleMethodException("Error creating new meta data rule object", ex);
				throw ex;
			}
		}
	}

	/// <summary>
	/// Merge rule: the MergedAttr properties alias the base source fields, and the rule kind is
	/// fixed to Merge; the enforcer swaps the merged attribute's id for the target's in indexes.
	/// </summary>
	[Serializable]
    public class MetaDataMergeRule : MetaDataRule
	{
		public string MergedAttrName
		{
			set{sourceName = value;}
			get {return sourceName;}
		}
		public string MergedAttrId
		{
			set {sourceId = value;}
			get {return sourceId;}
		}
		public MetaDataAttr.AttrTypes MergedAttrType
		{
			set {sourceType = value;}
			get {return sourceType;}
		}
		private string SourceAttrName;
		private string SourceAttrId;
		private MetaDataAttr.AttrTypes SourceAttrType;

		internal MetaDataMergeRule(string sourceAttrName, string sourceAttrId, string sourceAttrType, string targetAttrName, string targetAttrId, string targetAttrType, int ruleIndex)
			:base(sourceAttrName, sourceAttrId, sourceAttrType, targetAttrName, targetAttrId, targetAttrType, MetaDataRuleTypes.Merge, ruleIndex){}
	}

	/// <summary>
	/// Synonym rule: the SynonymAttr properties alias the base source fields, and the rule kind is
	/// fixed to Synonym.
	/// </summary>
	[Serializable]
	public class MetaDataSynonymRule : MetaDataRule
	{
		public string SynonymAttrName
		{
			set{sourceName = value;}
			get {return sourceName;}
		}
		public string SynonymAttrId
		{
			set {sourceId = value;}
			get {return sourceId;}
		}
		public MetaDataAttr.AttrTypes SynonymAttrType
		{
			set {sourceType = value;}
			get {return sourceType;}
		}
		private string SourceAttrName;
		private string SourceAttrId;
		private MetaDataAttr.AttrTypes SourceAttrType;

		internal MetaDataSynonymRule(string synonymAttrName, string synonymAttrId, string synonymAttrType, string targetAttrName, string targetAttrId, string targetAttrType, int ruleIndex)
			:base(synonymAttrName, synonymAttrId, synonymAttrType, targetAttrName, targetAttrId, targetAttrType, MetaDataRuleTypes.Synonym, ruleIndex){}
	}

	/// <summary>
	/// Delete rule: it names only the deleted attribute, held in the source fields through the
	/// DeletedAttr properties, and has no target.
	/// </summary>
	[Serializable]
	public class MetaDataDeleteRule : MetaDataRule
	{
		public string DeletedAttrName
		{
			set{sourceName = value;}
			get {return sourceName;}
		}
		public string DeletedAttrId
		{
			set {sourceId = value;}
			get {return sourceId;}
		}
		public MetaDataAttr.AttrTypes DeletedAttrType
		{
			set {sourceType = value;}
			get {return sourceType;}
		}
		private string SourceAttrName;
		private string SourceAttrId;
		private MetaDataAttr.AttrTypes SourceAttrType;
		private string TargetAttrName;
		private string TargetAttrId;
		private MetaDataAttr.AttrTypes TargetAttrType;

		/// <summary>
		/// Target name and id are null and the target type is parsed from the string None, so
		/// AttrTypes must define a member named exactly None or every delete rule fails to
		/// construct.
		/// </summary>
		internal MetaDataDeleteRule(string deletedAttrName, string deletedAttrId, string deletedAttrType, int ruleIndex)
			:base(deletedAttrName, deletedAttrId, deletedAttrType, null, null, "None", MetaDataRuleTypes.Delete, ruleIndex){}
	}
}
