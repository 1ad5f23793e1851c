/*
 * Tests TraceClientBase, which writes trace lines to files in a Logs subfolder: level filtering,
 * zipping when disposed, rolling to a new file by size, copying errors to a shared error log, and
 * writing through a background thread. Each test gets its own GUID-named temp folder, so the
 * file-name patterns only ever see that test's files. Parameters keeps the other TraceParameters
 * arguments the same in every test and varies only the level and the folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Dortarix.Tools.Trace;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class TraceTests
    {
        private static TraceParameters Parameters(string folder, Level level)
        {
            return new TraceParameters(level, false, 0, true, folder, "", -1, 1, 30, 0, null, true, false);
        }

        private static string NewFolder()
        {
            // The "N" format writes the GUID as 32 hex digits without hyphens.
            string folder = Path.Combine(Path.GetTempPath(), "trace-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        [Fact]
        public void WritesLevelledLinesToTheComponentFileAndZipsItOnDispose()
        {
            string folder = NewFolder();
            var trace = new TraceClientBase("comp", Parameters(folder, Level.Info));
            // WriteAll joins its arguments, giving "written 42".
            trace.WriteAll(Level.Info, "written ", 42);
            // Verbose is finer than the Info level set for this client, so the line is filtered
            // out.
            trace.WriteAll(Level.Verbose, "too verbose");
            string logs = Path.Combine(folder, "Logs");
            string log = Directory.GetFiles(logs, "comp.*.log").Single();
            string text = File.ReadAllText(log);
            // Each line carries a one-letter level mark between spaces, " I " for Info.
            Assert.Contains(" I ", text);
            Assert.Contains("written 42", text);
            Assert.DoesNotContain("too verbose", text);

            trace.Dispose();
            // After Dispose the log file is gone, replaced by a zip whose name starts with "_" and
            // that holds a single entry named after the log.
            Assert.False(File.Exists(log));
            string zip = Directory.GetFiles(logs, "_comp.*.zip").Single();
            using (var zipFile = new ZipFile(zip))
            {
                Assert.Equal(Path.GetFileName(log), zipFile.Cast<ZipEntry>().Single().Name);
            }
        }

        [Fact]
        public void RollsToANewFileWhenTheSizeLimitIsPassed()
        {
            string folder = NewFolder();
            var trace = new TraceClientBase("big", Parameters(folder, Level.Verbose));
            // Twelve lines of 100,000 characters, about 1.2 million in all, are expected by the
            // asserts below to cause exactly one roll.
            string line = new string('x', 100000);
            for (int i = 0; i < 12; i++)
            {
                trace.WriteAll(Level.Error, line);
            }
            // the first file is closed, zipped and deleted in the background when the second one opens
            string logs = Path.Combine(folder, "Logs");
            // The test polls every 50 ms for up to 100 rounds, about 5 seconds, until a zip exists
            // and only one log is left.
            for (int i = 0; i < 100 && (Directory.GetFiles(logs, "_big.*.zip").Length == 0 || Directory.GetFiles(logs, "big.*.log").Length > 1); i++)
            {
                Thread.Sleep(50);
            }
            Assert.Single(Directory.GetFiles(logs, "big.*.log"));
            Assert.Single(Directory.GetFiles(logs, "_big.*.zip"));
            trace.Dispose();
        }

        [Fact]
        public void ErrorsAreCopiedToTheSharedErrorLog()
        {
            string folder = NewFolder();
            var trace = new TraceClientBase("errs", Parameters(folder, Level.Verbose));
            trace.WriteAll(Level.Error, "broken");
            trace.WriteAll(Level.Info, "fine");
            string errorLog = null;
            for (int i = 0; i < 100 && errorLog == null; i++)
            {
                Thread.Sleep(50);
                // The error log is searched for in every subfolder of the test folder.
                errorLog = Directory.GetFiles(folder, "error*.log", SearchOption.AllDirectories).FirstOrDefault();
            }
            Assert.NotNull(errorLog);
            // The extra wait lets pending writes reach the file before it is read.
            Thread.Sleep(200);
            string text = File.ReadAllText(errorLog);
            Assert.Contains("broken", text);
            // Only the Error line is copied to the error log; the Info line stays in the component
            // log.
            Assert.DoesNotContain("fine", text);
            trace.Dispose();
        }

        [Fact]
        public void ThreadedWriterWritesQueuedLines()
        {
            string folder = NewFolder();
            var parameters = Parameters(folder, Level.Info);
            // With this flag the lines are queued and written by another thread, so the file can
            // exist before it holds the line.
            parameters.WriteInSeparatedThread = true;
            var trace = new TraceClientBase("queued", parameters);
            trace.WriteAll(Level.Warning, "later");
            // The log file exists right after construction, before the queued line is written.
            string log = Directory.GetFiles(Path.Combine(folder, "Logs"), "queued.*.log").Single();
            string text = "";
            for (int i = 0; i < 100 && !text.Contains("later"); i++)
            {
                Thread.Sleep(50);
                // FileShare.ReadWrite lets the read open the file while the writer thread still
                // has it open.
                using (var stream = new FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    text = new StreamReader(stream).ReadToEnd();
                }
            }
            Assert.Contains(" W ", text);
            trace.Dispose();
        }
    }
}
