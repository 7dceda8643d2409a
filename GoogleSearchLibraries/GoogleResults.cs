using System;
using System.Data;

namespace GoogleSearchLibraries
{
	/// <summary>
	/// Typed DataSet of desktop search results: one table, GoogleResult, one row per hit. The
	/// grid maps ResultIcon, ResultTitle, ResultSource, ResultDate and, last, ResultDescription
	/// (its preview column); ResultUrl and ResultType stay unshown.
	/// </summary>
	public class GoogleResults : DataSet
	{
		private GoogleResultDataTable tableGoogleResult;

		public GoogleResults()
		{
			DataSetName = "GoogleResults";
			tableGoogleResult = new GoogleResultDataTable();
			Tables.Add(tableGoogleResult);
		}

		public GoogleResultDataTable GoogleResult
		{
			get { return tableGoogleResult; }
		}

		public class GoogleResultDataTable : DataTable
		{
			public GoogleResultDataTable() : base("GoogleResult")
			{
				Columns.Add("ResultIcon", typeof(int));
				Columns.Add("ResultTitle", typeof(string));
				Columns.Add("ResultSource", typeof(string));
				Columns.Add("ResultDate", typeof(DateTime));
				Columns.Add("ResultDescription", typeof(string));
				Columns.Add("ResultUrl", typeof(string));
				Columns.Add("ResultType", typeof(int));
			}

			public GoogleResultRow NewGoogleResultRow()
			{
				return (GoogleResultRow)NewRow();
			}

			public void AddGoogleResultRow(GoogleResultRow row)
			{
				Rows.Add(row);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new GoogleResultRow(builder);
			}

			protected override Type GetRowType()
			{
				return typeof(GoogleResultRow);
			}
		}

		public class GoogleResultRow : DataRow
		{
			internal GoogleResultRow(DataRowBuilder builder) : base(builder)
			{
			}

			public string ResultTitle
			{
				get { return (string)this["ResultTitle"]; }
				set { this["ResultTitle"] = value; }
			}

			public string ResultUrl
			{
				get { return (string)this["ResultUrl"]; }
				set { this["ResultUrl"] = value; }
			}

			public string ResultSource
			{
				get { return (string)this["ResultSource"]; }
				set { this["ResultSource"] = value; }
			}

			public string ResultDescription
			{
				get { return (string)this["ResultDescription"]; }
				set { this["ResultDescription"] = value; }
			}

			public int ResultType
			{
				get { return (int)this["ResultType"]; }
				set { this["ResultType"] = value; }
			}

			public int ResultIcon
			{
				get { return (int)this["ResultIcon"]; }
				set { this["ResultIcon"] = value; }
			}

			public DateTime ResultDate
			{
				get { return (DateTime)this["ResultDate"]; }
				set { this["ResultDate"] = value; }
			}
		}
	}
}
