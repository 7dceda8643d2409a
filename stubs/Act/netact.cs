// Stand-in for ACT!'s application library netact (the ACT! host program driven through COM, not to be had):
// the application opens an ACT database file (see netactole.cs), and its contact view is a plain window
// that shows one contact record with the activities and notes/history linked to it.
using System;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using netactole;

namespace netact
{
	public class CActAppObjClass
	{
		private DATABASE database;
		private CAIViews views;

		public void OpenDB(string path)
		{
			database = new DATABASE();
			database.Open(path);
			views = new CAIViews(database);
		}

		public object Views()
		{
			if (views == null)
				throw new InvalidOperationException("No ACT! database is open");
			return views;
		}
	}

	public class CAIViews
	{
		private CAIContactView contactView;

		internal CAIViews(DATABASE database)
		{
			contactView = new CAIContactView(database);
		}

		// View 1 is the contact view, the only one there is.
		public object GetView(short view)
		{
			if (view != 1)
				throw new ArgumentException("No ACT! view " + view);
			return contactView;
		}
	}

	public class CAIContactView
	{
		private DATABASE database;
		private XmlElement contact;
		private Form window;

		internal CAIContactView(DATABASE database)
		{
			this.database = database;
		}

		public void Goto(string contactId)
		{
			ArrayList found = database.Contact.Select(r => Table.Value(r, 1) == contactId);
			if (found.Count == 0)
				throw new ArgumentException("No ACT! contact " + contactId);
			contact = (XmlElement)found[0];
		}

		public void Show(bool visible)
		{
			if (window == null || window.IsDisposed)
			{
				window = new Form();
				window.Width = 600;
				window.Height = 400;
				TextBox text = new TextBox();
				text.Multiline = true;
				text.ReadOnly = true;
				text.ScrollBars = ScrollBars.Both;
				text.Dock = DockStyle.Fill;
				window.Controls.Add(text);
			}
			StringBuilder shown = new StringBuilder();
			Describe(shown, database.Contact, contact);
			string id = Table.Value(contact, 1);
			foreach (Table table in new Table[] { database.Activity, database.NoteHistory })
				foreach (XmlElement record in table.Select(r => Array.IndexOf(r.GetAttribute("contact").Split(' '), id) >= 0))
				{
					shown.Append(Environment.NewLine + table.Name + Environment.NewLine);
					Describe(shown, table, record);
				}
			window.Text = "ACT! - " + id;
			window.Controls[0].Text = shown.ToString();
			window.Visible = visible;
			if (visible)
				window.Activate();
		}

		private static void Describe(StringBuilder shown, Table table, XmlElement record)
		{
			foreach (XmlElement value in record.SelectNodes("value"))
				shown.Append(table.Fields.Label(int.Parse(value.GetAttribute("id"))) + ": " + value.InnerText + Environment.NewLine);
		}
	}
}
