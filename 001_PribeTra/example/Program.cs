using PribeTra;

namespace PribeTraExample
{
    // Usage: PribeTraExample <log file, or "" for console only> [line ...]
    public static class Program {
        public static void Main(string[] args) {
            Logger logger = new Logger(args.Length > 0 ? args[0] : "");
            for (int i = 1; i < args.Length; i++)
                logger.WriteLine(args[i]);
            logger.WriteLine();
            logger.close();
        }
    }
}
