using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Xml;

namespace MetaDataServices.Tests
{
	/// <summary>
	/// Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port with a fresh data
	/// folder, and stops it again. Integrated Security needs NTLM credentials for gss-ntlmssp: when
	/// NTLM_USER_FILE is not set, a file with one line is made for it.
	/// </summary>
	public sealed class SqlServerStandIn : IDisposable
	{
		private Process process;
		private string dataDir;

		/// <summary>The Server setting that names this stand-in.</summary>
		public string Server { get; private set; }

		public SqlServerStandIn()
		{
			dataDir = Path.Combine(Path.GetTempPath(), "sqlserver-standin-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dataDir);
			if (Environment.GetEnvironmentVariable("NTLM_USER_FILE") == null)
			{
				string userFile = Path.Combine(Path.GetTempPath(), "sqlserver-standin-ntlm-" + Process.GetCurrentProcess().Id);
				File.WriteAllText(userFile, "LOCAL:tester:any\n");
				Environment.SetEnvironmentVariable("NTLM_USER_FILE", userFile);
			}
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			int port = ((IPEndPoint)probe.LocalEndpoint).Port;
			probe.Stop();

			string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe");
			ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + exe + "\" \"" + dataDir + "\" " + port);
			start.UseShellExecute = false;
			start.RedirectStandardOutput = true;
			process = Process.Start(start);
			process.StandardOutput.ReadLine(); // "… listening …" once the port is open
			Server = "127.0.0.1," + port + ";Pooling=false";
		}

		/// <summary>
		/// Runs a job the way the program runs: in an application domain of its own, whose
		/// settings (the test project's App.config) name this stand-in as the server, so that
		/// MetaDataPref and MetaDataRuleServer make their one connection per process to it. The job
		/// is given the server; its failure comes back as an exception with the failure's text.
		/// </summary>
		public void Run(Action<string> job)
		{
			XmlDocument settings = new XmlDocument();
			settings.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile);
			((XmlElement)settings.SelectSingleNode("/configuration/appSettings/add[@key='Server']")).SetAttribute("value", Server);
			// The SMTP server of the mail tests listens on a free loopback port, which the settings name.
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			((XmlElement)settings.SelectSingleNode("/configuration/appSettings/add[@key='SmtpServerPort']")).SetAttribute("value", ((IPEndPoint)probe.LocalEndpoint).Port.ToString());
			probe.Stop();
			string configFile = Path.Combine(dataDir, "settings.config");
			settings.Save(configFile);

			AppDomainSetup setup = new AppDomainSetup();
			setup.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory;
			setup.ConfigurationFile = configFile;
			AppDomain domain = AppDomain.CreateDomain("program", null, setup);
			try
			{
				domain.DoCallBack(new Job(job, Server).Run);
			}
			finally
			{
				// Under Mono an unload that waits for a thread of the program's that doesn't end waits for
				// ever: after two minutes the test run ends, to be run again, rather than hang.
				Exception failed = null;
				System.Threading.Thread unload = new System.Threading.Thread(delegate()
				{
					try { AppDomain.Unload(domain); }
					catch (Exception e) { failed = e; }
				});
				unload.Start();
				if (!unload.Join(TimeSpan.FromMinutes(2)))
					Environment.FailFast("The program's application domain did not unload within two minutes.");
				if (failed != null)
					throw failed;
			}
		}

		[Serializable]
		private class Job
		{
			private Action<string> body;
			private string server;

			public Job(Action<string> body, string server)
			{
				this.body = body;
				this.server = server;
			}

			public void Run()
			{
				try
				{
					body(server);
				}
				catch (Exception e)
				{
					throw new Exception(e.ToString());
				}
			}
		}

		public void Dispose()
		{
			process.Kill();
			process.WaitForExit();
			Directory.Delete(dataDir, true);
		}
	}
}
