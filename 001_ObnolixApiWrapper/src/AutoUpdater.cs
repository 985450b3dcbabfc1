/*
 * Self-update flow against a JSON-RPC update service. TryUpdate captures the current command-line
 * arguments and asks GetLatestVersion for the server's version, which it compares with the version
 * given at construction. If the server's version is newer, DownloadPackage fetches a package of
 * base64 file contents keyed by relative path, and UnpackFilesToTemporaryDir writes them under a
 * fresh temporary directory. The bundled E2AutoUpdater.exe is then started with this executable's
 * path and the base64-encoded arguments, and the current process can exit. Each stage reports
 * through OnProgress. Failures become an Error phase plus a null or false result, unless
 * ThrowOnErrors makes them rethrow.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Obnolix.ApiWrapper
{
    /// <summary>
    /// Immutable progress notice holding a phase and an optional detail text. Details is null when
    /// the single-argument constructor is used.
    /// </summary>
    public sealed class ProgressEventArgs : EventArgs
    {
        private readonly AutoUpdaterProgressPhase _phase;
        private readonly string _details;

        public ProgressEventArgs(AutoUpdaterProgressPhase phase)
            : this(phase, null)
        {
        }

        public ProgressEventArgs(AutoUpdaterProgressPhase phase, string details)
        {
            _phase = phase;
            _details = details;
        }

        public AutoUpdaterProgressPhase Phase
        {
            get
            {
                return _phase;
            }
        }

        public string Details
        {
            get
            {
                return _details;
            }
        }
    }

    public class AutoUpdater
    {
        private readonly string _appid;
        private readonly Version _version;
        private readonly JsonRpcClient _client;

        /// <summary>
        /// On Unix the file is run through mono, with the file name and arguments joined by one
        /// space. Elsewhere the file is started directly. Shell execution is off in both cases.
        /// </summary>
        private ProcessStartInfo GetProcessStartInfo(string fileName, string arguments)
        {
            ProcessStartInfo startInfo;
            OperatingSystem os = Environment.OSVersion;
            PlatformID     pid = os.Platform;
            if (PlatformID.Unix == pid)
            {
                startInfo = new ProcessStartInfo(
                    "mono",
                    fileName + " " + arguments
                )
                {
                    UseShellExecute = false
                };
            }
            else
            {
                startInfo = new ProcessStartInfo(
                    fileName,
                    arguments
                )
                {
                    UseShellExecute = false
                };
            }
            return startInfo;
        }

        /// <summary>
        /// Each JSON property name is a relative path and its value is the file's base64 content.
        /// Null values are skipped, and an empty string creates an empty file. Returns the new
        /// directory and, through the out parameter, the path of the first top-level entry named
        /// E2AutoUpdater.exe (case-insensitive), or null if there is none.
        /// </summary>
        private static string UnpackFilesToTemporaryDir(JObject json, out string updater)
        {
            string target = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("D").ToLowerInvariant());
            string root   = Path.GetFullPath(target);
            // The trailing separator makes the prefix check below exact, so a sibling such as
            // "<guid>-x" does not pass as inside "<guid>".
            if (!root.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal))
            {
                root += Path.DirectorySeparatorChar;
            }
            updater       = null;
            foreach (JProperty property in json.Properties())
            {
                if (property.Value == null || property.Value.Type == JTokenType.Null)
                {
                    continue;
                }
                string file = Path.GetFullPath(Path.Combine(target, property.Name));
                // Names that resolve outside the package directory, such as "../x.exe", stop the
                // unpacking with an exception.
                if (!file.StartsWith(root, StringComparison.Ordinal))
                {
                    throw new Exception("Invalid package. File name '" + property.Name + "' is outside the package directory.");
                }
                string dir  = Path.GetDirectoryName(file);
                if (updater == null && string.Equals(property.Name, "E2AutoUpdater.exe", StringComparison.OrdinalIgnoreCase))
                {
                    updater = file;
                }
                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }
                // CreateNew makes the write throw if the file already exists, rather than
                // overwriting it.
                using (
                    var fs = new FileStream(
                        file,
                        FileMode.CreateNew,
                        FileAccess.ReadWrite,
                        FileShare.Read
                    )
                )
                {
                    string contents = (string)property.Value;
                    if (contents.Length > 0)
                    {
                        byte[] buffer = Convert.FromBase64String(contents);
                        fs.Write(buffer, 0, buffer.Length);
                    }
                }
            }
            return target;
        }

        /// <summary>
        /// Strips the program path from the raw command line. A quoted path ends at the next quote,
        /// and an unquoted one at the first space. For "\"C:\\app\\x.exe\" -a 1", the closing quote
        /// is at index 13 and the text from index 14 trims to "-a 1". "x.exe" with no space, or a
        /// quote that never closes, gives null. "\"x.exe\"" gives an empty string.
        /// </summary>
        public static string GetProcessCommandLineArgs()
        {
            string cmd = Environment.CommandLine;
            int pos    = -1;
            if (cmd.StartsWith("\"", StringComparison.Ordinal))
            {
                pos = cmd.IndexOf("\"", 1, StringComparison.Ordinal);
            }
            else
            {
                pos = cmd.IndexOf(" ", StringComparison.Ordinal);
            }
            if (pos == -1) 
            {
                return null;
            }
            pos++;                
            if (pos >= cmd.Length) 
            {
                return "";
            }
            return cmd.Substring(pos).Trim();
        }

        /// <summary>
        /// A null assembly falls back to the calling assembly. The assembly's simple name becomes
        /// the id sent to the service, and its full four-part version is the current version.
        /// </summary>
        public static AutoUpdater ForAssembly(Assembly assembly, JsonRpcClient client)
        {
            if (assembly == null)
            {
                assembly = Assembly.GetCallingAssembly();
            }
            var asmname = assembly.GetName();
            var appid   = asmname.Name;
            var version = asmname.Version.ToString(4);
            return new AutoUpdater(appid, version, client);
        }

        public AutoUpdater(string appid, string version, JsonRpcClient client)
        {
            _appid   = appid;
            // new Version throws on a malformed string, so a bad version fails construction.
            _version = new Version(version);
            _client  = client;
        }

        /// <summary>
        /// When true, service and process-start exceptions are rethrown instead of being reported
        /// as an Error phase. A 404 and an unparseable version reply are still reported and never
        /// thrown.
        /// </summary>
        public bool ThrowOnErrors
        {
            get;
            set;
        }

        /// <summary>
        /// Extra arguments appended to, or used instead of, the arguments passed back to the
        /// relaunched program.
        /// </summary>
        public string ExtraLoopbackArgs
        {
            get;
            set;
        }

        /// <summary>
        /// Returns the server's version, or null on any failure. UpdateFound is raised whenever a
        /// version parses, even if it is not newer; TryUpdate decides that afterwards.
        /// </summary>
        private Version GetLatestVersion()
        {
            var handler = OnProgress;
            if (handler != null)
            {
                handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.CheckingForUpdate));
            }
            try
            {
                var versionstr = (string)_client.Call<string, Dictionary<string, object>>(
                    "AutoUpdate.GetVersion",
                    new Dictionary<string, object>
                    {
                        { "id", _appid }
                    }
                );
                Version version;
                try
                {
                    // Version parsing throws on a null or malformed reply, for example "1.2.x".
                    // That case is reported as an Error and returns null.
                    version = new Version(versionstr);
                }
                catch
                {
                    if (handler != null)
                    {
                        handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.Error, "Unexpected response from update service."));
                    }
                    return null;
                }
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.UpdateFound, version.ToString()));
                }
                return version;
            }
            catch (Exception e)
            {
                var webex = e as WebException;
                HttpWebResponse response = null;
                if (webex != null)
                {
                    response = webex.Response as HttpWebResponse;
                }
                // A 404 from the service is treated as "no update for this id" and reported as
                // NoUpdate, not as an error.
                if (response != null && response.StatusCode == System.Net.HttpStatusCode.NotFound)
                {
                    if (handler != null)
                    {
                        handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.NoUpdate));
                    }
                    return null;
                }
                if (this.ThrowOnErrors)
                {
                    throw;
                }
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.Error, e.Message));
                }
                return null;
            }
        }

        /// <summary>
        /// Asks for the given version as a four-part string with "unpacked" set, and expects a JSON
        /// object of files. Returns the path of E2AutoUpdater.exe inside the temporary directory;
        /// the other unpacked files stay beside it.
        /// </summary>
        private string DownloadPackage(Version version)
        {
            var handler = OnProgress;
            if (handler != null)
            {
                handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.DownloadingUpdate));
            }
            try
            {
                string updaterFile;
                string target = UnpackFilesToTemporaryDir((JObject)_client.Call<string, Dictionary<string, object>>("AutoUpdate.GetPackage", new Dictionary<string, object> {
					{ "id", this._appid },
					{ "version", version.ToString(4) },
					{ "unpacked", true }
				}), out updaterFile);
                // A package without the updater is deleted and rejected. The exception is caught
                // just below, so it is rethrown or reported like any other download failure.
                if (updaterFile == null) {
					Directory.Delete(target, true);
					throw new Exception("Invalid package. E2AutoUpdater.exe is missing.");
				}
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.Downloaded));
                }
                return updaterFile;
            }
            catch (Exception e)
            {
                if (this.ThrowOnErrors)
                {
                    throw;
                }
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.Error, e.Message));
                }
                return null;
            }
        }

        public event ProgressEventHandler OnProgress;

        /// <summary>
        /// Returns true only when the updater process was started and the current process was not
        /// exited. Every other path returns false.
        /// </summary>
        public bool TryUpdate(bool autoExitCurrentProcess = true, bool autoExecuteInitialProccess = true)
        {
            // Path of the assembly that contains this class, which is the program the updater is
            // told to relaunch.
            string appExe = Path.GetFullPath(Assembly.GetExecutingAssembly().Location);
            string loopargs = null;
            string extraloopargs = (ExtraLoopbackArgs ?? "").Trim();
            // With relaunching on, the original arguments come first and the extra ones are
            // appended. A command line that has no argument separator returns false before any
            // network call. With relaunching off, only the extra arguments are passed, or none.
            if (autoExecuteInitialProccess)
            {
                loopargs = GetProcessCommandLineArgs();
                if (loopargs == null)
                {
                    return false;
                }
                if (!string.IsNullOrEmpty(extraloopargs))
                {
                    loopargs += " " + extraloopargs;
                }
            } else if (!string.IsNullOrEmpty(extraloopargs)) {
                loopargs = extraloopargs;
            }

            var latest = GetLatestVersion();
            if (latest == null)
            {
                return false;
            }
            var handler = OnProgress;
            if (latest <= _version)
            {
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.NoUpdate));
                }
                return false;
            }
            var updaterExe = DownloadPackage(latest);
            if (updaterExe == null)
            {
                return false;
            }
            if (handler != null)
            {
                handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.ApplyingUpdate));
            }
            try
            {
                // Base64 output contains no quotes or spaces, so any arguments survive inside the
                // quoted -cmd value. With no arguments it encodes an empty string.
                var loopargsb64 = Convert.ToBase64String(
                    UTF8Encoding.UTF8.GetBytes(loopargs ?? ""),
                    Base64FormattingOptions.None
                );
                var args = string.Format(
                    "-exe=\"{0}\" -cmd=\"{1}\"",
                    appExe,
                    loopargsb64
                );
                // The process handle is released at once. The updater runs on its own and is not
                // waited for.
                using (Process.Start(GetProcessStartInfo(updaterExe, args))) { }
                if (autoExitCurrentProcess)
                {
                    // Exits with code 1, so the return below is reached only when the caller chose
                    // to keep running.
                    Environment.Exit(1);
                }
                return true;
            }
            catch (Exception e)
            {
                if (this.ThrowOnErrors)
                {
                    throw;
                }
                if (handler != null)
                {
                    handler(this, new ProgressEventArgs(AutoUpdaterProgressPhase.Error, e.Message));
                }
                return false;
            }
        }
    }
}
