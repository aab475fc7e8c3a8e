/*
 * Runs the installer class as installutil would, with an InstallContext whose assemblypath points
 * into a chosen folder, and checks the files it leaves under CommonApplicationData. The
 * constructor keeps each file's bytes, or null when it is absent. Dispose puts them back and
 * removes the folders the test created, if they are empty. One test installs twice and checks that
 * the install path follows the latest folder while the trial file is written only once. The other
 * checks that uninstalling leaves both files as the install wrote them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Install;
using System.IO;
using Installer;
using Xunit;

namespace WelvoVia.Tests.CS;

// The installer class as installutil runs it. The files it writes under
// CommonApplicationData are saved before each test and put back after it.
public class InstallClassTests : IDisposable
{
    /// <summary>
    /// Both files below sit in this folder, so its existence and its parent's existence are
    /// recorded separately for cleanup.
    /// </summary>
    private static readonly string Folder = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelvoVia Results", "WelvoVia Dashboard");
    private static readonly string InstallPathFile = Path.Combine(Folder, "InstallPath.dat");
    private static readonly string TrialFile = Path.Combine(Folder, "tldash.dat");

    /// <summary>
    /// These are read when the instance is built, before the test body runs; xUnit builds a new
    /// instance per test, so each test restores its own snapshot.
    /// </summary>
    private readonly bool resultsFolderExisted = Directory.Exists(Path.GetDirectoryName(Folder));
    private readonly bool folderExisted = Directory.Exists(Folder);
    private readonly Dictionary<string, byte[]> saved = new();

    public InstallClassTests()
    {
        foreach (var file in new[] { InstallPathFile, TrialFile })
        {
            // A null entry means the file did not exist, so Dispose deletes it instead of writing
            // an empty file.
            saved[file] = File.Exists(file) ? File.ReadAllBytes(file) : null;
        }
    }

    public void Dispose()
    {
        foreach (var entry in saved)
        {
            // Attributes are reset first because File.Delete fails on a read-only file and
            // File.WriteAllBytes fails on a hidden or read-only one.
            if (File.Exists(entry.Key)) File.SetAttributes(entry.Key, FileAttributes.Normal);
            if (entry.Value == null) File.Delete(entry.Key);
            else File.WriteAllBytes(entry.Key, entry.Value);
        }
        // The inner folder is removed first, since the parent is not empty while it exists; each
        // is removed only if the test created it and it is now empty.
        if (!folderExisted && Directory.Exists(Folder) && Directory.GetFileSystemEntries(Folder).Length == 0) Directory.Delete(Folder);
        var resultsFolder = Path.GetDirectoryName(Folder);
        if (!resultsFolderExisted && Directory.Exists(resultsFolder) && Directory.GetFileSystemEntries(resultsFolder).Length == 0) Directory.Delete(resultsFolder);
    }

    // The host hands the installer the path of Installer.dll, as installutil does.
    private static InstallClass Run(string installFolder, bool install)
    {
        var installer = new InstallClass { Context = new InstallContext() };
        // The tests expect the folder part of this path to be written to InstallPath.dat; for
        // example, ".../WelvoVia Dashboard 1/Installer.dll" gives ".../WelvoVia Dashboard 1".
        installer.Context.Parameters["assemblypath"] = Path.Combine(installFolder, "Installer.dll");
        if (install) installer.Install(new Hashtable());
        else installer.Uninstall(new Hashtable());
        return installer;
    }

    [Fact]
    public void InstallWritesInstallFolderAndStartsTrialOnce()
    {
        // Removing both files first makes the first run start a trial, rather than find one left
        // from an earlier install.
        foreach (var file in saved.Keys) if (File.Exists(file)) File.Delete(file);
        var first = Path.Combine(Path.GetTempPath(), "WelvoVia Dashboard 1");
        var second = Path.Combine(Path.GetTempPath(), "WelvoVia Dashboard 2");

        Run(first, true);
        Assert.Equal(first, File.ReadAllText(InstallPathFile).Trim());
        var trial = File.ReadAllBytes(TrialFile);
        // The write time is kept so the second install can show that the trial file was not
        // rewritten, even with the same bytes.
        var trialWritten = File.GetLastWriteTimeUtc(TrialFile);
        Assert.NotEmpty(trial);

        // A second install replaces the install folder but keeps the trial already started.
        Run(second, true);
        Assert.Equal(second, File.ReadAllText(InstallPathFile).Trim());
        Assert.Equal(trial, File.ReadAllBytes(TrialFile));
        Assert.Equal(trialWritten, File.GetLastWriteTimeUtc(TrialFile));
    }

    [Fact]
    public void UninstallLeavesInstallPathAndTrialFile()
    {
        var folder = Path.Combine(Path.GetTempPath(), "WelvoVia Dashboard 1");
        Run(folder, true);
        // The uninstall must leave these bytes and the recorded folder unchanged.
        var trial = File.ReadAllBytes(TrialFile);

        Run(folder, false);
        Assert.Equal(folder, File.ReadAllText(InstallPathFile).Trim());
        Assert.Equal(trial, File.ReadAllBytes(TrialFile));
    }
}
