using System;
using System.Data;

namespace MetaDataServices
{
	/// <summary>
	/// Typed DataSet of the preference file (MetaDataPreferences.xml) that MetaDataPref reads and
	/// writes when preferences are not kept in the database: one MdPreference row per preference
	/// and its list entries in PrefList, joined on the preference name.
	/// </summary>
	public class MetaDataPreference : DataSet
	{
		public MetaDataPreference()
		{
			this.DataSetName = "MetaDataPreference";
			MdPreferenceDataTable preferences = new MdPreferenceDataTable();
			PrefListDataTable prefLists = new PrefListDataTable();
			this.Tables.Add(preferences);
			this.Tables.Add(prefLists);
			this.Relations.Add("MdPreference_PrefList", preferences.Columns["Preference"], prefLists.Columns["Preference"], false);
		}

		public class MdPreferenceDataTable : DataTable
		{
			public MdPreferenceDataTable() : base("MdPreference")
			{
				this.Columns.Add("Preference", typeof(string));
				this.Columns.Add("Value", typeof(string));
				this.Columns.Add("PrefType", typeof(string));
			}

			public MdPreferenceRow NewMdPreferenceRow()
			{
				return (MdPreferenceRow)this.NewRow();
			}

			protected override Type GetRowType()
			{
				return typeof(MdPreferenceRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new MdPreferenceRow(builder);
			}
		}

		public class PrefListDataTable : DataTable
		{
			public PrefListDataTable() : base("PrefList")
			{
				foreach (string column in new string[] {"Preference", "PrefListKey", "PrefListValue1", "PrefListValue2", "PrefListValue3", "PrefListValue4", "PrefListValue5"})
				{
					this.Columns.Add(column, typeof(string));
				}
			}

			public PrefListRow NewPrefListRow()
			{
				return (PrefListRow)this.NewRow();
			}

			public void AddPrefListRow(PrefListRow row)
			{
				this.Rows.Add(row);
			}

			protected override Type GetRowType()
			{
				return typeof(PrefListRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new PrefListRow(builder);
			}
		}

		public class MdPreferenceRow : DataRow
		{
			internal MdPreferenceRow(DataRowBuilder builder) : base(builder)
			{
			}

			public string Preference
			{
				get { return GetString(this, "Preference"); }
				set { SetString(this, "Preference", value); }
			}

			public string PrefType
			{
				get { return GetString(this, "PrefType"); }
				set { SetString(this, "PrefType", value); }
			}

			public PrefListRow[] GetPrefListRows()
			{
				return (PrefListRow[])this.GetChildRows("MdPreference_PrefList");
			}
		}

		public class PrefListRow : DataRow
		{
			internal PrefListRow(DataRowBuilder builder) : base(builder)
			{
			}

			public string PrefListKey
			{
				get { return GetString(this, "PrefListKey"); }
				set { SetString(this, "PrefListKey", value); }
			}

			public string PrefListValue1
			{
				get { return GetString(this, "PrefListValue1"); }
				set { SetString(this, "PrefListValue1", value); }
			}

			public string PrefListValue2
			{
				get { return GetString(this, "PrefListValue2"); }
				set { SetString(this, "PrefListValue2", value); }
			}

			public string PrefListValue3
			{
				get { return GetString(this, "PrefListValue3"); }
				set { SetString(this, "PrefListValue3", value); }
			}

			public string PrefListValue4
			{
				get { return GetString(this, "PrefListValue4"); }
				set { SetString(this, "PrefListValue4", value); }
			}

			public string PrefListValue5
			{
				get { return GetString(this, "PrefListValue5"); }
				set { SetString(this, "PrefListValue5", value); }
			}

			public MdPreferenceRow MdPreferenceRow
			{
				get { return (MdPreferenceRow)this.GetParentRow("MdPreference_PrefList"); }
				set { this.SetParentRow(value, this.Table.ParentRelations["MdPreference_PrefList"]); }
			}
		}

		/// <summary>
		/// A null column reads as null, and null is stored as DBNull.
		/// </summary>
		internal static string GetString(DataRow row, string column)
		{
			return row.IsNull(column) ? null : (string)row[column];
		}

		internal static void SetString(DataRow row, string column, string value)
		{
			row[column] = (value == null) ? (object)DBNull.Value : value;
		}
	}
}
