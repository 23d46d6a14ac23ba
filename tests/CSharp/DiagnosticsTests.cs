/*
 * Starts file trace logging on a 3004-character log and checks that startup cut it to 1024
 * characters while keeping its end. It then checks that a trace line written afterwards carries
 * its category between semicolons and its message. The temporary folder is removed at the end.
 */
using System.IO;
using BRAROZO.Torlator.Diagnostics;
using Xunit;

namespace FinApp.Tests
{
    public class DiagnosticsTests
    {
        [Fact]
        public void TraceLoggingWritesToTheFileAndTruncatesItToItsMaximumSize()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string log = Path.Combine(dir, "trace.log");
            File.WriteAllText(log, new string('x', 3000) + "TAIL");

            Logging.StartupLoggingTraceToFile(log, "1");
            string before = File.ReadAllText(log);
            Logging.WriteLine("invoice posted", "Ledger", Logging.Configuration.Trace);
            Logging.ShutdownLoggingTraceToFile();

            Assert.Equal(1024, before.Length);
            Assert.EndsWith("TAIL", before);
            string written = File.ReadAllText(log);
            Assert.Contains(";Ledger;", written);
            Assert.Contains("invoice posted", written);
            Directory.Delete(dir, true);
        }
    }
}
