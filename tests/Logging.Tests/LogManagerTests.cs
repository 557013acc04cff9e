using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Xunit;

namespace Logging.Tests
{
	[Collection("LogManager")]
	public class LogManagerTests : IDisposable
	{
		private readonly string folder = Path.Combine(Path.GetTempPath(), "logtests_" + Guid.NewGuid().ToString("N"));

		public LogManagerTests()
		{
			Directory.CreateDirectory(folder);
		}

		public void Dispose()
		{
			LogManager.Shutdown();
			try { Directory.Delete(folder, true); } catch { }
		}

		private static string ReadShared(string path)
		{
			using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
			using (StreamReader reader = new StreamReader(stream, Encoding.Unicode))
			{
				return reader.ReadToEnd();
			}
		}

		[Fact]
		public void WritesHeadersAndEntryThenRollsToANewFile()
		{
			Guid correlation = Guid.NewGuid();
			LogManager.Initialize(folder, "diag", new Dictionary<string, string> { { "Product", "Test" } });
			var writer = LogManager.Current;
			writer.WriteError(correlation, "Module", "Method", "first", "second");
			string firstFile = writer.LogFilePath;
			string text = ReadShared(firstFile);
			Assert.Contains("#Product:\tTest", text);
			string entry = text.Split(new[] { Environment.NewLine }, StringSplitOptions.None).Single(l => l.Contains(correlation.ToString()));
			Assert.EndsWith("\tERR\tModule\tMethod\tfirst\tsecond", entry);

			// 25 MB of entries: the file rolls over to a new one named by the next second's time stamp.
			string big = new string('x', 1024 * 1024);
			for (int i = 0; i < 24; i++)
			{
				writer.WriteLine(Guid.Empty, "Module", "Fill", big);
			}
			Assert.Equal(firstFile, writer.LogFilePath);
			Thread.Sleep(1100);
			writer.WriteLine(Guid.Empty, "Module", "Fill", big);
			Assert.NotEqual(firstFile, writer.LogFilePath);
			writer.WriteWarning(correlation, "Module", "After", "rolled");
			string rolled = ReadShared(writer.LogFilePath);
			Assert.Contains("#Product:\tTest", rolled);
			Assert.Contains("\tWRN\tModule\tAfter\trolled", rolled);
		}

		[Fact]
		public void SecondInitializeIsRefused()
		{
			LogManager.Initialize(folder, "diag", new Dictionary<string, string>());
			Assert.Throws<ApplicationException>(() => LogManager.Initialize(folder, "other", new Dictionary<string, string>()));
		}
	}
}
