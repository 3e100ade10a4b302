/*
 * Appends timestamped lines to log files in a SetUp\Logs folder beside the executable, using one
 * file per day unless a file name is given. A static mutex makes threads in this process write one
 * at a time. Any file error is swallowed.
 */
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace GameEngine
{
    public class MLog
    {
        public static void Log(string s, LogType logType = LogType.INFO, string fname = "")
        {
            // This check runs before the mutex is taken, so disabled logging never waits on the
            // lock.
            if (!Settings.logging)
                return;

            mutex.WaitOne();
            try
            {
                if (!Directory.Exists(filepath))
                    Directory.CreateDirectory(filepath);

                // Each line holds the local time to ten-thousandths of a second, then the level
                // name, then the text, separated by single spaces.
                var message = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.ffff") + " " + logType.ToString() + " " + s;
                var filename = "";
                // An empty fname writes to a file named after today's date. Otherwise fname plus
                // .log is used.
                if (fname == "")
                    filename = filepath + @"\" + DateTime.Now.ToString("yyyy-MM-dd") + ".log";
                else
                    filename = filepath + @"\" + fname + ".log";

                File.AppendAllLines(filename, new[] { message });
            }
            catch
            {
            }

            // This runs after success and after any swallowed error, so the mutex is released on
            // both paths.
            mutex.ReleaseMutex();
        }

        private static Mutex mutex = new Mutex();
        private static string filepath = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\Logs";  // Logs路径

        public enum LogType
        {
            INFO,
            WARNING,
            ERROR
        }
    }
}
