using System;
using System.IO;
using PribeTra;
using Xunit;

namespace PribeTra.Tests
{
    // One class, so the tests that swap Console.Out run one after another.
    public class LoggerTests : IDisposable {
        private readonly string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        private readonly StringWriter console = new StringWriter();
        private readonly TextWriter oldOut = Console.Out;

        public LoggerTests() {
            Directory.CreateDirectory(dir);
            Console.SetOut(console);
        }

        public void Dispose() {
            Console.SetOut(oldOut);
            Directory.Delete(dir, true);
        }

        private string Lines(params string[] lines) {
            return string.Join(Environment.NewLine, lines) + Environment.NewLine;
        }

        [Fact]
        public void LinesAndEmptyLineReachConsoleAndFile() {
            string path = Path.Combine(dir, "run.log");
            Logger logger = new Logger(path);
            logger.WriteLine("first");
            logger.WriteLine();
            logger.close();

            Assert.Equal(Lines("first", ""), console.ToString());
            Assert.Equal(Lines("first", ""), File.ReadAllText(path));
        }

        [Fact]
        public void ExistingFileIsEmptiedWhenOpened() {
            string path = Path.Combine(dir, "old.log");
            File.WriteAllText(path, "from an earlier run\n");

            Logger logger = new Logger(path);
            logger.close();

            Assert.Equal("", File.ReadAllText(path));
        }

        [Theory]
        [InlineData("")]
        [InlineData("missing/run.log")]
        public void WithoutAFileOnlyTheConsoleIsWritten(string name) {
            string path = name == "" ? "" : Path.Combine(dir, name);
            Logger logger = new Logger(path);
            logger.WriteLine("console only");
            logger.close();

            Assert.Equal(Lines("console only"), console.ToString());
            Assert.Empty(Directory.GetFileSystemEntries(dir));
        }

        [Fact]
        public void SecondLoggerOnAHeldFileWritesConsoleOnly() {
            string path = Path.Combine(dir, "held.log");
            Logger first = new Logger(path);
            Logger second = new Logger(path);
            second.WriteLine("second");
            first.WriteLine("first");
            second.close();
            first.close();

            Assert.Equal(Lines("second", "first"), console.ToString());
            Assert.Equal(Lines("first"), File.ReadAllText(path));
        }

        [Fact]
        public void FileCanBeOpenedAgainAfterClose() {
            string path = Path.Combine(dir, "reopen.log");
            Logger logger = new Logger(path);
            logger.WriteLine("line");
            Assert.Throws<IOException>(() => File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite).Dispose());
            logger.close();

            using (FileStream stream = File.Open(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                Assert.Equal(Lines("line").Length, stream.Length);
        }
    }
}
