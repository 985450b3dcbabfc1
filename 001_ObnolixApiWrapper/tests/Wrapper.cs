/*
 * Runs Obnolix.ApiWrapper.exe end to end. The constructor gives each instance its own temp folder
 * with copies of the program and Newtonsoft.Json.dll, writes an appSettings config aimed at a
 * Python server on a free loopback port, starts that server and waits until it accepts
 * connections. Run clears the response file and hands over to Append, which starts the program
 * under mono and returns what the response file holds; SignedIn and WaitFor build on these two.
 * Output and Errors keep only the latest run's streams, and Dispose stops the server. Tests in the
 * assembly run one at a time.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Runs Obnolix.ApiWrapper.exe as a user does, from a folder of its own with a config that points
/// at a stubs/obnolix stand-in started for the test, and reads the response file.
/// </summary>
sealed class Wrapper : IDisposable
{
    /// <summary>
    /// Five levels up from the test output folder; the server script and the config's Browser entry
    /// both come from its obnolix subfolder.
    /// </summary>
    public static readonly string Stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs"));
    /// <summary>
    /// A fresh folder per instance, named from a GUID in its 32-digit "N" form, so no two instances
    /// share config, cookies or response files.
    /// </summary>
    public readonly string Dir = Path.Combine(Path.GetTempPath(), "obnolix-" + Guid.NewGuid().ToString("N"));
    public readonly int Port;
    public string Output;
    public string Errors;
    readonly Process stub;

    public Wrapper(Dictionary<string, string> settings = null, string packages = null)
    {
        Directory.CreateDirectory(Dir);
        foreach (string file in new[] { "Obnolix.ApiWrapper.exe", "Newtonsoft.Json.dll" })
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file), Path.Combine(Dir, file));
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        // Port 0 lets the system pick a free port; the listener is stopped at once so the Python
        // server can bind that same number.
        Port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        var config = new Dictionary<string, string>
        {
            { "ServerDomain", "http://127.0.0.1:" + Port }, { "Directory", "obnolix" },
            { "UserName", "demo" }, { "Password", "demo-pass" }, { "AuthCookiePath", Path.Combine(Dir, "cookies") + "\\" },
            { "ResponsePath", ResponsePath }, { "Browser", Path.Combine(Stubs, "obnolix", "browser.py") },
            { "ieracuni", "#/Data/IF_eRacuni" }, { "parseFileUrl", "Etc/xml-parse.json" },
        };
        // Caller settings replace defaults that have the same key and add any new key, e.g. {
        // "UserName", "x" } changes only UserName.
        foreach (var setting in settings ?? new Dictionary<string, string>())
            config[setting.Key] = setting.Value;
        // Values pass through SecurityElement.Escape so characters such as & or a double quote in
        // a path keep the XML valid; keys are written unescaped.
        File.WriteAllText(Path.Combine(Dir, "Obnolix.ApiWrapper.exe.config"), "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration><appSettings>" +
            string.Concat(config.Select(s => "<add key=\"" + s.Key + "\" value=\"" + SecurityElementEscape(s.Value) + "\" />")) + "</appSettings></configuration>");
        stub = Process.Start(new ProcessStartInfo("python3", $"\"{Path.Combine(Stubs, "obnolix", "server.py")}\" --port {Port} --packages \"{packages ?? Path.Combine(Stubs, "obnolix", "packages")}\"") { UseShellExecute = false });
        // Up to 50 tries 100 ms apart, about 5 seconds; if the server never answers, the
        // constructor returns anyway and the first run meets the failure.
        for (int i = 0; i < 50; i++)
        {
            try { using (new TcpClient("127.0.0.1", Port)) break; }
            catch (SocketException) { Thread.Sleep(100); }
        }
    }

    static string SecurityElementEscape(string value) => System.Security.SecurityElement.Escape(value);

    public string ResponsePath => Path.Combine(Dir, "response.txt");

    public string CookieFile => Path.Combine(Dir, "cookies", "obnolix.e3.session");

    public string Url(string path) => "http://127.0.0.1:" + Port + "/obnolix/" + path;

    /// <summary>Runs the program with the arguments and returns the response file's text.</summary>
    public string Run(params string[] args)
    {
        // File.Delete does nothing when the file is absent, so the first Run works too; clearing
        // it means the returned text comes from this run alone.
        File.Delete(ResponsePath);
        return Append(args);
    }

    /// <summary>Runs the program, keeping what the response file holds.</summary>
    public string Append(params string[] args)
    {
        // Each argument is wrapped in double quotes, e.g. ("get", "a b") becomes the quoted exe
        // path followed by "get" "a b".
        var info = new ProcessStartInfo("mono", "\"" + Path.Combine(Dir, "Obnolix.ApiWrapper.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
        {
            UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true, WorkingDirectory = Dir,
        };
        // Asks Mono to map Windows-style paths, such as AuthCookiePath's trailing backslash, onto
        // the file system.
        info.EnvironmentVariables["MONO_IOMAP"] = "all";
        // Processes that the program starts inherit this variable along with the rest of the
        // environment.
        info.EnvironmentVariables["BROWSER_LOG"] = Path.Combine(Dir, "urls.txt");
        using (var process = Process.Start(info))
        {
            // Standard error drains on another task while standard output is read here, so neither
            // pipe can fill up and stall the child.
            var errors = process.StandardError.ReadToEndAsync();
            Output = process.StandardOutput.ReadToEnd();
            // Fails the test if the program runs longer than 120 seconds.
            Assert.True(process.WaitForExit(120000));
            Errors = errors.Result;
        }
        // An empty string when the program wrote no response file.
        return File.Exists(ResponsePath) ? File.ReadAllText(ResponsePath) : "";
    }

    public string SignedIn(params string[] args)
    {
        // The cookie from authenticate stays under Dir, and Run deletes the response file again,
        // so only the second run's text comes back.
        Assert.Contains("Authentication;OK", Run("authenticate"));
        return Run(args);
    }

    public string Write(string name, string content)
    {
        string path = Path.Combine(Dir, name);
        File.WriteAllText(path, content);
        // Returns the full path so a test can pass it to the program as an argument.
        return path;
    }

    /// <summary>Waits for a relaunched program to write the text into the response file.</summary>
    public string WaitFor(string text)
    {
        // Up to 300 checks; the Sleep sits in the loop's iterator, so the first check is immediate
        // and the whole wait is about 30 seconds.
        for (int i = 0; i < 300; i++, Thread.Sleep(100))
        {
            // A missing file, or one still held open by the writer, throws an IOException, which
            // here only means check again.
            try
            {
                string response = File.ReadAllText(ResponsePath);
                if (response.Contains(text))
                    return response;
            }
            catch (IOException) { }
        }
        // After the timeout it returns whatever the file holds, or an empty string, so the
        // caller's assertion shows the last content.
        return File.Exists(ResponsePath) ? File.ReadAllText(ResponsePath) : "";
    }

    public void Dispose()
    {
        // Kills the server only while it still runs; WaitForExit then makes sure it has ended
        // before the next test starts another.
        if (!stub.HasExited)
            stub.Kill();
        stub.WaitForExit();
    }
}
