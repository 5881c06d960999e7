using System;
using System.IO;

namespace PribeTra
{
    public class Logger {
        private System.IO.StreamWriter sw;

        public Logger(string logFile) {
            sw = null;
            try {
                // Create empties any existing log, and FileShare.None locks the file until close.
                if (logFile != "")
                    sw = new System.IO.StreamWriter(new System.IO.FileStream(logFile, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None));
            }
            catch(Exception e) {
            }
        }

        internal void WriteLine(string line) {
            try {
                Console.WriteLine(line);
            }
            catch(Exception e) {
            }
            // sw is null when no log file was given or opening failed; the catch then leaves
            // console-only output.
            try {
                this.sw.WriteLine(line);
            }
            catch(Exception e) {
            }
        }

        internal void WriteLine() {
            try {
                Console.WriteLine();
            }
            catch(Exception e) {
            }
            try {
                this.sw.WriteLine();
            }
            catch(Exception e) {
            }
        }

        internal void close() {
            try {
                this.sw.Close();
            }
            catch(Exception e) {
            }
        }
    }
}
