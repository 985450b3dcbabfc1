using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Obnolix.ApiWrapper.Support;

namespace Obnolix.ApiWrapper
{
    /// <summary>
    /// The commands that Program.HandleCommand hands on: the methods marked with
    /// InteractiveCommandAttribute, each taking the command line, described by their
    /// InteractiveCommandParameterAttribute entries.
    /// </summary>
    public class BuiltInCommandSet
    {
        private readonly Config _config;
        private readonly JsonRpcClient _client;
        private readonly TextWriter _output;

        public BuiltInCommandSet(Config config, JsonRpcClient client, TextWriter output)
        {
            _config = config;
            _client = client;
            _output = output;
        }

        /// <summary>
        /// False for a name no command carries. A command's exception comes back in
        /// handledException.
        /// </summary>
        public bool TryExecute(string command, CmdLineArguments arguments, out Exception handledException)
        {
            handledException = null;
            MethodInfo method = Commands().FirstOrDefault(m => string.Equals(m.GetCustomAttribute<InteractiveCommandAttribute>().Name, command, StringComparison.OrdinalIgnoreCase));
            if (method == null)
                return false;
            try
            {
                method.Invoke(this, new object[] { arguments });
            }
            catch (TargetInvocationException ex)
            {
                handledException = ex.InnerException;
            }
            return true;
        }

        private static IEnumerable<MethodInfo> Commands()
        {
            return typeof(BuiltInCommandSet).GetMethods().Where(m => m.GetCustomAttribute<InteractiveCommandAttribute>() != null);
        }

        [InteractiveCommand("help", Description = "Lists the commands with their parameters.")]
        public void Help(CmdLineArguments arguments)
        {
            foreach (MethodInfo method in Commands())
            {
                var command = method.GetCustomAttribute<InteractiveCommandAttribute>();
                _output.WriteLine(command.Name + " - " + command.Description);
                foreach (var parameter in method.GetCustomAttributes<InteractiveCommandParameterAttribute>())
                    _output.WriteLine("    " + parameter.Name + " - " + parameter.Description);
            }
        }

        [InteractiveCommand("dl", Description = "Downloads the PF_eRacuni invoices of a status with their attachments and marks them Prevzet-ERP.")]
        [InteractiveCommandParameter("status", Description = "Status of the invoices to download.")]
        [InteractiveCommandParameter("folder", Description = "Existing folder to download into.")]
        public void Dl(CmdLineArguments arguments)
        {
            Download(arguments, true);
        }

        [InteractiveCommand("dlonly", Description = "Downloads the PF_eRacuni invoices of a status with their attachments, without marking them.")]
        [InteractiveCommandParameter("status", Description = "Status of the invoices to download.")]
        [InteractiveCommandParameter("folder", Description = "Existing folder to download into.")]
        public void DlOnly(CmdLineArguments arguments)
        {
            Download(arguments, false);
        }

        private void Download(CmdLineArguments arguments, bool markDownloaded)
        {
            if (arguments.ArgCount <= 2)
                throw new Exception("Dl;ERROR;Too few arguments provided!");
            string folder = arguments["arg3"];
            if (!Directory.Exists(folder))
                throw new Exception("Dl;ERROR; Given destination directory does not exist.");

            JToken response = E2Api.SendJsonRpcRequest(new List<string> { "Data.GetEntityData" }, new Dictionary<string, object>
            {
                { "entity", "isedico/PF_eRacuni" },
                { "filter", "Status = '" + arguments["arg2"].Replace("'", "''") + "'" },
                { "select", "Id,Racun,UjpZapSt,DatumUraPrejema" },
                { "format", "Flat" }
            });
            if (response == null || response["error"] != null)
                throw new Exception("Dl;ERROR;" + response?["error"]["data"]);
            var data = (JArray)response["result"]["data"];
            if (!data.HasValues)
            {
                Generic.CreateResponse(null, "Dl;OK;No data for given request!");
                return;
            }

            E2Api.DownloadInvoice(CookieHeader(), folder, true, data, out List<string> ids);
            if (markDownloaded)
            {
                E2Api.RetrievePfInvoiceBatchNum(out int batchNum);
                E2Api.UpdatePfInvoiceStatus(arguments, ids, batchNum);
            }
            Generic.CreateResponse(null, null);
        }

        [InteractiveCommand("dlfiles", Description = "Downloads stored files by their ids.")]
        [InteractiveCommandParameter("folder", Description = "Existing folder to download into.")]
        [InteractiveCommandParameter("ids", Description = "Comma-separated file ids.")]
        public void DlFiles(CmdLineArguments arguments)
        {
            if (arguments.ArgCount <= 2)
                throw new Exception("Dl;ERROR;Too few arguments provided!");
            string folder = arguments["arg2"];
            var files = arguments["arg3"].Split(',').Select(id => id.Trim())
                .ToDictionary(id => id, id => folder.TrimEnd('\\', '/') + "\\" + id);
            Generic.DownloadFiles(CookieHeader(), _config.ServerUrl, files, folder, out List<string> downloaded);
            foreach (string id in downloaded)
                Generic.CreateResponse(null, "Dl;OK;" + id, false);
            Generic.CreateResponse(null, null);
        }

        [InteractiveCommand("customrequest", Description = "Sends the JSON-RPC call, or the batch of calls, that a file holds and writes the answer.")]
        [InteractiveCommandParameter("file", Description = "JSON file: one {\"method\", \"params\"} object or an array of them.")]
        public void CustomRequest(CmdLineArguments arguments)
        {
            if (arguments.ArgCount <= 1)
                throw new Exception("CustomRequest;ERROR;Too few arguments provided!");
            JToken content = Generic.ParseJsonObject(Generic.GetFileContentAsText(arguments["arg2"]));
            Dictionary<string, object> request = Generic.PrepareRequestObjectFromJson(content);
            if (request == null)
                throw new FormatException("CustomRequest;ERROR;Given json is not in adequate format!");
            var methods = (List<string>)request["methodList"];
            var parameters = (List<Dictionary<string, object>>)request["reqParams"];

            JToken answer = content is JArray
                ? E2Api.SendJsonRpcRequestAsBatch(methods, parameters, false, out bool _)
                : E2Api.SendJsonRpcRequest(methods, parameters[0]);
            if (answer == null)
                return;

            if (!string.Equals(_config.ResponseType, "csv", StringComparison.OrdinalIgnoreCase))
            {
                Generic.CreateResponse(null, answer.ToString());
                return;
            }
            foreach (JToken item in answer is JArray ? answer.Children().ToList() : new List<JToken> { answer })
            {
                JToken rows = item["result"]?["data"];
                if (item["error"] != null)
                    Generic.CreateResponse(null, item.ToString(), false);
                else if (rows is JArray)
                {
                    DataTable table = JsonConvert.DeserializeObject<DataTable>(rows.ToString());
                    table.TableName = "data";
                    Generic.CreateResponse(null, table.ToCsv(";", _config.IncludeResponseMarkup).ToString(), false);
                }
            }
            Generic.CreateResponse(null, null);
        }

        /// <summary>
        /// The session cookie as a Cookie header, for the file downloads.
        /// </summary>
        private string CookieHeader()
        {
            var cookie = _client[_config.AuthCookieName];
            return cookie == null ? "" : cookie.Name + "=" + cookie.Value;
        }
    }
}
