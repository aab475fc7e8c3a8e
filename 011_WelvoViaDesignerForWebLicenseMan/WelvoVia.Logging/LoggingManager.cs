using System;
using System.Diagnostics;
using WelvoVia.Logging.Business;

namespace WelvoVia.Logging
{
    /// <summary>
    /// Writes the events of a program, with the user who ran it, to the log file that the program's
    /// configuration names (appSettings "LogFileName", beside the program when relative).
    /// </summary>
    public class LoggingManager
    {
        private readonly string _userName;
        private readonly string _logFilePath;

        public LoggingManager(string userName)
        {
            _userName = userName;
            _logFilePath = LogFile.GetPath(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile, AppDomain.CurrentDomain.BaseDirectory);
        }

        public void LogEvent(string title, string message, TraceEventType eventType)
        {
            LogFile.Append(_logFilePath, string.Format("{0:yyyy-MM-dd HH:mm:ss} {1} [{2}] {3}: {4}", DateTime.Now, eventType, _userName, title, message));
        }

        /// <summary>
        /// The log file named by the configuration file, or "" when it names none.
        /// </summary>
        public string GetLogFilePath(string exeConfigPath, string exeDir)
        {
            return LogFile.GetPath(exeConfigPath, exeDir);
        }
    }
}
