// Stand-in for the folders of the Outlook object model (Microsoft.Office.Interop.Outlook): a folder is
// a directory of the store (see Store.cs), its items the "*.item" files in it, in the order they
// were made.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Microsoft.Office.Interop.Outlook.StandIn;

namespace Microsoft.Office.Interop.Outlook
{
	public class MAPIFolder
	{
		private readonly ApplicationClass app;
		private readonly string path;

		internal MAPIFolder(ApplicationClass app, string path)
		{
			this.app = app;
			this.path = path;
		}

		public string Name { get { return Path.GetFileName(path); } }
		public string EntryID { get { return Store.Id(path); } }
		public string StoreID { get { return Store.Id(Path.Combine(Store.Root, path.Substring(Store.Root.Length + 1).Split(Path.DirectorySeparatorChar)[0])); } }
		public OlItemType DefaultItemType { get { return Store.TypeOf(path); } }
		public Folders Folders { get { return new Folders(app, path); } }
		public Items Items { get { return new Items(app, Directory.GetFiles(path, "*.item")); } }
		public Application Application { get { return app; } }

		/// <summary>The folder above, or the namespace above a store.</summary>
		public object Parent
		{
			get { return Path.GetDirectoryName(path) == Store.Root ? (object)app.Session : new MAPIFolder(app, Path.GetDirectoryName(path)); }
		}
	}

	public class Folders
	{
		private readonly ApplicationClass app;
		private readonly string[] paths;

		internal Folders(ApplicationClass app, string path)
		{
			this.app = app;
			paths = path == Store.Root ? Store.Stores() : Directory.GetDirectories(path);
			Array.Sort(paths, StringComparer.Ordinal);
		}

		public int Count { get { return paths.Length; } }
		public MAPIFolder this[object index] { get { return new MAPIFolder(app, paths[(int)index - 1]); } }
	}

	public class Items
	{
		private readonly ApplicationClass app;
		private readonly List<string> files;
		private int current;

		internal Items(ApplicationClass app, IEnumerable<string> files)
		{
			this.app = app;
			this.files = new List<string>(files);
			this.files.Sort(StringComparer.Ordinal);
		}

		public int Count { get { return files.Count; } }
		public object this[object index] { get { return StoreItem.Load(app, files[(int)index - 1]); } }

		/// <summary>The items whose property compares with the value as the filter "[Property] op 'value'" says.</summary>
		public Items Restrict(string filter)
		{
			Match match = Regex.Match(filter, @"^\s*\[(\w+)\]\s*(>=|<=|<>|>|<|=)\s*'(.*)'\s*$");
			if (!match.Success)
			{
				throw new ArgumentException("Cannot parse condition: " + filter);
			}
			List<string> found = new List<string>();
			foreach (string file in files)
			{
				StoreItem item = StoreItem.Load(app, file);
				System.Reflection.PropertyInfo property = item.GetType().GetProperty(match.Groups[1].Value);
				if (property == null)
				{
					continue;
				}
				object value = property.GetValue(item, null);
				int order = value is DateTime ? ((DateTime)value).CompareTo(DateTime.Parse(match.Groups[3].Value, CultureInfo.CurrentCulture))
					: string.Compare(Convert.ToString(value, CultureInfo.InvariantCulture), match.Groups[3].Value, StringComparison.OrdinalIgnoreCase);
				string op = match.Groups[2].Value;
				if (op == "=" ? order == 0 : op == "<>" ? order != 0 : op == ">" ? order > 0 : op == ">=" ? order >= 0 : op == "<" ? order < 0 : order <= 0)
				{
					found.Add(file);
				}
			}
			return new Items(app, found);
		}

		public object GetFirst()
		{
			current = 0;
			return Current();
		}

		public object GetNext()
		{
			current++;
			return Current();
		}

		public object GetPrevious()
		{
			current--;
			return Current();
		}

		public object GetLast()
		{
			current = files.Count - 1;
			return Current();
		}

		private object Current()
		{
			return current >= 0 && current < files.Count ? StoreItem.Load(app, files[current]) : null;
		}
	}
}
