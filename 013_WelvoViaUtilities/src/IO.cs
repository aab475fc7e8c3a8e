using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace WelvoVia.Utilities
{
    /// <summary>
    /// Utility class for dealing with files and directories.
    /// </summary>
    public class IO
    {

        #region copy (move) files and directories

        /// <summary>
        /// copies all files from source dir to the target directory
        /// </summary>
        public static void CopyAllFiles(string sourceDirectory, string targetDirectory, bool recursive)
        {
            CopyAllFiles(sourceDirectory, targetDirectory, recursive, false, string.Empty);
        }

        /// <summary>
        /// copies all files from source dir to the target directory
        /// </summary>
        public static void CopyAllFiles(string sourceDirectory, string targetDirectory, bool recursive, string logpath)
        {
            CopyAllFiles(sourceDirectory, targetDirectory, recursive, false, logpath);
        }

        /// <summary>
        /// copies all files from source dir to the target directory
        /// </summary>
        public static void CopyAllFiles(string sourceDirectory, string targetDirectory, bool recursive, bool overwrite)
        {
            CopyAllFiles(sourceDirectory, targetDirectory, recursive, overwrite, string.Empty);
        }

        /// <summary>
        /// copies all files from source dir to the target directory
        /// </summary>
        public static void CopyAllFiles(string sourceDirectory, string targetDirectory, bool recursive, bool overwrite, string logpath)
        {
            if (sourceDirectory == null) {
                throw new ArgumentNullException("sourceDirectory");
            }
            if (targetDirectory == null) {
                throw new ArgumentNullException("targetDirectory");
            }
            // DirectoryInfo rejects empty or malformed paths with ArgumentException.
            CopyAllFiles(new DirectoryInfo(sourceDirectory), new DirectoryInfo(targetDirectory), recursive, overwrite, logpath);
        }

        /// <summary>
        /// copies all files from source dir to the target directory
        /// </summary>
        public static void CopyAllFiles(DirectoryInfo source, DirectoryInfo target, bool recursive, bool overwrite, string logpath)
        {
            if (source == null) {
                throw new ArgumentNullException("source");
            }

            if (target == null) {
                throw new ArgumentNullException("target");
            }

            //if source doesn't exist, throw exception
            if (!source.Exists) {
                throw new DirectoryNotFoundException("Source directory not found: " + source.FullName);
            }

            // check if the target directory exists, if not, create it
            if (target.Exists == false) {
                // Creates any missing parent folders too, so the target may be nested arbitrarily
                // deep.
                target.Create();
            }

            foreach (FileInfo fi in source.GetFiles()) {
                string copypath = Path.Combine(target.FullName, fi.Name);
                // With overwrite false an existing target file throws IOException, aborting the
                // copy midway with earlier files already copied.
                fi.CopyTo(copypath, overwrite);
                // An empty or null log path turns logging off.
                if (!string.IsNullOrEmpty(logpath)) {
                    LogText(copypath, logpath);
                }
            }

            if (recursive) {
                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories()) {
                    // Each subfolder maps to a same-named folder under the target, e.g. src\a\b
                    // becomes dst\a\b; a target inside the source would be copied into itself
                    // again.
                    CopyAllFiles(diSourceSubDir, new DirectoryInfo(Path.Combine(target.FullName, diSourceSubDir.Name)), recursive, overwrite, logpath);
                }
            }
        }

        /// <summary>
        /// writes text to logfile
        /// </summary>
        /// <param name="text"></param>
        /// <param name="logfile"></param>
        public static void LogText(string text, string logfile)
        {
            try
            {
                string logtext = string.Empty;

                if (File.Exists(logfile))
                {
                    logtext = File.ReadAllText(logfile);
                }
                // Substring match against the whole log, so a path already logged, or contained in
                // a longer logged path, is not written again; each call rereads the entire file.
                if (!logtext.Contains(text))
                {
                    File.AppendAllText(logfile, text + Environment.NewLine);
                }
            }
            catch (Exception ec)
            {
                // Rethrowing the caught variable resets the stack trace to this line.
                throw ec;
            }
        }
        #endregion

        #region delete

        /// <summary>
        /// Deletes the file specified by the full path.  Returns false if the file does not exist, true if the deletion is successful.  Throws exception in event of permission or other problem.
        /// </summary>
        /// <param name="file">The full file path for the file to delete</param>
        public static bool DeleteFile(string file)
        {
            return DeleteFile(file,false,false);
        }

        /// <summary>
        /// Deletes the file specified by the full path.  If deleteFolderIfEmpty is true, the directory containing the file will be deleted if it is empty after the file deletion.  (This implies that the deletion of the folder must also succeed for the method to return true).  If deleteFolderIfEmpty is false, this parameter is ignored and only the file is deleted.  Returns false if the file (or parent folder if deleteFolderIfEmpty is true) does not exist.  True is returned if the file/folder deletion is successful.  Throws exception in event of permission or other problem.
        /// </summary>
        /// <param name="file">The full file path for the file to delete</param>
        /// <param name="deleteFolderIfEmpty">If true, the directory containing the file will be deleted if it is empty after the file deletion.</param>
        public static bool DeleteFile(string file, bool deleteFolderIfEmpty)
        {
            return DeleteFile(file, deleteFolderIfEmpty, false);
        }

        /// <summary>
        /// Deletes the file specified by the full path.  If deleteFolderIfEmpty is true, the directory containing the file will be deleted if it is empty after the file deletion. (This implies that the deletion of the folder must also succeed for the method to return true).  If deleteFolderIfEmpty is false, this parameter is ignored and only the file is deleted.  Returns false if the file (or parent folder if deleteFolderIfEmpty is true) does not exist (unless notifyIfNotFound is true and the file does not exist).  True is returned if the file/folder deletion is successful. Throws exception in event of permission or other problem.  If the notifyIfNotFound parameter is true, a FileNotFoundException or a DirectoryNotFoundException is thrown if the specified file or parent folder does not exist prior to the call.
        /// </summary>
        /// <param name="file">The full file path for the file to delete</param>
        /// <param name="deleteFolderIfEmpty">If true, the directory containing the file will be deleted if it is empty after the file deletion.</param>
        /// <param name="notifyIfNotFound">If true, a FileNotFoundException or a DirectoryNotFoundException is thrown if the specified file or parent folder (if deleteFolderIfEmpty is true) does not exist prior to the delete attempt.</param>
        public static bool DeleteFile(string file, bool deleteFolderIfEmpty, bool notifyIfNotFound)
        {
            bool ret = false;
            try
            {
                // try to delete the file - try this first in case of permissions issue.  Everything 
                // else in the method is going to depend on deleting the file.
                try
                {
                    if (File.Exists(file))
                    {
                        File.Delete(file);
                        // The return value reflects only the file deletion; removing or keeping
                        // the folder never changes it.
                        ret = true;
                    }
                    else if (notifyIfNotFound)
                    {
                        // Thrown inside the inner try but not caught there, since only
                        // DirectoryNotFoundException is handled; it reaches the outer catch and is
                        // rethrown.
                        throw new FileNotFoundException("Attempt to delete file failed because the file does not exist.", file);
                    }
                }
                catch (DirectoryNotFoundException dex)
                {
                    // A missing parent folder counts as a missing file: false is returned unless
                    // notifyIfNotFound is set.
                    if (notifyIfNotFound)
                    {
                        throw dex;
                    }
                }

                // try to delete the directory if it is empty if specified
                if (deleteFolderIfEmpty)
                {
                    try
                    {
                        // For a bare file name this is empty, and GetFileSystemEntries throws
                        // ArgumentException, which is not caught here.
                        string directory = Path.GetDirectoryName(file);
                        // Runs even when the file was not found, so an already empty parent folder
                        // is still removed; any remaining entry, including subfolders, keeps it.
                        if (Directory.GetFileSystemEntries(directory).Length == 0)
                        {
                            Directory.Delete(directory);
                        }
                    }
                    catch (DirectoryNotFoundException dex)
                    {
                        if (notifyIfNotFound)
                        {
                            throw dex;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any other exception, such as access denied, propagates; rethrowing the variable
                // loses the original stack trace.
                throw e;
            }
            return ret;
        }
        #endregion
    }
}
