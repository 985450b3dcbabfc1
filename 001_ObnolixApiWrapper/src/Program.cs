/*
 * Turns a command word and the arguments after it into JSON-RPC calls against a server, and
 * reports each outcome through Generic.CreateResponse. Main parses the arguments, loads Config and
 * builds the shared JsonRpcClient. Unless the arguments match Config.IgnoreAuthParams, it then
 * checks the session and may run an update before it switches on the first argument. Each command
 * case sends its requests through the E2Api, Auth or Generic helpers and writes progress lines
 * with false as the third CreateResponse argument, then mostly ends with a call that leaves that
 * flag out. Commands served by BuiltInCommandSet go through HandleCommand, which reports failures
 * and unknown commands the same way.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using Newtonsoft.Json.Linq;

namespace Obnolix.ApiWrapper
{
    /// <summary>
    /// Holds the process-wide state in static fields so that Main, HandleCommand and the helper
    /// classes share one Config, one argument set and one client for the whole run.
    /// </summary>
    public static class Program
    {
        #region Variables

        /// <summary>
        /// Assigned once at the start of Main. The authenticate command can change its ResponsePath
        /// for the rest of the run.
        /// </summary>
        public static Config Config;
        /// <summary>
        /// Parsed from the raw args at startup, and rebuilt from the same args with "autoupdate"
        /// added to the list when the update block takes its else branch.
        /// </summary>
        public static CmdLineArguments Arguments;
        /// <summary>
        /// Filled only by the authenticate command, with "username" and "password" keys taken from
        /// Config or from arguments two and three.
        /// </summary>
        public static Dictionary<string, string> UserAuth; 
        /// <summary>
        /// Created only after the argument-count check passes, so it stays null when Main returns
        /// early with the usage message.
        /// </summary>
        public static JsonRpcClient Client;

        #endregion

        #region Main

        /// <summary>
        /// Control runs in a fixed order: parse the arguments, load the config, check that there
        /// are arguments, build the client, check authentication and updates, then run exactly one
        /// command case chosen by the lowercased first argument. A case that throws is caught
        /// inside that case and reported, so the switch itself rarely lets an exception escape.
        /// </summary>
        private static void Main(string[] args)
        {
            //Read arguments and provided path from application config for file application response.
            Arguments = new CmdLineArguments(args, new List<string> { "console", "/console", "addtolog", "/addtolog" });
            //Read all local applcation config files. 
            Config = Config.Init();

            //Exit program while no arguments have been provided.
            if (Arguments.ArgCount == 0)
            {
                //Response output.
                Generic.CreateResponse(null, "Argument missing! Available are: authenticate, signout, " +
                                             "ieracun, perxmltodb, dl, dlonly, dlfiles, open, datacreate, file, getdata, customrequest, " +
                                             "ier_niok, tolocaldb, version, update." +
                                             "", true);

                // Returning here means no client is built and no request is sent. The usage
                // message above is the only output.
                return;
            }

            //New JSON-RPC request object.
            Client = new JsonRpcClient(Config.ServerJsonRpcUrl)
            {
                FullJsonRpcReponse = true
                ,RequestTimeout = Config.RequestTimeout
                ,ProxyUrl = Config.ServerProxy
            };

            // The whole authentication and update block is skipped when ContainsValues matches the
            // arguments against Config.IgnoreAuthParams, so those commands run without a session
            // check.
            if (!Arguments.ContainsValues(Config.IgnoreAuthParams))
            {
                //Force exit if user is not authenticated.
                var exitWithError = true;
                // Passed on as writeToResponse. It becomes true only for "autoupdateauth", so the
                // authentication check itself writes its result in that case.
                var invalidAuthToWrite = false;

                // ## Do a version check, force exit and do auto-update, if new version is available.
                if (Arguments.ContainsValue("autoupdate") || Arguments.ContainsValue("autoupdateauth"))
                {
                    // After an update run, a failed authentication check must not emit the extra
                    // closing CreateResponse call below, so the flag is cleared here.
                    exitWithError = false;

                    //Workaround since before version 1.0.0.30, arguments were spillt into INFO object in JSON response.
                    Generic.CreateResponse(null, "\r\nUpdate;OK;Latest version successfully installed.", false);
                    // With plain "autoupdate" the success line and a closing call are written and
                    // Main returns before authentication. With "autoupdateauth" the code goes on
                    // to the authentication check.
                    if (Arguments.ContainsValue("autoupdate"))
                    {
                        //Exit program as soon as the new version has been provided.
                        Generic.CreateResponse(null, null, true, null, false);
                        return;
                    }
                    else
                    {
                        //If endpoint provided parameter 'autoupdateauth' continue with authentication workflow.
                        //This is used when first authenticating, so a new version from endpoint can be provided.
                        invalidAuthToWrite = true;
                    }
                }

                //Force exit if user is not authenticated.
                // Only a failure ends the response here; on success the command ends it, and
                // "autoupdateauth" ends it in the check itself.
                if (!Auth.IsAuthenticated(writeToResponse: invalidAuthToWrite))
                {
                    // When the check fails, the closing call is made only outside the update
                    // paths. Main returns either way, so no command runs without a session.
                    if (exitWithError)
                        Generic.CreateResponse(null, null);
                    return;
                }
                
                // ## Do a version check, force exit and do auto-update, if new version is available.
                if (Config.AutoUpdateOverride)
                {
                    // The update check is skipped when the run is already an update run or a
                    // version query, so it cannot start again from inside itself.
                    if (!Arguments.ContainsValue("autoupdate") && !Arguments.ContainsValue("autoupdateauth") && !Arguments.ContainsValue("version"))
                    {
                        // TryUpdate is given a client in the non-full response mode. The flag is
                        // turned back on afterwards, so every command below sees full JSON-RPC
                        // responses.
                        Client.FullJsonRpcReponse = false;

                        //If an update has ben installed and relaunched, exit program to prevent any further action.
                        if (E2Api.TryUpdate(Client))
                            return;
                        
                        //Reset full json rpc to true.
                        Client.FullJsonRpcReponse = true;
                    }
                    else
                    {
                        //Ignore any arguments for the test version.
                        Arguments = new CmdLineArguments(args, new List<string>
                        {
                            "console", "/console", "addtolog", "/addtolog", "autoupdate"
                        });
                    }
                }
            }

            // The first argument picks the command, compared in lowercase, so "Version" and
            // "VERSION" both reach the version case.
            switch (Arguments["arg1"].ToLower())
            {
                #region Version

                case "version":
                    try
                    {
                        // Sends a single AutoUpdate.GetVersion call with an id parameter of "daw".
                        // The reply's "result" value is read below as the server's version.
                        JToken versionResponse = E2Api.SendJsonRpcRequest(
                            new List<string> { "AutoUpdate.GetVersion" },
                            new Dictionary<string, object>
                            {
                                {"id", "daw"}
                            });

                        // A null reply becomes an exception, so the catch below reports it in the
                        // same way as any other failure of this command.
                        if (versionResponse == null)
                            throw new Exception("Version;ERROR;Error parsing Json object!");

                        // The local version comes from this program's assembly, and the server
                        // version comes from the "result" field of AutoUpdate.GetVersion.
                        Generic.CreateResponse(null, "Version;OK;Current:" + Assembly.GetExecutingAssembly().GetName().Version + ";Actual:" + versionResponse.Value<string>("result"));
                    }
                    catch (Exception ex)
                    {
                        // The exception text goes in as the first argument and a fixed message as
                        // the second, so the underlying detail is kept apart from the status line.
                        Generic.CreateResponse(ex.Message, "Internal program exception thrown!");
                    }

                    break;

                #endregion

                #region Update

                case "update":
                    try
                    {
                        // Not reset afterwards, because this command ends the run once the calls
                        // below finish.
                        Client.FullJsonRpcReponse = false;

                        //Update has been found and installed, exit.
                        if (E2Api.TryUpdate(Client))
                            Generic.CreateResponse(null, "Update;OK;Latest version successfully installed.", false);

                        Generic.CreateResponse(null, null);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, "Update;ERROR;The process terminated unexpectedly.");
                    }
                    break;

                #endregion

                #region Authenticate

                case "authenticate":
                try
                {
                    // The argument count picks where the credentials and the response path come
                    // from. Any other count leaves UserAuth as it was (null in a fresh run), so
                    // the username lookup below throws and the catch reports the message.
                    switch (Arguments.ArgCount)
                    {
                        //Base Scenario - Using config credentials to authenticate
                        case 1:
                        {
                            //Make sure username & password are not null.
                            if(Config.UsernameCfg == null || Config.PasswordCfg == null)
                                return;

                            // A single argument means the user name and password come from Config.
                            // If either is null, Main returns without any CreateResponse call.
                            UserAuth = new Dictionary<string, string>
                            {
                                {"username", Config.UsernameCfg},
                                {"password", Config.PasswordCfg}
                            };
                            break;
                        }

                        //Provide response path by using config credentials
                        case 2:
                            //Make sure username & password are not null.
                            if(Config.UsernameCfg == null || Config.PasswordCfg == null)
                                return;

                            // Two arguments use the Config credentials, and the second argument is
                            // a response path that must pass both file checks before it is stored.
                            UserAuth = new Dictionary<string, string>
                            {
                                {"username", Config.UsernameCfg},
                                {"password", Config.PasswordCfg}
                            };

                            string fileWarning;
                            // Because of short-circuit evaluation, the existence check runs only
                            // when the validity check passes. Whichever check fails leaves its
                            // text in fileWarning, and that text becomes the exception message.
                            if (!Generic.ChechFileIfValid(Arguments["arg2"], out fileWarning) || !Generic.CheckFileIfExists(Arguments["arg2"], out fileWarning))
                            {
                                throw new Exception(fileWarning);
                            }

                            //Set response path as system variable or argument - work around for other wrappers since they do not support setting system environment variables.
                            Environment.SetEnvironmentVariable("obnolixWrapperResponse", Arguments["arg2"], EnvironmentVariableTarget.User);
                            // EnvironmentVariableTarget.User stores the path for the user account
                            // so that later processes can read it. Setting Config.ResponsePath
                            // applies it to the output of this run as well.
                            Config.ResponsePath = Arguments["arg2"];

                            break;

                        //Provide different credentials then default config
                        case 3:
                        case 4:
                            // Three or four arguments take the user name from argument two and the
                            // password from argument three. A fourth argument is stored as the
                            // response path without the file checks used in the two-argument case.
                            UserAuth = new Dictionary<string, string>
                            {
                                {"username", Arguments["arg2"]},
                                {"password", Arguments["arg3"]}
                            };

                            if (Arguments.ArgCount == 4)
                            {
                                //Set response path as system variable or argument - work around for other wrappers since they do not support setting system environment variables.
                                Environment.SetEnvironmentVariable("obnolixWrapperResponse", Arguments["arg4"], EnvironmentVariableTarget.User);
                                Config.ResponsePath = Arguments["arg4"];
                            }
                            break;
                    }

                    // Stays null unless authentication fails, in which case it carries the full
                    // error response as the first CreateResponse argument.
                    string errorResponse = null;
                    string authResponse;
                    // An existing session for this user name skips the sign-in request, and the
                    // reply is then built from Auth.SessionInfo instead.
                    if (!Auth.IsAuthenticated(UserAuth["username"], false, false, true))
                    {
                        JToken authErrorResponse;

                        // On failure Authenticate returns the server's error token through the out
                        // parameter, which feeds both the detail text and the status line.
                        if (!Auth.Authenticate(UserAuth, out authErrorResponse))
                        {
                            errorResponse = authErrorResponse?.ToString();

                            // This assumes an authentication error response always has an
                            // error.message field; a failed request has already been reported.
                            authResponse = "Authentication;ERROR;" + authErrorResponse?["error"]["message"];
                        }
                        else
                        {
                            // The trailing line break ends the status line before any update
                            // output that TryUpdate may add.
                            authResponse = "Authentication;OK;Session successfully initiated for user '" + UserAuth["username"] + "'\r\n";
                        }
                    }
                    else
                    {
                        // Reads the "User" and "Organisation" entries that the session check
                        // placed in Auth.SessionInfo.
                        authResponse = "Authentication;OK;User.Name:" + Auth.SessionInfo["User"] + ";Organization.Title:" + Auth.SessionInfo["Organisation"] + "\r\n";
                    }

                    //Auto-update if necesary
                    if (authResponse.Contains("Authentication;OK") && Config.AutoUpdate)
                    {
                        Client.FullJsonRpcReponse = false;

                        E2Api.TryUpdate(Client, "autoupdateauth", false);
                    }

                    // Written after the update attempt, so the authentication result is the last
                    // line the command produces.
                    Generic.CreateResponse(errorResponse, authResponse);
                }
                catch (Exception ex)
                {
                    Generic.CreateResponse(ex.Message, ex.Message);
                }
                break;

                #endregion

                #region Signout

                case "signout":
                try
                {
                    JToken signOutResponse;
                    // SignOut returns false together with the server's error token. The ?.
                    // operators turn a null token into empty text rather than throwing.
                    if (!Auth.SignOut(out signOutResponse))
                    {
                        Generic.CreateResponse(signOutResponse?.ToString(),
                            "Signout;ERROR;" + signOutResponse?["error"]["message"]);
                    }
                    else
                    {
                        Generic.CreateResponse(null,
                            "Signout;OK;Session successfully terminated");
                    }
                }
                catch (Exception ex)
                {
                    Generic.CreateResponse(ex.Message, "Internal program exception thrown!");
                }
                break;

                #endregion
        
                #region Ieracun

                case "ieracun":
                    try 
                    {   
                        // The command needs at least the second argument, which is passed to
                        // CreateIfInvoice as its first parameter.
                        if (Arguments.ArgCount <= 1)
                            throw new Exception("Ieracun;ERROR;Too few arguments provided!");

                        if (Arguments.ArgCount == 2)
                        {
                            // With exactly two arguments every option takes its default:
                            // "IF_eRacuni" and "Racun" are passed directly, and the rest are null
                            // or fixed flags.
                            E2Api.CreateIfInvoice(Arguments["arg2"], null, true, "IF_eRacuni", "Racun", null, true, null, false, true);

                            Generic.CreateResponse(null, null);
                        }
                        else
                        {
                            string vatValue;
                            string sendersAddress;
                            string receiversAddress;
                            string customerInvoiceNumber;
                            bool openCreatedObject;
                            bool autoSend;

                            // A "V#" argument supplies the value passed as the second
                            // CreateIfInvoice parameter. It must pass both file checks, and the
                            // first failing check's text is thrown.
                            if (Arguments.ContainsValueByPrefix("V#", out vatValue))
                            {
                                string fileWarning;
                                if (!Generic.ChechFileIfValid(vatValue, out fileWarning) || !Generic.CheckFileIfExists(vatValue, out fileWarning))
                                {
                                    throw new Exception(fileWarning);
                                }
                            }

                            string attachmentValue;
                            // A "S#" argument with an empty value switches to
                            // Config.AttachmentListPath, which must pass both file checks first. A
                            // non-empty value is passed on as given.
                            if (Arguments.ContainsValueByPrefix("S#", out attachmentValue) && string.IsNullOrEmpty(attachmentValue))
                            {
                                string fileWarning;
                                if (!Generic.ChechFileIfValid(Config.AttachmentListPath, out fileWarning) || !Generic.CheckFileIfExists(Config.AttachmentListPath, out fileWarning))
                                {
                                    throw new Exception(fileWarning);
                                }
                                attachmentValue = Config.AttachmentListPath;
                            }

                            // The out parameter is assigned before the conditional reads it, so
                            // the variable keeps the matched value when the prefix is found and
                            // "IF_eRacuni" otherwise. The next two lines use "Racun" and an empty
                            // string as their fallbacks in the same way.
                            sendersAddress = Arguments.ContainsValueByPrefix("E#", out sendersAddress) ? sendersAddress : "IF_eRacuni";
                            receiversAddress = Arguments.ContainsValueByPrefix("F#", out receiversAddress) ? receiversAddress : "Racun";
                            customerInvoiceNumber = Arguments.ContainsValueByPrefix("P#", out customerInvoiceNumber) ? customerInvoiceNumber : "";

                            // These flags are plain argument values that can appear at any
                            // position after the command.
                            openCreatedObject = Arguments.ContainsValue("open");
                            autoSend = Arguments.ContainsValue("autosend");

                            JObject ifResponse = E2Api.CreateIfInvoice(Arguments["arg2"], vatValue, true, sendersAddress,
                                receiversAddress, customerInvoiceNumber, true, attachmentValue, autoSend, true);

                            //Prints and inserts to database information about invoice processing request.
                            if (ifResponse != null && ifResponse.GetValue("result") != null)
                            {
                                Generic.CreateResponse(null, ifResponse.GetValue("result").ToString(), false);


                                //Opens transaction document in local browser. Open single or first of multiple results.
                                if (openCreatedObject && !string.IsNullOrEmpty(ifResponse.GetValue("id").ToString()))
                                {
                                    Generic.OpenBrowser(ifResponse.GetValue("id").ToString(), Config.IeracunCfg, false);
                                }
                            }

                            // Closes the command's output after the optional result line and
                            // browser step.
                            Generic.CreateResponse(null, null);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Failures here, including the ones from the argument and file checks, are
                        // reported with the message as the second argument and no detail text.
                        Generic.CreateResponse(null, ex.Message);
                    }
                    break;

                #endregion

                #region IeracunCustom

                // Not listed in the usage message at the start of Main, but dispatched in the same
                // way as the other commands.
                case "ieracuncustom":
                    try 
                    {   
                        if (Arguments.ArgCount <= 1)
                            throw new Exception("Ieracuncustom;ERROR;Too few arguments provided!");

                        //Used as default creation logic - no additional parameters.
                        JObject ifResponse = E2Api.CreateIfInvoice(Arguments["arg2"], null);

                        if (ifResponse.GetValue("result") != null)
                        {
                            Generic.CreateResponse(null, ifResponse.GetValue("result").ToString(), false);
                        }

                        //Opens transaction document in local browser. Open single or first of multiple results.
                        //No auto auth for now because of custom request, it may or may not be needed.
                        if (Arguments.ArgCount == 3 && Arguments.ContainsValue("open") && !string.IsNullOrEmpty(ifResponse.GetValue("result")["values"][0]["id"].ToString()))
                        {
                            Generic.OpenBrowser(ifResponse.GetValue("result")["values"][0]["id"].ToString(), Config.IeracunCfg, false);
                        }
                        Generic.CreateResponse(null, null);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(null, ex.Message);
                    }
                    break;

                #endregion

                #region Open

                case "open":
                try
                {
                    if (Arguments.ArgCount <= 1)
                        throw new Exception("Open;ERROR;Too few arguments provided!");

                    //Opens transaction document in local browser. Runs original JS script to validate transferred data elements.
                    Generic.OpenBrowser("", Arguments["arg2"], false, false);

                    Generic.CreateResponse(null, null);
                }
                catch (Exception ex)
                {
                    Generic.CreateResponse(ex.Message, "Internal program exception thrown!");
                }
                break;

                #endregion

                #region DataCreate

                case "datacreate":
                    try
                    {
                        // Needs both the second and third arguments: the second is passed as the
                        // sender value and the third as the file value.
                        if (Arguments.ArgCount <= 2)
                            throw new Exception("Datacreate;ERROR;Too few arguments provided!");

                        string invoiceUrl = "";

                        // The first parameter is null because this command builds the invoice from
                        // the third argument instead.
                        JObject ifResponse = E2Api.CreateIfInvoice(null, Arguments["arg3"], false, Arguments["arg2"], "Racun");

                        //Prints and inserts to database information about invoice processing request.
                        if (ifResponse.GetValue("result") != null)
                        {
                            // The result is parsed again from its text, so the code below works on
                            // a fresh JObject and not on the token inside the response.
                            JObject resultObj = (JObject) Generic.ParseJsonObject(ifResponse.GetValue("result").ToString());
                            if (resultObj.GetValue("values") != null)
                            {
                                string tempValue = resultObj.GetValue("values").ToString();
                                // Cutting off the first and last characters turns the text of a
                                // one-element array into the text of that element. For example,
                                // [{"id":"7"}] becomes {"id":"7"}, wrapped in the whitespace that
                                // ToString adds. So the code expects "values" to hold exactly one
                                // object.
                                tempValue = tempValue.Substring(1, tempValue.Length - 2);
                                JObject valuesObj = (JObject)Generic.ParseJsonObject(tempValue);
                                if (valuesObj.GetValue("id") != null)
                                {
                                    invoiceUrl = valuesObj.GetValue("id").ToString();
                                }
                            }
                        }

                        //Parameter stating that this is POSTOPEK, so opens in browser, otherwise not for 'Potrditi'.
                        if (Arguments.ArgCount == 4 && Arguments.ContainsValue("postopek") && !string.IsNullOrEmpty(invoiceUrl))
                        {
                            Generic.OpenBrowser(invoiceUrl, Arguments["arg4"]);
                        }
                        
                        Generic.CreateResponse(null, null);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, ex.Message);
                    }
                    break;

                #endregion

                #region File

                case "file":
                try
                {
                    if (Arguments.ArgCount <= 1)
                        throw new Exception("File;ERROR;Too few arguments provided!");

                    IDictionary<string, object> customFields = new Dictionary<string, object>();

                    // A third argument starting with "stack" adds a Data.Create record for the
                    // uploaded file. Without it, only the upload runs.
                    if (Arguments.ArgCount >= 3 && Arguments["arg3"].StartsWith("stack"))
                    {
                        // The group holds the text from the first "[" to the last "]". For
                        // example, "stack[ABC,SRC]" gives "ABC,SRC", which splits into two parts.
                        // Plain "stack" has no match, so the group is empty and the split yields
                        // one empty part.
                        string[] matchedValues = Regex.Match(Arguments["arg3"], @"\[([^)]*)\]").Groups[1].Value.Split(',');
                        // One non-empty part sets only Key, and two parts set Key and Source.
                        // Anything else throws, including "stack", "stack[,SRC]" or
                        // "stack[a,b,c]".
                        if (matchedValues.Length == 1 && !string.IsNullOrEmpty(matchedValues[0]))
                        {
                            customFields = new Dictionary<string, object>
                            {
                                {"Key", matchedValues[0]}
                            };
                        }
                        else if (matchedValues.Length == 2 && !string.IsNullOrEmpty(matchedValues[0]))
                        {
                            customFields = new Dictionary<string, object>
                            {
                                {"Key", matchedValues[0]},
                                {"Source", matchedValues[1]}
                            };
                        }
                        else
                        {
                            throw new Exception("File;ERROR;Parameter \"stack\" not in valid format.");
                        }

                        // These fields are added only in the stack case. DateTime.Now is local
                        // time, and UserUpload comes from the session read during authentication.
                        customFields.Add("FileName", Path.GetFileName(Arguments["arg2"]));
                        customFields.Add("DateTimeUpload", DateTime.Now);
                        customFields.Add("UserUpload", Auth.SessionInfo["User"]);
                        customFields.Add("Downloaded", false);
                    }

                    // The upload runs whether or not a stack record is wanted.
                    JObject uploadResponse = Generic.UploadFile(Arguments["arg2"]);

                    if (uploadResponse != null)
                    {
                        string fileId = null;
                        // An "error" member means no file id is read, so fileId stays null and the
                        // Data.Create step below is skipped.
                        if (uploadResponse.GetValue("error") != null)
                        {
                            Generic.CreateResponse(uploadResponse.GetValue("error").ToString(), "UploadFile;ERROR", false);
                        }
                        else
                        {
                            //Get the file ID from upload request.
                            fileId = uploadResponse.GetValue("id").ToString();


                            // The whole upload response is passed as the first argument and the
                            // new id goes in the status line.
                            Generic.CreateResponse(uploadResponse.ToString(), "UploadFile;OK;" + fileId, false);
                        }

                        //DAW is trying to Update entity data in the table STACK by creating a new object with the asociated file.
                        if(fileId != null && Arguments.ArgCount >= 3 && Arguments["arg3"].StartsWith("stack"))
                        {
                            //Add cutom field value which is not opitional in the stack or Data.Create API
                            customFields.Add("FileLocation", $"File/{fileId}");

                            List<string> methods = new List<string>();
                            List<Dictionary<string, object>> parameters = new List<Dictionary<string, object>>();
                            
                            //Pass method and asociated parameters.
                            methods.Add("Data.Create");
                            // Both lists hold a single entry, and only the first element of each
                            // is sent below.
                            parameters.Add(new Dictionary<string, object>
                                {
                                    {"entity", "obnolix/OTH_UploadDownloadExternalFiles"},
                                    {"values", customFields},
                                    {"format", "Flat"}
                                });

                            // A single request goes out, using the first method and the first
                            // parameter set.
                            JToken dataCreateResponse = E2Api.SendJsonRpcRequest(methods, parameters[0]);

                            //There is an 'error' element, probably invalid method or system setup in BO.
                            if (dataCreateResponse[("error")] != null)
                            {
                                // Thrown after the upload has already been reported as OK, so the
                                // catch adds a second line with the error's "data" text.
                                throw new Exception($"File;ERROR;{dataCreateResponse["error"]["data"]}");
                            }
                        }

                    }
                    // Reached also when the upload returns null, in which case nothing was
                    // reported before this closing call.
                    Generic.CreateResponse(null, null);
                }
                catch (Exception ex)
                {
                    Generic.CreateResponse(null, ex.Message);
                }
                break;

                #endregion

                #region GetData

                case "getdata":
                    try
                    {   
                        if (Arguments.ArgCount <= 1)
                            throw new Exception("Getdata;ERROR;Too few arguments provided!");
                        
                        JToken response;

                        // Both branches send the same Data.GetEntityData request with an empty
                        // filter and the "Full" format. Three arguments require the third to be
                        // "full" in any letter case, and any other value throws.
                        if (Arguments.ArgCount == 3)
                        {
                            if(string.Equals(Arguments["arg3"], "full", StringComparison.OrdinalIgnoreCase))
                            {
                                response = E2Api.SendJsonRpcRequest(
                                    new List<string> { "Data.GetEntityData" }, 
                                    new Dictionary<string, object>
                                    {
                                        { "entity", Arguments["arg2"] }, 
                                        { "filter", "" },
                                        { "format", "Full" }
                                    });

                                if (response == null)
                                    throw new Exception("Data.GetData;ERROR;Error parsing Json object!");

                                // The entity name goes into the status line, and no detail text is
                                // passed.
                                Generic.CreateResponse(null, "Data.GetData;OK;" + Arguments["arg2"] + "\r\n" + response["result"]["data"]);
                            }
                            else
                            {
                                throw new Exception("Data.GetData;ERROR;Invalid GetEntityData API format type!");
                            }
                        }
                        else
                        {
                            // Used for two arguments and also for four or more, since only exactly
                            // three takes the branch above.
                            response = E2Api.SendJsonRpcRequest(
                                new List<string> { "Data.GetEntityData" }, 
                                new Dictionary<string, object>
                                {
                                    { "entity", Arguments["arg2"] }, 
                                    { "filter", "" },
                                    { "format", "Full" }
                                });

                            if (response == null)
                                throw new Exception("Data.GetData;ERROR;Error parsing Json object!");

                            // Unlike the three-argument form, the full response is passed as the
                            // first argument.
                            Generic.CreateResponse(response.ToString(), "Data.GetData;OK\r\n" + response["result"]["data"]);
                        }
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, ex.Message);
                    }
                    break;

                #endregion

                #region Perxmltodb

                case "perxmltodb":
                    try
                    {   
                        // Needs arguments two to four: the status filter value, the local path and
                        // the XML files path.
                        if (Arguments.ArgCount <= 3)
                            throw new Exception("Perxmltodb;ERROR;Too few arguments provided!");

                        List<string> methods = new List<string> { "Extension.Execute" };
                        
                        // Runs the "eInvoiceImporter" extension for the current local day only.
                        // FromDate and ToDate are the same "yyyy-MM-dd" text, with a four-digit
                        // year and two-digit month and day.
                        Dictionary<string, object> parameters = new Dictionary<string, object>
                        {
                            { "extension", "eInvoiceImporter" },
                            { "args",  new Dictionary<string, object>
                                {
                                    {"Import", true},
                                    {"FromDate", DateTime.Now.ToString("yyyy-MM-dd")},
                                    {"ToDate", DateTime.Now.ToString("yyyy-MM-dd")},
                                    {"CheckDelivery", true},
                                    {"Service", "Auto"},
                                    {"Environment", "Prod"}
                                }
                            }
                        };

                        // The importer's outcome is written as a progress line, but an error does
                        // not stop the download steps below.
                        JToken importUjpResponse = E2Api.SendJsonRpcRequest(methods, parameters);
                        //There is an 'error' element, probably invalid method or system setup in BO.
                        if (importUjpResponse[("error")] != null)
                        {
                            Generic.CreateResponse(importUjpResponse["error"].ToString(), "Perxmltodb;ERROR;UJPnetInvoiceImporter", false);
                        }
                        else
                        {
                            Generic.CreateResponse(null, "Perxmltodb;OK;UJPnetInvoiceImporter", false);
                        }

                        // The second argument is placed between single quotes as the Status value.
                        // For an argument X, the filter ends with Status = 'X'.
                        JToken getEntityDataResponse = E2Api.SendJsonRpcRequest(
                            new List<string> { "Data.GetEntityData" }, 
                            new Dictionary<string, object>
                            {
                                { "entity", "ixnetro/PF_eRacuni" }, 
                                { "filter", "Racun <> null AND Racun <> '' AND Status = '" + Arguments["arg2"] + "'" }, 
                                { "select", "Id,Racun,Status,DatumUraPrejema,ZnesekRacuna,NjihovaStevilka,UjpZapSt,St_eRacuna,IzdajateljNaziv,IzdajateljDavcna" }, 
                                { "format", "Full" }
                            });

                        // The JObject indexer returns null for a missing "result", and casting
                        // that null is allowed, so the check below handles this case.
                        JObject resultData = (JObject)getEntityDataResponse["result"];
                        if(resultData == null)
                        {
                            // This runs only when "result" is null, so the whole answer is logged.
                            Generic.CreateResponse(getEntityDataResponse.ToString(), "Perxmltodb;ERROR;Error parsing Json object for Data.GetEntityData!");
                            // Leaves the switch after a two-argument CreateResponse, so no item is
                            // processed.
                            break;
                        }

                        JToken dataCollection = resultData.GetValue("data");

                        string localPath = Arguments["arg3"];
                        string xmlFilesPath = Arguments["arg4"];

                        //Equals '[]' - Valid response but no files.
                        if(dataCollection.Type == JTokenType.Array && !dataCollection.HasValues)
                        {
                            Generic.CreateResponse(null, "Perxmltodb;OK;No data for given request!");
                            break;
                        }

                        int batchCollectionNum;
                        // Fetched once before the loop, so every record updated in this run shares
                        // the same batch number.
                        E2Api.RetrievePfInvoiceBatchNum(out batchCollectionNum);

                        // Each element of "data" must be a JObject for this loop's cast.
                        foreach (JObject collectionItem in dataCollection)
                        {
                            string invoiceVomUrl = "";
                            if (collectionItem.GetValue("Racun") != null)
                            {
                                invoiceVomUrl = collectionItem.GetValue("Racun").ToString();
                                //Remove the token element from Racun link.
                                invoiceVomUrl = invoiceVomUrl.Replace(invoiceVomUrl.Substring(invoiceVomUrl.IndexOf("?", StringComparison.Ordinal), invoiceVomUrl.Length - invoiceVomUrl.IndexOf("?", StringComparison.Ordinal)), "");
                            }


                            // Starts as an empty object. With five arguments and a fifth that is
                            // not "tofile", no parse runs, neither check below matches, and the
                            // record is skipped without a status update.
                            JToken xmlParseResponse = new JObject();
                            if (Arguments.ArgCount == 5)
                            {
                                // With five arguments the parse runs only for "tofile" (any letter
                                // case), and the call relies on the default for its last
                                // parameter.
                                if (string.Equals(Arguments["arg5"], "tofile", StringComparison.OrdinalIgnoreCase))
                                {
                                    //Saves given XML files from PF_eRacuni 'Racun' url into local path, prepends Id of PF_eRacuni
                                    //instance before the actuall file name.
                                    xmlParseResponse = E2Api.ParseXml<Dictionary<string, object>>(xmlFilesPath, "",
                                        new Dictionary<string, object>
                                        {
                                            {"entity", "ixnetro/PF_eRacuni"},
                                            {"id", collectionItem.GetValue("Id").ToString()},
                                            {"field", "Racun"}
                                        }, localPath);
                                }
                            }
                            else
                            {
                                // Four arguments, or more than five, take this branch, which
                                // passes false as the last parameter.
                                xmlParseResponse = E2Api.ParseXml<Dictionary<string, object>>(xmlFilesPath, "",
                                    new Dictionary<string, object>
                                    {
                                        {"entity", "ixnetro/PF_eRacuni"},
                                        {"id", collectionItem.GetValue("Id").ToString()},
                                        {"field", "Racun"}
                                    }, localPath, false);
                            }

                            // The error's "data" text goes in the status line, and the loop goes
                            // on with the next record.
                            if (xmlParseResponse[("error")] != null)
                            {
                                Generic.CreateResponse(xmlParseResponse.ToString(), "XmlParse;ERROR;" + xmlParseResponse["error"]["data"], false);
                            }
                            else if (xmlParseResponse[("result")] != null)
                            {
                                Generic.CreateResponse(xmlParseResponse.ToString(), "XmlParse;OK;" + invoiceVomUrl, false);

                                // The status is updated only after a successful parse, one record
                                // Id at a time, using the shared batch number.
                                E2Api.UpdatePfInvoiceStatus(Arguments, new List<string> { collectionItem.GetValue("Id").ToString() }, batchCollectionNum);
                            }
                        }
                        Generic.CreateResponse(null, null);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, ex.Message);
                    }
                    break;

                #endregion

                #region Tolocaldb

                case "tolocaldb":
                    try
                    {   
                        // Needs the entity list in the second argument and the output mode in the
                        // third.
                        if (Arguments.ArgCount <= 2)
                            throw new Exception("Tolocaldb;ERROR;Too few arguments provided!");

                        // "exe" anywhere in the arguments stops the command before any request is
                        // sent.
                        if (Arguments.ContainsValue("exe"))
                            throw new Exception("Tolocaldb;ERROR;2nd parameter with value \"exe\" is currently disabled!");

                        // The comma-separated list is split and trimmed, so "A, B" gives "A" and
                        // "B". Each entity gets its own batch.
                        string[] entityArray = Arguments["arg2"].Split(',');
                        for (int i = 0; i < entityArray.Length; i++)
                        {
                            entityArray[i] = entityArray[i].Trim();
                        }

                        foreach (string entity in entityArray)
                        {

                            // The order matters: the rows are read first, and then the same filter
                            // marks them with STATUS_DB "BRISAN". A later run therefore reads only
                            // rows that have not been marked yet.
                            List<string> methods = new List<string>
                            {
                                "Data.GetTableData",
                                "Data.Modify"
                            };

                            List<Dictionary<string, object>> parameters =
                                new List<Dictionary<string, object>>
                                {
                                    new Dictionary<string, object>
                                    {
                                        {"entity", entity},
                                        {"filter", "STATUS_DB <> 'BRISAN' OR STATUS_DB = null"}
                                    },
                                    new Dictionary<string, object>
                                    {
                                        {"entity", entity},
                                        {"filter", "STATUS_DB <> 'BRISAN' OR STATUS_DB = null"},
                                        {"values", new Dictionary<string, object>
                                            {
                                                {"STATUS_DB", "BRISAN"}
                                            }
                                        }
                                    }
                                };

                            bool isDbTransaction;
                            // The true flag asks for the batch to run as one database transaction.
                            // The out flag reports the rolled-back case.
                            JArray batchResponse = E2Api.SendJsonRpcRequestAsBatch(methods, parameters, true, out isDbTransaction);

                            //Returns true if the request is defined as a DB transaction and it fails, rolling back.
                            if (isDbTransaction)
                            {
                                Generic.CreateResponse(null,
                                    "Data.GetTableData;ERROR;Batch request defined as a db transaction has been rolled back.",
                                    false);
                                // A rolled-back entity gets one error line, and the loop moves on
                                // to the next entity.
                                continue;
                            }

                            // Each batch reply holds one item per method, so this loop sees the
                            // read result and the modify result in turn.
                            foreach (JObject batchItem in batchResponse)
                            {
                                // An item error writes its "data" text and does not stop the
                                // remaining items.
                                if (batchItem.GetValue("error") != null)
                                {
                                    Generic.CreateResponse(batchItem.GetValue("error").ToString(),
                                        batchItem.GetValue("error")["data"].ToString(), false);
                                }
                                else if (batchItem.GetValue("result")["data"] != null)
                                {
                                    // An empty "data" array writes a no-data line and skips to the
                                    // next batch item.
                                    if (batchItem.GetValue("result")["data"] != null && batchItem.GetValue("result")["data"].Type == JTokenType.Array &&
                                        !batchItem.GetValue("result")["data"].HasValues)
                                    {
                                        Generic.CreateResponse("", "Data.GetTableData;OK;No data for given request!",
                                            false);
                                        continue;
                                    }

                                    JObject resultObjectArray = (JObject)batchItem.GetValue("result");

                                    if (resultObjectArray.GetValue("data") != null)
                                    {
                                        //Return SQL insert statements.
                                        JArray sqlStatementArray = (JArray) resultObjectArray.GetValue("data");

                                        // Puts a line break before the statements of each item
                                        // that has data.
                                        Generic.CreateResponse("\r\n", "", false);

                                        // The statements are written only when the third argument
                                        // is "sql" in any letter case. Otherwise the rows are
                                        // still marked by the batch, but nothing is printed.
                                        if (string.Equals(Arguments["arg3"], "sql", StringComparison.OrdinalIgnoreCase))
                                        {
                                            // Each array element goes through Json.NET's explicit
                                            // conversion to string, so each one must be a string
                                            // value.
                                            foreach (string sqlStatement in sqlStatementArray)
                                            {
                                                Generic.CreateResponse("", sqlStatement, false);
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // Closes the output with Config.SqlStatementEncoding as the fourth
                        // argument, unlike the other commands.
                        Generic.CreateResponse(null, null, true, Config.SqlStatementEncoding);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, ex.Message);
                    }
                    break;

                #endregion

                #region IerNiok

                case "ier_niok":
                    try
                    {

                        // Collects one line per record so that all of them go out in a single
                        // CreateResponse call.
                        string niokValue = "";

                        JToken getEntityDataResponse = E2Api.SendJsonRpcRequest(
                            new List<string> { "Data.GetEntityData" }, 
                            new Dictionary<string, object>
                            {
                                {"entity", "IF_eRacuni"}, 
                                {"filter", "(Status starts 'Zavrnjen' or Status starts 'Napaka' or Status = null)"}, 
                                {"select", "Id, Status"}, 
                                {"format", "Flat"}
                            });

                        // An "error" member is reported. With neither "error" nor "result"
                        // present, the command writes nothing.
                        if (getEntityDataResponse[("error")] != null)
                        {
                            Generic.CreateResponse(null, "IFStatus;ERROR;" + getEntityDataResponse["error"]["data"]);
                        }
                        else if (getEntityDataResponse[("result")] != null)
                        {
                            JObject resultData = (JObject)getEntityDataResponse["result"];

                            // The empty case is found by comparing the serialized "data" with
                            // "[]".
                            if (resultData.GetValue("data").ToString() == "[]")
                            {
                                Generic.CreateResponse(null, "IFStatus;OK;No data for given request!");
                            }
                            else
                            {
                                foreach (JObject collectionItem in (JArray)resultData.GetValue("data"))
                                {
                                    // Each line is "IFStatus;", then the Status, a ";", the
                                    // OpisNapake value and the Id with no separator. A property
                                    // that is missing comes back as null and adds nothing, so
                                    // Status "S" and Id "7" with no OpisNapake give
                                    // "IFStatus;S;7".
                                    niokValue += "IFStatus;" + collectionItem.GetValue("Status") + ";" + collectionItem.GetValue("OpisNapake") + collectionItem.GetValue("Id") + "\r\n";
                                }
                                Generic.CreateResponse(null, niokValue);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(ex.Message, ex.Message);
                    }
                    break;

                #endregion

                #region Custom Request & Delegation Requests

                case "help":
                case "dl":
                case "dlonly":
                case "dlfiles":
                case "customrequest":
                    // These commands are passed to BuiltInCommandSet in lowercase, together with
                    // the current Arguments.
                    HandleCommand(Arguments["arg1"].ToLower());
                    break;

                #endregion

                #region Ignored and Default

                // These values are handled in the authentication block at the start of Main. When
                // the switch still reaches them, it produces no further output.
                case "autoupdate":
                case "autoupdateauth":
                    break;

                default:
                    // Any other first argument writes this single line and ends the command.
                    Generic.CreateResponse(null, "Default behavior not implemented, use a valid argument instead!");
                    break;

                #endregion

            }
        }

        /// <summary>
        /// Builds a BuiltInCommandSet from the shared Config and Client, runs the command, and
        /// turns its outcome into CreateResponse lines. An empty command does nothing.
        /// </summary>
        private static void HandleCommand(string command)
        {
            if (string.IsNullOrEmpty(command))
                return;

            // The executor writes to Console.Out directly, apart from the response output used by
            // the rest of Main.
            var executor = new BuiltInCommandSet(Config, Client, Console.Out);

            Exception handledException;
            // A true return means the command was recognized. It can still carry an exception
            // raised while it ran, which is reported below.
            if (executor.TryExecute(command, Arguments, out handledException))
            {
                if (handledException != null)
                {
                    // Debugger.Break pauses only when a debugger is attached, so normal runs go
                    // straight on to reporting.
                    if (Debugger.IsAttached)
                    {
                        Debugger.Break();
                    }

                    //Print exception occured
                    Generic.CreateResponse(null, handledException.Message, false);
                    // A "debug" log level (any letter case) makes the closing line the stack
                    // trace. Any other level closes with an empty call.
                    if (string.Equals(Config.ResponseLogLevel, "debug", StringComparison.OrdinalIgnoreCase))
                    {
                        Generic.CreateResponse(null, handledException.StackTrace);
                    }
                    else
                    {
                        Generic.CreateResponse(null, null);
                    }
                }
                else if (string.Equals(command, "show", StringComparison.OrdinalIgnoreCase))
                {
                    Console.Clear();
                    Console.WriteLine("Type 'help' for help on commands or 'quit' to exit the program.");
                }
            }
            else
            {
                // The same text goes into both arguments, so the detail and the status line match.
                Generic.CreateResponse("Unrecognized command: " + command, "Unrecognized command: " + command);
            }


        }
        #endregion

        /// <summary>
        /// Response output builder. Format is a json like object.
        /// </summary>
        public static StringBuilder ResponseObj = new StringBuilder();
    }
}
