/*
 * Finds the log file that an XML configuration names and appends lines to it; GetPath yields an
 * empty string when there is none, and Append treats that empty path as logging switched off.
 */
using System.IO;
using System.Xml;

namespace WelvoVia.Logging.Business
{
    internal static class LogFile
    {
        private static readonly object Lock = new object();

        internal static string GetPath(string configPath, string baseDir)
        {
            if (!File.Exists(configPath))
            {
                return string.Empty;
            }
            XmlDocument config = new XmlDocument();
            config.Load(configPath);
            // Only the first add element keyed LogFileName counts; an empty value is treated like
            // a missing one.
            XmlElement setting = (XmlElement)config.SelectSingleNode("/configuration/appSettings/add[@key='LogFileName']");
            if (setting == null || setting.GetAttribute("value").Length == 0)
            {
                return string.Empty;
            }
            // Path.Combine keeps an absolute value unchanged, so only a relative name lands under
            // baseDir.
            return Path.Combine(baseDir, setting.GetAttribute("value"));
        }

        /// <summary>
        /// Adds the line to the log; a log that cannot be written does not stop the program.
        /// </summary>
        internal static void Append(string path, string line)
        {
            if (path.Length == 0)
            {
                return;
            }
            lock (Lock)
            {
                try
                {
                    File.AppendAllText(path, line + System.Environment.NewLine);
                }
                catch (IOException)
                {
                }
                catch (System.UnauthorizedAccessException)
                {
                }
            }
        }
    }
}
