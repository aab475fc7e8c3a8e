/*
 * Starts LicenceServer.exe under mono on a free loopback port and gives tests the activation
 * service URL to call, killing the process on Dispose.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace WelvoVia.Tests.CS.LicenceManager;

/// <summary>The licence-server stand-in (it refuses every activation), run on a free local port.</summary>
public sealed class LicenceServerProcess : IDisposable
{
    private readonly Process process;

    public LicenceServerProcess()
    {
        // Binding to port 0 lets the OS choose a free port, and the listener stops at once so the
        // server process can bind that port itself.
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        var port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        process = Process.Start(new ProcessStartInfo("mono", $"\"{Path.Combine(AppContext.BaseDirectory, "LicenceServer.exe")}\" {port}")
            { UseShellExecute = false, RedirectStandardOutput = true });
        // Waits for the server's first line of output before the URL is set.
        process.StandardOutput.ReadLine();
        Url = $"http://127.0.0.1:{port}/Activation/Service1.asmx";
    }

    public string Url { get; }

    public void Dispose()
    {
        process.Kill();
        process.Dispose();
    }
}
