using System;
using System.IO;
using MetaDataExceptionManagement;
using Xunit;

namespace MetaDataExceptionManagement.Tests
{
	public class ExceptionHandlerTests
	{
		[Fact]
		public void HandleMethodExceptionWritesMessageAndExceptionToTheLogFile()
		{
			string marker = Guid.NewGuid().ToString();
			ExceptionHandler.HandleMethodException("Error scanning " + marker, new InvalidOperationException("inner " + marker));
			ExceptionHandler.HandleMethodException("No exception " + marker, null);

			string log = File.ReadAllText(ExceptionHandler.LogFile);
			Assert.Contains("Error scanning " + marker, log);
			Assert.Contains("System.InvalidOperationException: inner " + marker, log);
			Assert.Contains("No exception " + marker, log);
		}
	}
}
