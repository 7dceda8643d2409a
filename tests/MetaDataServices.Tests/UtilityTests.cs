using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Windows.Forms;
using MetaDataServices;
using Xunit;

namespace MetaDataServices.Tests
{
	public class UtilityTests
	{
		// The scanners rebuild a sender's name as "Last, First" from NormalizeName, whichever way
		// it was written.
		[Theory]
		[InlineData("Smith, John")]
		[InlineData("John Smith")]
		public void NormalizeNameSplitsBothWaysOfWritingAName(string name)
		{
			MetaUtilityLibrary.NormalName normalName = MetaUtilityLibrary.NormalizeName(name, true);

			Assert.Equal("John", normalName.FirstName);
			Assert.Equal("Smith", normalName.LastName);
			Assert.Equal("Smith, John", normalName.FullName);
			Assert.Equal("John Smith", MetaUtilityLibrary.NormalizeName(name, false).FullName);
		}

		// The wizard stores the checked groups ("Pictures", "Office" …) and the folder creator
		// names its file-group folders after them ("picture" …); both must give the extensions the
		// wizard scanned with, keyed the way the scanner looks them up.
		[Fact]
		public void FileGroupNamesGiveTheExtensionsTheWizardScannedWith()
		{
			MetaUtilityLibrary.CommonFileExtensions extensions = new MetaUtilityLibrary.CommonFileExtensions();
			Hashtable wizardFilter = new Hashtable();
			extensions.GetCommonPictureExtensions(wizardFilter);
			extensions.GetMicrosoftOfficeExtensions(wizardFilter);

			Hashtable fromNames = extensions.GetExtensionsFromGroupNames(new string[] {"Pictures", "office"});
			Assert.Equal(wizardFilter.Count, fromNames.Count);
			foreach (DictionaryEntry entry in wizardFilter)
			{
				Assert.True(fromNames.Contains(entry.Key));
			}
			Assert.True(fromNames.Contains(new FileInfo("holiday.Jpg").Extension.ToUpper()));
			Assert.Equal(wizardFilter.Count, extensions.GetExtensionsFromGroupNames(new string[] {"picture", "OFFICE"}).Count);

			Hashtable allKnown = extensions.GetAllKnownExtensions();
			Assert.True(allKnown.Contains(".ZIP") && allKnown.Contains(".MP3") && allKnown.Contains(".DOC"));
			Assert.True(allKnown.Count > wizardFilter.Count);
			Assert.True(extensions.GetContentScanningExtenstions().Contains(".TXT"));
			Assert.Empty(extensions.GetExtensionsFromGroupNames(new string[] {"act"}));
		}

		// Index codes are the base-32 form of an MD5 digest (RFC 4648 alphabet, no padding).
		[Fact]
		public void ToBase32StringEncodesFiveBitsPerCharacter()
		{
			Assert.Equal("MY", MetaUtilityLibrary.ToBase32String(Encoding.ASCII.GetBytes("f")));
			Assert.Equal("MZXW6YTBOI", MetaUtilityLibrary.ToBase32String(Encoding.ASCII.GetBytes("foobar")));
			Assert.Equal(26, MetaUtilityLibrary.ToBase32String(new byte[16]).Length);
		}

		// Column sort of the lists: sizes as numbers ("12 KB" after "5 KB"), dates as dates, and
		// a later key only breaks ties.
		[Fact]
		public void ListViewSorterComparesColumnsByTheirType()
		{
			Hashtable columnTypes = new Hashtable();
			columnTypes.Add(0, "STRING");
			columnTypes.Add(1, "NUMERIC");
			columnTypes.Add(2, "DATETIME");
			ListViewItem small = new ListViewItem(new string[] {"b.txt", "5 KB", "2006-03-01"});
			ListViewItem large = new ListViewItem(new string[] {"a.txt", "12 KB", "2005-12-31"});
			ListViewItem sameSize = new ListViewItem(new string[] {"c.txt", "12 KB"});

			ArrayList bySize = new ArrayList();
			bySize.Add(new MetaUtilityLibrary.MetaListViewColumnSort(1, SortOrder.Ascending));
			bySize.Add(new MetaUtilityLibrary.MetaListViewColumnSort(0, SortOrder.Descending));
			MetaUtilityLibrary.MetaListViewSorter sorter = new MetaUtilityLibrary.MetaListViewSorter(bySize, columnTypes);
			Assert.True(sorter.Compare(small, large) < 0);
			Assert.True(sorter.Compare(sameSize, large) < 0);

			ArrayList byDate = new ArrayList();
			byDate.Add(new MetaUtilityLibrary.MetaListViewColumnSort(2, SortOrder.Descending));
			sorter = new MetaUtilityLibrary.MetaListViewSorter(byDate, columnTypes);
			Assert.True(sorter.Compare(small, large) < 0);
			Assert.True(sorter.Compare(large, sameSize) < 0);
		}

		// Main starts the database service and the wizard the listeners; where no such service can
		// be controlled (no service manager under Mono) they return and the program goes on.
		[Fact]
		public void ServicesThatAreNotThereAreSkipped()
		{
			MetaUtilityLibrary.startDatabase("JALROLIO");
			MetaUtilityLibrary.stopListeners();
			MetaUtilityLibrary.setFileListenerAuto();
			MetaUtilityLibrary.startListeners();
			MetaUtilityLibrary.stopOutlookListener();
		}
	}
}
