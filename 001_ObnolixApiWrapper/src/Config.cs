/*
 * Builds the program's settings from the application configuration's appSettings, then derives
 * service URLs, cookie file paths, the response file location and a browser executable name from
 * them. Properties can only be set inside the class, except ResponsePath, so callers obtain a
 * populated instance through Init. Init depends on Program.Arguments already holding the
 * command-line arguments. It ends the whole process with exit code -1 when the server domain is
 * empty, the configuration file is absent or the response file's folder does not exist.
 */
using System;

namespace Obnolix.ApiWrapper
{
    public sealed class Config
    {
        public string ResponseLogLevel { get; private set; }

        public string ResponseType { get; private set; }

        public bool IncludeResponseMarkup { get; private set; }

        public string ResponsePath { get; set; }

        public string ServerDomain { get; private set; }

        public string ServerDirectory { get; private set; }

        public string ServerUrl { get; private set; }

        public string ServerJsonRpcUrl { get; private set; }

        public string ServerProxy { get; private set; }

        public int RequestTimeout { get; private set; }

        public string ResponseEncoding { get; private set; }

        public string AuthCookiePath { get; private set; }

        public string AuthCookieName { get; private set; }

        public string DeprecatedAuthCookiePath { get; private set; }

        public string DeprecatedAuthCookieName { get; private set; }

        public string Browser { get; private set; }

        public string SqlStatementEncoding { get; private set; }

        public string UsernameCfg { get; private set; }

        public string PasswordCfg { get; private set; }

        public string IeracunCfg { get; private set; }

        public string ParseFileCfg { get; private set; }

        public bool AutoUpdate { get; private set; }

        public bool AutoUpdateOverride { get; private set; }

        public bool WriteToConsole { get; private set; }

        public string AttachmentListPath { get; private set; }

        public bool AutoConvertAllowedFormatsToPdf { get; private set; }

        public string[] IgnoreAuthParams { get; private set; }

        /// <summary>
        /// Returns defaultValue when the key is missing or empty. Strings come back untrimmed,
        /// while other types are trimmed first. A bool is true only for "true" in any case or "1",
        /// so "yes" reads as false. A non-numeric int value makes int.Parse throw. Enum names match
        /// case-insensitively. Any other target type throws.
        /// </summary>
        private static T Get<T>(string key, T defaultValue = default)
        {
            var value = System.Configuration.ConfigurationManager.AppSettings[key];
            if (string.IsNullOrEmpty(value))
                return defaultValue;

            var outType = typeof(T);

            if (outType == typeof(string))
                return (T)(object)value;

            value = value.Trim();

            if (outType == typeof(int))
                return (T)(object)int.Parse(value);

            if (outType == typeof(bool))
                return (T)(object)(string.Equals(value, bool.TrueString, StringComparison.OrdinalIgnoreCase) || string.Equals(value, "1", StringComparison.OrdinalIgnoreCase));

            if (outType.IsEnum)
                return (T)Enum.Parse(outType, value, true);

            throw new NotImplementedException($"Conversion from String to {outType.Name} is not implemented.");
        }

        /// <summary>
        /// Reads every setting with its default, then rewrites several of them in order. The cookie
        /// block turns AuthCookiePath from a folder into a full file path, so it must not run twice
        /// on the same instance.
        /// </summary>
        public static Config Init()
        {
            var config = new Config
            {
                ResponseLogLevel = Get("ResponseLogLevel", "basic"),
                ResponseType = Get("ResponseType", "default"),
                IncludeResponseMarkup = Get("IncludeResponseMarkup", true),
                ResponsePath = Get("ResponsePath", "ServerApiWrapper.txt"),
                ServerDomain = Get("ServerDomain", ""),
                ServerDirectory = Get("Directory", ""),
                ServerUrl = Get("ServerDomain", ""),
                ServerJsonRpcUrl = "",
                ServerProxy = Get("ServerProxy", ""),
                RequestTimeout = Get("requestTimeout", 100000),
                ResponseEncoding = Get("responseEncoding", "utf-8"),
                AuthCookiePath = Get("AuthCookiePath", ""),
                AuthCookieName = Get("AuthCookieName", "obnolix.e3.session"),
                DeprecatedAuthCookiePath = Get("AuthCookiePath", ""),
                DeprecatedAuthCookieName = "obnolix.e2.session",
                Browser = Get("Browser", "chrome"),
                SqlStatementEncoding = Get("sqlStatementEncoding", "utf-8"),
                UsernameCfg = Get("UserName", ""),
                PasswordCfg = Get("Password", ""),
                IeracunCfg = Get("ieracuni", ""),
                ParseFileCfg = Get("parseFileUrl", ""),
                AutoUpdate = Get("AutoUpdate", false),
                AutoUpdateOverride = Get("AutoUpdateOverride", false),
                WriteToConsole = false,
                AttachmentListPath = Get("AttachmentListPath", ""),
                AutoConvertAllowedFormatsToPdf = Get("AutoConvertAllowedFormatsToPdf", false),
                IgnoreAuthParams = new[]
                {
                    "help",
                    "authenticate",
                    "signout",
                    "version",
                    "update"
                }
            };

            // Environment.Exit stops the process, so Init never returns an instance without a
            // server domain.
            if (string.IsNullOrEmpty(config.ServerDomain))
            {
                Console.Write("Server domain can not be empty!");
                Environment.Exit(-1);
            }
            else
            {
                if (!string.IsNullOrEmpty(config.ServerUrl) && !config.ServerUrl.EndsWith("/", StringComparison.Ordinal) &&
                    !Get("Directory", "").StartsWith("/", StringComparison.Ordinal))
                    config.ServerUrl += "/";

                config.ServerUrl += Get("Directory", "");

                if (!string.IsNullOrEmpty(config.ServerUrl) && !config.ServerUrl.EndsWith("/", StringComparison.Ordinal))
                    config.ServerUrl += "/";

                config.ServerJsonRpcUrl = config.ServerDomain;

                if (!config.ServerDomain.EndsWith("/", StringComparison.Ordinal))
                    config.ServerJsonRpcUrl += "/";

                config.ServerJsonRpcUrl += Get("Directory", "").Replace("/", "");

                if (!string.IsNullOrEmpty(config.ServerJsonRpcUrl) && !config.ServerJsonRpcUrl.EndsWith("/", StringComparison.Ordinal))
                    config.ServerJsonRpcUrl += "/";

                config.ServerJsonRpcUrl += "json.rpc";
            }

            // An empty setting falls back to a Cookies folder under the user's roaming application
            // data. After a trailing backslash is ensured, the old cookie file and the current
            // cookie file are both placed in that folder.
            if (string.IsNullOrEmpty(config.AuthCookiePath))
                config.AuthCookiePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\Cookies\";

            if (!config.AuthCookiePath.EndsWith(@"\"))
                config.AuthCookiePath += @"\";

            config.DeprecatedAuthCookiePath = $"{config.AuthCookiePath}obnolix.e2.session";
            if (string.IsNullOrEmpty(config.AuthCookieName))
                config.AuthCookiePath += "obnolix.e3.session";
            else
                config.AuthCookiePath += config.AuthCookieName;

            if (!ConfigurationManagerHelper.Exists())
            {
                Console.Write("Config file doesn't exist!");
                Environment.Exit(-1);
            }

            // The folder part is found by removing the text after the last backslash. For example,
            // "C:\logs\out.txt" checks "C:\logs\", while a bare file name yields an empty folder
            // and skips the check.
            if (string.IsNullOrEmpty(config.ResponsePath))
                config.ResponsePath = "ServerApiWrapper.txt";
            else
            {
                var path = config.ResponsePath.Replace(config.ResponsePath.Split('\\')[(config.ResponsePath.Split('\\').Length - 1)], "");
                if (!string.IsNullOrEmpty(path))
                    if (!System.IO.Directory.Exists(path))
                    {
                        Console.WriteLine("Given path to response file doesn't exist!");
                        Environment.Exit(-1);
                    }
            }

            // The first run stores ResponsePath in a per-user environment variable. Later runs
            // take the stored value over the configured one, so editing the setting has no effect
            // while the variable exists.
            if (Environment.GetEnvironmentVariable("obnolixWrapperResponse", EnvironmentVariableTarget.User) == null)
                Environment.SetEnvironmentVariable("obnolixWrapperResponse", config.ResponsePath, EnvironmentVariableTarget.User);
            else
                config.ResponsePath = Environment.GetEnvironmentVariable("obnolixWrapperResponse", EnvironmentVariableTarget.User);

            // Known short names are mapped to executable file names; any other value is kept as
            // written.
            if (string.Equals(config.Browser, "ie", StringComparison.OrdinalIgnoreCase))
                config.Browser = "iexplore.exe";
            else if (string.Equals(config.Browser, "chrome", StringComparison.OrdinalIgnoreCase))
                config.Browser = "chrome.exe";

            else if (string.Equals(config.Browser, "mozilla", StringComparison.OrdinalIgnoreCase) || string.Equals(config.Browser, "firefox", StringComparison.OrdinalIgnoreCase))
                config.Browser = "firefox.exe";
            else if (string.Equals(config.Browser, "opera", StringComparison.OrdinalIgnoreCase))
                config.Browser = "opera.exe";

            // Console output can only be turned on by the command-line argument "console" or
            // "/console", never by configuration.
            if (Program.Arguments.ArgPatternIgnored.Contains("console") || Program.Arguments.ArgPatternIgnored.Contains("/console"))
                config.WriteToConsole = true;


            // AutoUpdateOverride forces AutoUpdate on regardless of its own setting.
            if (config.AutoUpdateOverride && !config.AutoUpdate)
                config.AutoUpdate = true;

            return config;
        }
    }
}
