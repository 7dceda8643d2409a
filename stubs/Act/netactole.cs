// Stand-in for ACT!'s database library netactole (a COM server of the ACT! host program, not to be had):
// DATABASE opens an ACT database kept in a plain XML file given by its path, and hands out its seven
// table objects. The file holds, per table, its fields (id, label, type code) and its records (a
// value per field id; Activity and NoteHistory records name their contact and group, Group records
// their member contacts):
//   <actdatabase><table name="Contact"><field id="1" label="Unique Id" type="13"/>
//     <record><value id="1">C1</value></record></table>
//     <table name="NoteHistory">...<record contact="C1">...</record></table></actdatabase>
using System;
using System.Collections;
using System.Text.RegularExpressions;
using System.Xml;

namespace netactole
{
	public class DATABASE
	{
		private Hashtable tables;
		private bool batchMode;
		private bool locked;
		private int lastError;

		public void Open(string path)
		{
			XmlDocument document = new XmlDocument();
			document.Load(path);
			tables = new Hashtable();
			foreach (XmlElement element in document.DocumentElement.SelectNodes("table"))
			{
				string name = element.GetAttribute("name");
				tables[name] = NewTable(name, element);
			}
		}

		public void Close()
		{
			tables = null;
			batchMode = false;
			locked = false;
		}

		public bool IsOpen { get { return tables != null; } }
		public bool IsOpening { get { return false; } }
		public bool IsInBatchMode { get { return batchMode; } }
		public bool IsLocked { get { return locked; } }
		public int LastError { get { return lastError; } }

		public Contact Contact { get { return (Contact)GetTable("Contact"); } }
		public Table Activity { get { return GetTable("Activity"); } }
		public Table NoteHistory { get { return GetTable("NoteHistory"); } }
		public Table Sales { get { return GetTable("Sales"); } }
		public Table Email { get { return GetTable("Email"); } }
		public Group Group { get { return (Group)GetTable("Group"); } }
		public Table ListTable { get { return GetTable("ListTable"); } }

		private Table GetTable(string name)
		{
			if (tables == null)
				throw new InvalidOperationException("The database is not open");
			Table table = (Table)tables[name];
			if (table == null)
				tables[name] = table = NewTable(name, null);
			return table;
		}

		private static Table NewTable(string name, XmlElement element)
		{
			return name == "Contact" ? new Contact(name, element) : name == "Group" ? new Group(name, element) : new Table(name, element);
		}

		public string GetUniqueId()
		{
			return Guid.NewGuid().ToString("N");
		}

		public bool Lock()
		{
			return Succeeds(IsOpen, -7) && (locked = true);
		}

		public bool Unlock()
		{
			locked = false;
			return true;
		}

		public bool BeginBatchUpdate(short lockMode)
		{
			return Succeeds(IsOpen && (lockMode == 0 || locked), lockMode == 0 ? -7 : -10) && (batchMode = true);
		}

		public bool EndBatchUpdate()
		{
			bool wasBatch = batchMode;
			batchMode = false;
			return Succeeds(wasBatch, -1);
		}

		private bool Succeeds(bool ok, int error)
		{
			lastError = ok ? 0 : error;
			return ok;
		}
	}

	public class Fields
	{
		private ArrayList ids = new ArrayList();
		private Hashtable labels = new Hashtable();
		private Hashtable types = new Hashtable();

		internal void Add(int id, string label, int type)
		{
			ids.Add(id);
			labels[id] = label;
			types[id] = type;
		}

		public string Label(int id)
		{
			return (string)labels[id];
		}

		public int FieldIdAt(int index)
		{
			return index >= 0 && index < ids.Count ? (int)ids[index] : -1;
		}

		public int Type(int id)
		{
			return types.Contains(id) ? (int)types[id] : -1;
		}
	}

	// A table object: the records in the current scope or lookup, and a position among them.
	public class Table
	{
		private string name;
		private Fields fields = new Fields();
		protected ArrayList records = new ArrayList();
		private ArrayList current;
		private int position;
		private string query = "";

		internal Table(string name, XmlElement element)
		{
			this.name = name;
			current = records;
			if (element == null)
				return;
			foreach (XmlElement field in element.SelectNodes("field"))
				fields.Add(int.Parse(field.GetAttribute("id")), field.GetAttribute("label"), field.HasAttribute("type") ? int.Parse(field.GetAttribute("type")) : 1);
			foreach (XmlElement record in element.SelectNodes("record"))
				records.Add(record);
		}

		public string Name { get { return name; } }
		public Fields Fields { get { return fields; } }
		public int RecordCount { get { return current.Count; } }
		public bool IsEOF { get { return position < 0 || position >= current.Count; } }

		public void MoveFirst() { position = 0; }
		public void MoveNext() { position++; }
		public void MovePrevious() { position--; }
		public void MoveLast() { position = current.Count - 1; }

		protected XmlElement Record
		{
			get
			{
				if (IsEOF)
					throw new InvalidOperationException("No current record in " + name);
				return (XmlElement)current[position];
			}
		}

		internal static string Value(XmlElement record, int id)
		{
			XmlNode value = record.SelectSingleNode("value[@id='" + id + "']");
			return value == null ? "" : value.InnerText;
		}

		public void GetDataEx(int[] ids, string[] values)
		{
			XmlElement record = Record;
			for (int i = 0; i < ids.Length && i < values.Length; i++)
				if (ids[i] != 0)
					values[i] = Value(record, ids[i]);
		}

		internal ArrayList Select(Predicate<XmlElement> match)
		{
			ArrayList selected = new ArrayList();
			foreach (XmlElement record in records)
				if (match(record))
					selected.Add(record);
			return selected;
		}

		private void SetCurrent(ArrayList selected)
		{
			current = selected;
			position = 0;
		}

		private static bool Names(XmlElement record, string attribute, string id)
		{
			return Array.IndexOf(record.GetAttribute(attribute).Split(' '), id) >= 0;
		}

		public void ClearContactScope() { SetCurrent(records); }
		public void SetContactScope(string contactId) { SetCurrent(Select(r => Names(r, "contact", contactId))); }
		public void ClearGroupScope() { SetCurrent(records); }
		public void SetGroupScope(string groupId) { SetCurrent(Select(r => Names(r, "group", groupId))); }

		public void LookupKeyword(string keyword)
		{
			SetCurrent(Select(r => r.InnerText.IndexOf(keyword, StringComparison.OrdinalIgnoreCase) >= 0));
		}

		// mode 1 starts a new lookup, 2 adds to the current records, 3 narrows them.
		public void Lookup(int fieldId, string value, int mode)
		{
			ArrayList found = Select(r => Value(r, fieldId).StartsWith(value, StringComparison.OrdinalIgnoreCase));
			if (mode == 2)
			{
				foreach (XmlElement record in current)
					if (!found.Contains(record))
						found.Add(record);
				found.Sort(new RecordOrder(records));
			}
			else if (mode == 3)
				found = Select(r => found.Contains(r) && current.Contains(r));
			SetCurrent(found);
		}

		// A query is a row of terms "label" CONTAINS "text", joined by AND or OR, taken from left to right.
		public string Query
		{
			get { return query; }
			set { query = value == null ? "" : value; }
		}

		public void Execute()
		{
			MatchCollection terms = Regex.Matches(query, "(?:(AND|OR)\\s+)?\"([^\"]*)\"\\s+CONTAINS\\s+\"([^\"]*)\"\\s*", RegexOptions.IgnoreCase);
			SetCurrent(Select(r =>
			{
				bool result = true;
				foreach (Match term in terms)
				{
					int id = -1;
					for (int i = 0; fields.FieldIdAt(i) >= 0; i++)
						if (string.Equals(fields.Label(fields.FieldIdAt(i)), term.Groups[2].Value, StringComparison.OrdinalIgnoreCase))
							id = fields.FieldIdAt(i);
					bool match = id >= 0 && Value(r, id).IndexOf(term.Groups[3].Value, StringComparison.OrdinalIgnoreCase) >= 0;
					result = term.Groups[1].Value.ToUpper() == "OR" ? result || match : result && match;
				}
				return result;
			}));
		}

		private class RecordOrder : IComparer
		{
			private ArrayList order;
			public RecordOrder(ArrayList order) { this.order = order; }
			public int Compare(object x, object y) { return order.IndexOf(x) - order.IndexOf(y); }
		}
	}

	public class Contact : Table
	{
		internal Contact(string name, XmlElement element) : base(name, element) {}
	}

	public class Group : Table
	{
		internal Group(string name, XmlElement element) : base(name, element) {}

		public Members Members { get { return new Members(Record); } }

		public void AddContact(string contactId)
		{
			XmlElement member = Record.OwnerDocument.CreateElement("member");
			member.InnerText = contactId;
			Record.AppendChild(member);
		}

		public void RemoveContact(string contactId)
		{
			foreach (XmlElement member in Record.SelectNodes("member"))
				if (member.InnerText == contactId)
					Record.RemoveChild(member);
		}
	}

	// The member contacts of a group: Data(1) is the member's unique id.
	public class Members
	{
		private XmlNodeList members;
		private int position;

		internal Members(XmlElement group)
		{
			members = group.SelectNodes("member");
		}

		public int RecordCount { get { return members.Count; } }
		public bool IsEOF { get { return position < 0 || position >= members.Count; } }
		public void MoveFirst() { position = 0; }
		public void MoveNext() { position++; }

		public string Data(int fieldId)
		{
			return fieldId == 1 ? members[position].InnerText : "";
		}
	}
}
