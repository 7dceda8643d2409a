// Stand-in for the Outlook object model: what every item shares. An item keeps its values in the
// file "<EntryID>.item" in its folder's directory (see Store.cs): the class name on the first line,
// then one "Name=value" line a value. Save writes it there (a new item goes to the default folder
// of its type), and Display shows the item's values in a plain window.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace Microsoft.Office.Interop.Outlook.StandIn
{
	public abstract class StoreItem
	{
		/// <summary>The date Outlook gives a date that is not set.</summary>
		internal static readonly DateTime None = new DateTime(4501, 1, 1);
		private readonly Dictionary<string, object> values = new Dictionary<string, object>();
		private readonly OlObjectClass itemClass;
		private bool saved;
		internal ApplicationClass App;
		internal string FolderPath;

		protected StoreItem(OlObjectClass itemClass, string messageClass)
		{
			this.itemClass = itemClass;
			values["MessageClass"] = messageClass;
		}

		protected T Get<T>([CallerMemberName] string name = null)
		{
			object value;
			if (values.TryGetValue(name, out value))
			{
				return (T)value;
			}
			if (typeof(T) == typeof(string))
			{
				return (T)(object)"";
			}
			return typeof(T) == typeof(DateTime) ? (T)(object)None : default(T);
		}

		protected void Set(object value, [CallerMemberName] string name = null)
		{
			values[name] = value;
			saved = false;
		}

		internal string GetList(string name)
		{
			return Get<string>(name);
		}

		internal void AddToList(string name, string line)
		{
			string list = Get<string>(name);
			Set(list.Length == 0 ? line : list + "\n" + line, name);
		}

		public OlObjectClass Class { get { return itemClass; } }
		public string EntryID { get { return Get<string>(); } }
		public string MessageClass { get { return Get<string>(); } set { Set(value); } }
		public string Subject { get { return Get<string>(); } set { Set(value); } }
		public string Body { get { return Get<string>(); } set { Set(value); } }
		public string Categories { get { return Get<string>(); } set { Set(value); } }
		public DateTime CreationTime { get { return Get<DateTime>(); } }
		public DateTime LastModificationTime { get { return Get<DateTime>(); } }
		public bool Saved { get { return saved; } }
		public int Size { get { return EntryID.Length == 0 ? 0 : (int)new FileInfo(FileName).Length; } }
		public object Parent { get { return new MAPIFolder(App, FolderPath); } }
		public Attachments Attachments { get { return new Attachments(this); } }
		public Links Links { get { return new Links(this); } }

		private string FileName { get { return Path.Combine(FolderPath, EntryID + ".item"); } }

		public void Save()
		{
			DateTime now = DateTime.Now;
			if (EntryID.Length == 0)
			{
				values["EntryID"] = Store.NewId();
				values["CreationTime"] = now;
			}
			values["LastModificationTime"] = now;
			StringBuilder text = new StringBuilder(GetType().Name + "\n");
			foreach (KeyValuePair<string, object> value in values)
			{
				string valueText = value.Value is DateTime ? ((DateTime)value.Value).ToString("o") : Convert.ToString(value.Value, CultureInfo.InvariantCulture);
				text.Append(value.Key + "=" + valueText.Replace("\\", "\\\\").Replace("\r", "\\r").Replace("\n", "\\n") + "\n");
			}
			File.WriteAllText(FileName, text.ToString());
			saved = true;
		}

		internal static StoreItem Load(ApplicationClass app, string file)
		{
			string[] lines = File.ReadAllLines(file);
			Type type = typeof(StoreItem).Assembly.GetType("Microsoft.Office.Interop.Outlook." + lines[0]);
			StoreItem item = (StoreItem)Activator.CreateInstance(type);
			for (int i = 1; i < lines.Length; i++)
			{
				int separator = lines[i].IndexOf('=');
				string name = lines[i].Substring(0, separator);
				string text = Unescape(lines[i].Substring(separator + 1));
				PropertyInfo property = type.GetProperty(name);
				Type valueType = property == null ? typeof(string) : property.PropertyType;
				item.values[name] = valueType == typeof(DateTime) ? DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind) : Convert.ChangeType(text, valueType, CultureInfo.InvariantCulture);
			}
			item.App = app;
			item.FolderPath = Path.GetDirectoryName(file);
			item.saved = true;
			return item;
		}

		private static string Unescape(string text)
		{
			StringBuilder result = new StringBuilder();
			for (int i = 0; i < text.Length; i++)
			{
				if (text[i] == '\\' && i + 1 < text.Length)
				{
					i++;
					result.Append(text[i] == 'n' ? '\n' : text[i] == 'r' ? '\r' : text[i]);
				}
				else
				{
					result.Append(text[i]);
				}
			}
			return result.ToString();
		}

		public void Display(object modal)
		{
			StringBuilder text = new StringBuilder();
			SortedDictionary<string, object> sorted = new SortedDictionary<string, object>(values);
			sorted.Remove("LinkList");
			sorted.Remove("AttachmentList");
			foreach (KeyValuePair<string, object> value in sorted)
			{
				text.Append(value.Key + ": " + value.Value + "\r\n");
			}
			for (int i = 1; i <= Attachments.Count; i++)
			{
				text.Append("Attachment: " + Attachments.Item(i).DisplayName + "\r\n");
			}
			foreach (string link in GetList("LinkList").Split(new char[] { '\n' }, StringSplitOptions.RemoveEmptyEntries))
			{
				text.Append("Link: " + link.Substring(link.IndexOf('\t') + 1) + "\r\n");
			}
			Form window = new Form();
			window.Text = Subject.Length > 0 ? Subject : MessageClass;
			TextBox box = new TextBox();
			box.Multiline = true;
			box.ReadOnly = true;
			box.ScrollBars = ScrollBars.Both;
			box.Dock = DockStyle.Fill;
			box.Text = text.ToString();
			window.Controls.Add(box);
			if (modal is bool && (bool)modal)
			{
				window.ShowDialog();
			}
			else
			{
				window.Show();
			}
		}
	}

	/// <summary>What every item but a note has.</summary>
	public abstract class OfficeItem : StoreItem
	{
		protected OfficeItem(OlObjectClass itemClass, string messageClass) : base(itemClass, messageClass) {}

		public string BillingInformation { get { return Get<string>(); } set { Set(value); } }
		public string Companies { get { return Get<string>(); } set { Set(value); } }
		public string ConversationIndex { get { return Get<string>(); } set { Set(value); } }
		public string ConversationTopic { get { return Get<string>(); } set { Set(value); } }
		public int Importance { get { return Get<int>(); } set { Set(value); } }
		public string Mileage { get { return Get<string>(); } set { Set(value); } }
		public bool NoAging { get { return Get<bool>(); } set { Set(value); } }
		public int OutlookInternalVersion { get { return Get<int>(); } set { Set(value); } }
		public string OutlookVersion { get { return Get<string>(); } set { Set(value); } }
		public int Sensitivity { get { return Get<int>(); } set { Set(value); } }
		public bool UnRead { get { return Get<bool>(); } set { Set(value); } }
	}
}
