using System;
using System.Diagnostics;
using System.Linq;
using System.Text;

// Stand-in for the E2AutoUpdater.exe that an update package of the document server carries.
// Started by AutoUpdater.TryUpdate as -exe="<application>" -cmd="<base64 of the arguments>", it
// starts the application again with the decoded arguments. The real updater's copying of the
// package's files over the application is not rebuilt.
static class Program
{
    static void Main(string[] args)
    {
        string exe = Value(args, "-exe=");
        string arguments = Encoding.UTF8.GetString(Convert.FromBase64String(Value(args, "-cmd=")));
        var start = Environment.OSVersion.Platform == PlatformID.Unix
            ? new ProcessStartInfo("mono", "\"" + exe + "\" " + arguments)
            : new ProcessStartInfo(exe, arguments);
        start.UseShellExecute = false;
        Process.Start(start).Dispose();
    }

    static string Value(string[] args, string key)
    {
        return (args.FirstOrDefault(a => a.StartsWith(key, StringComparison.Ordinal)) ?? key).Substring(key.Length).Trim('"');
    }
}
