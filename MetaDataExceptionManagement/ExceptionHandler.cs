using System;
using System.IO;
using Microsoft.ApplicationBlocks.ExceptionManagement;

namespace MetaDataExceptionManagement
{
	/// <summary>
	/// Records an error in the program's log file, beside the program, and publishes it.
	/// </summary>
	public class ExceptionHandler
	{
		public static readonly string LogFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Jalrolio.log");

		private static object logLock = new object();

		public static void HandleMethodException(string message, Exception exception)
		{
			try
			{
				lock(logLock)
				{
					File.AppendAllText(LogFile, DateTime.Now.ToString("s") + " " + message + Environment.NewLine
						+ (exception == null ? "" : exception.ToString() + Environment.NewLine));
				}
			}
			catch(Exception)
			{
				// A log that can't be written must not hide the error being handled.
			}
			ExceptionManager.Publish(new ApplicationException(message, exception));
		}
	}

	public delegate void ThreadErrorHandler(object sender, ThreadErrorArgs e);

	public class ThreadErrorArgs : EventArgs
	{
		private string errorMessage;
		private Exception errorException;

		public ThreadErrorArgs(string errorMessage, Exception errorException)
		{
			this.errorMessage = errorMessage;
			this.errorException = errorException;
		}

		public string ErrorMessage
		{
			get { return errorMessage; }
		}

		public Exception ErrorException
		{
			get { return errorException; }
		}
	}
}
