/*
 * Checks SingleLog's Log class inside a private temporary folder. Each test instance creates the
 * folder in its constructor and deletes it with its contents in Dispose, so every test starts with
 * no app.log.
 */
using System;
using System.IO;
using SingleLog;
using Xunit;

namespace SingleLog.Tests
{
    public class LogTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "singlelog" + Guid.NewGuid().ToString("N"));
        private readonly string file;

        public LogTests()
        {
            Directory.CreateDirectory(dir);
            file = Path.Combine(dir, "app.log");
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        [Fact]
        public void Write_CreatesFileAndAppendsTrimmedTabTerminatedLines()
        {
            Log log = new Log { Location = file, AddDateTime = false };
            log.Write(" uno ", "dos");
            log.Write("tres");

            // Each value is trimmed and followed by a tab, and each Write ends its line with CRLF:
            // " uno " and "dos" give uno, tab, dos, tab, CRLF.
            Assert.Equal("uno\tdos\t\r\ntres\t\r\n", File.ReadAllText(file));
        }

        [Fact]
        public void Write_WithDateTime_PrefixesTheCurrentDate()
        {
            Log log = new Log { Location = file };
            log.Write("x");

            // With AddDateTime left at its default, the first tab-separated field must parse as a
            // time within the last minute.
            string[] parts = File.ReadAllText(file).Split('\t');
            Assert.True(DateTime.Now - DateTime.Parse(parts[0]) < TimeSpan.FromMinutes(1));
            Assert.Equal("x", parts[1]);
        }

        [Fact]
        public void CheckFileZise_RenamesOversizedFileToBak_KeepingOneBackup()
        {
            File.WriteAllText(file + ".bak", "old backup");
            File.WriteAllText(file, "0123456789");
            Log log = new Log { Location = file, FileMaxSize = 5 };

            // Ten bytes exceed the limit of five, so the file is moved to app.log.bak, replacing
            // the older backup rather than keeping both.
            log.CheckFileZise();

            Assert.False(File.Exists(file));
            Assert.Equal("0123456789", File.ReadAllText(file + ".bak"));
        }

        [Fact]
        public void CheckFileZise_LeavesFileAtOrUnderLimitOrWhenDisabled_AndIgnoresMissingFile()
        {
            File.WriteAllText(file, "01234");
            // Five bytes against a limit of five is not over it, and a limit of zero turns the
            // check off. A file that is missing makes no backup and throws nothing.
            new Log { Location = file, FileMaxSize = 5 }.CheckFileZise();
            new Log { Location = file, FileMaxSize = 0 }.CheckFileZise();
            Assert.True(File.Exists(file));

            new Log { Location = Path.Combine(dir, "none.log"), FileMaxSize = 1 }.CheckFileZise();
            Assert.False(File.Exists(file + ".bak"));
        }
    }
}
