// Stand-in for the Exception Management Application Block (Microsoft.ApplicationBlocks.ExceptionManagement),
// which no package registry serves: Publish writes the exception out to the trace listeners and standard error.
using System;
using System.Diagnostics;

namespace Microsoft.ApplicationBlocks.ExceptionManagement
{
	public sealed class ExceptionManager
	{
		private ExceptionManager() {}

		public static void Publish(Exception exception)
		{
			string text = DateTime.Now.ToString("s") + " " + exception;
			Trace.WriteLine(text);
			Console.Error.WriteLine(text);
		}
	}
}
