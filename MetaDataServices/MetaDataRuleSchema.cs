using System;
using System.Data;

namespace MetaDataServices
{
	/// <summary>
	/// Typed DataSet of the rule file (MetaDataRules.xml) that MetaDataRuleServer reads and
	/// writes when rules are not kept in the database: the synonym and the merge rules.
	/// </summary>
	public class MetaDataRuleSchema : DataSet
	{
		public MetaDataRuleSchema()
		{
			this.DataSetName = "MetaDataRuleSchema";
			this.Tables.Add(new SynonymRuleDataTable());
			this.Tables.Add(new MergeRuleDataTable());
		}

		public class SynonymRuleDataTable : DataTable
		{
			public SynonymRuleDataTable() : base("SynonymRule")
			{
				foreach (string column in new string[] {"SynonymAttr", "SynonymAttrId", "SynonymAttrType", "TargetAttr", "TargetAttrId", "TargetAttrType", "RuleName"})
				{
					this.Columns.Add(column, typeof(string));
				}
			}

			protected override Type GetRowType()
			{
				return typeof(SynonymRuleRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new SynonymRuleRow(builder);
			}
		}

		public class MergeRuleDataTable : DataTable
		{
			public MergeRuleDataTable() : base("MergeRule")
			{
				foreach (string column in new string[] {"MergedAttr", "MergedAttrId", "MergedAttrType", "TargetAttr", "TargetAttrId", "TargetAttrType", "RuleName"})
				{
					this.Columns.Add(column, typeof(string));
				}
			}
		}

		public class SynonymRuleRow : DataRow
		{
			internal SynonymRuleRow(DataRowBuilder builder) : base(builder)
			{
			}

			public string SynonymAttr
			{
				get { return (string)this["SynonymAttr"]; }
			}

			public string SynonymAttrId
			{
				get { return (string)this["SynonymAttrId"]; }
			}

			public string SynonymAttrType
			{
				get { return (string)this["SynonymAttrType"]; }
			}

			public string TargetAttr
			{
				get { return (string)this["TargetAttr"]; }
			}

			public string TargetAttrId
			{
				get { return (string)this["TargetAttrId"]; }
			}

			public string TargetAttrType
			{
				get { return (string)this["TargetAttrType"]; }
			}
		}
	}
}
