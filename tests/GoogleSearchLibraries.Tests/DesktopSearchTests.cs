using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using GoogleSearchLibraries;
using Xunit;

namespace GoogleSearchLibraries.Tests
{
	public class DesktopSearchTests : IDisposable
	{
		private string folder = Path.Combine(Path.GetTempPath(), "DesktopSearch" + Guid.NewGuid().ToString("N"));
		private ArrayList before = Ids();

		public DesktopSearchTests()
		{
			Directory.CreateDirectory(Path.Combine(folder, "Projects"));
			File.WriteAllText(Path.Combine(folder, "budget.txt"), "The quarterly budget report for Acme.");
			File.WriteAllText(Path.Combine(folder, "Projects", "minutes.doc"), "Minutes: the Acme budget was approved.");
			File.WriteAllText(Path.Combine(folder, "Projects", "acme budget.xls"), "1;2;3");
			File.WriteAllText(Path.Combine(folder, "holiday.txt"), "Photos from the beach.");
			File.SetLastWriteTime(Path.Combine(folder, "budget.txt"), new DateTime(2005, 3, 1, 9, 30, 0));
		}

		public void Dispose()
		{
			StopServers();
			Directory.Delete(folder, true);
		}

		// Ends the servers this test started, found by the name the search library looks for.
		private void StopServers()
		{
			foreach (Process server in Process.GetProcessesByName("GoogleDesktop"))
			{
				if (!before.Contains(server.Id))
					server.Kill();
			}
			for (int wait = 0; wait < 100 && Ids().Count > before.Count; wait++)
				System.Threading.Thread.Sleep(100);
		}

		private static ArrayList Ids()
		{
			ArrayList ids = new ArrayList();
			foreach (Process server in Process.GetProcessesByName("GoogleDesktop"))
				ids.Add(server.Id);
			return ids;
		}

		private void StartServer()
		{
			ProcessStartInfo start = new ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GoogleDesktop.exe"), "\"" + folder + "\"");
			start.UseShellExecute = false;
			start.RedirectStandardOutput = true;
			// The server writes its registry values before it prints where it listens.
			Assert.StartsWith("Searching", Process.Start(start).StandardOutput.ReadLine());
		}

		// Desktop search pane: the search as GoogleListViewHandler runs it, page by page.
		[Fact]
		public void SearchReturnsTheMatchingFilesPageByPage()
		{
			StartServer();
			Assert.True(GoogleSearch.IsGoogleRunning());
			GoogleSearch search = new GoogleSearch(null);
			Assert.Equal(GoogleVersion.APIVersion, search.googleVersion);

			GoogleResultSet resultSet = search.CreateSearch("acme budget");
			resultSet.NumberOfResultsPerPage = 2;
			bool idExpired = false;
			GoogleSearchResult[] first = resultSet.MoveNextPage(ref idExpired);
			GoogleSearchResult[] second = resultSet.MoveNextPage(ref idExpired);
			Assert.Null(resultSet.MoveNextPage(ref idExpired));
			Assert.False(idExpired);
			Assert.Equal(2, first.Length);
			Assert.Single(second);

			Hashtable byTitle = new Hashtable();
			foreach (GoogleSearchResult result in first)
				byTitle[result.ResultTitle] = result;
			byTitle[second[0].ResultTitle] = second[0];
			GoogleSearchResult budget = (GoogleSearchResult)byTitle["budget.txt"];
			Assert.Equal(Path.Combine(folder, "budget.txt"), budget.ResultUrl);
			Assert.Equal(GoogleSearchResultType.File, budget.ResultType);
			Assert.Contains("<b>budget</b>", budget.ResultDescription);
			Assert.Equal(new DateTime(2005, 3, 1, 9, 30, 0), DateTime.Parse(budget.ResultDate));
			Assert.Equal(GoogleSearchResultType.WordFile, ((GoogleSearchResult)byTitle["minutes.doc"]).ResultType);
			Assert.Equal(GoogleSearchResultType.ExcelFile, ((GoogleSearchResult)byTitle["acme budget.xls"]).ResultType);

			GoogleResultSet none = search.CreateSearch("zebra");
			Assert.Empty(none.MoveNextPage(ref idExpired));
			Assert.Null(none.MoveNextPage(ref idExpired));

			// An ampersand in the search text stays part of the query.
			File.WriteAllText(Path.Combine(folder, "order.txt"), "Order from Smith & Sons.");
			File.WriteAllText(Path.Combine(folder, "letter.txt"), "Letter to Mr Smith.");
			Assert.Equal("order.txt", Assert.Single(search.CreateSearch("Smith & Sons").MoveNextPage(ref idExpired)).ResultTitle);
		}

		// The pane starts the server when IsGoogleRunning finds none.
		[Fact]
		public void StartGoogleDesktopStartsTheServerIsGoogleRunningFinds()
		{
			StartServer();
			StopServers();
			Assert.False(GoogleSearch.IsGoogleRunning());
			GoogleSearch.StartGoogleDesktop();
			for (int wait = 0; wait < 100 && !GoogleSearch.IsGoogleRunning(); wait++)
				System.Threading.Thread.Sleep(100);
			Assert.True(GoogleSearch.IsGoogleRunning());
		}

		// Open a result and drag it: a file result's id is its path, and Open hands it to
		// the shell, which runs an executable file.
		[Fact]
		public void OpenAndGetIdOfAFileResult()
		{
			string marker = Path.Combine(folder, "opened");
			string script = Path.Combine(folder, "open-me.sh");
			File.WriteAllText(script, "#!/bin/sh\necho opened > '" + marker + "'\n");
			Process.Start("chmod", "+x \"" + script + "\"").WaitForExit();

			Assert.Equal(script, GoogleSearchResult.GetId(script, GoogleSearchResultType.File));
			Assert.Equal("http://example.org/", GoogleSearchResult.GetId("http://example.org/", GoogleSearchResultType.Web));
			Assert.True(GoogleSearchResult.Open(script, GoogleSearchResultType.File));
			for (int wait = 0; wait < 50 && !File.Exists(marker); wait++)
				System.Threading.Thread.Sleep(100);
			Assert.True(File.Exists(marker));
			Assert.False(GoogleSearchResult.Open(Path.Combine(folder, "gone.sh"), GoogleSearchResultType.File));
		}
	}
}
