using System;
using System.IO;

namespace RalmeMex
{
    public sealed class Logger
    {
        private Logger() { }
        private static Logger logInstance = null;
        /// <summary>
        /// The same lock guards both the creation of the instance and every file write, so threads
        /// in this process add log lines one at a time.
        /// </summary>
        private static readonly object padlock = new object();
        public bool IsTrackActive = false;
        public static Logger GetInstance
        {
            get
            {
                lock (padlock)
                {
                    // The first call creates the single instance, and every later call returns
                    // that same object.
                    if (logInstance == null)
                    {
                        logInstance = new Logger();
                    }
                    return logInstance;
                }
            }
        }

        public void Log(LogType logType, string strContent)
        {
            // The file name holds the current date, so each calendar day gets its own log file.
            string filePath = "C:\\inetpub\\wwwroot\\CytaVik\\LanriVio\\AppLog\\" + string.Format("{0:yyyy-MM-dd}", DateTime.Now) + " Opemoffice.log";
            // Each line has a timestamp, then the log type name, then the text.
            string fileData = string.Format("{0:yyyy-MM-dd hh:mm:ss} __ {1}", DateTime.Now, (logType.ToString() + " : " + strContent));

            lock (padlock)
            {
                // A missing file is created and an existing one is appended to, and either way
                // exactly one line is written.
                if (!File.Exists(filePath))
                {
                    // Create a file to write to.
                    using (StreamWriter sw = File.CreateText(filePath))
                    {
                        sw.WriteLine(fileData);
                    }
                }
                else
                {
                    using (StreamWriter sw = File.AppendText(filePath))
                    {
                        sw.WriteLine(fileData);
                    }
                }
            }
        }
    }
}
