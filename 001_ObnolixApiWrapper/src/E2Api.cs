/*
 * Wraps a JSON-RPC client held in Program.Client for an invoice and document server. Every call
 * goes through SendJsonRpcRequest or SendJsonRpcRequestAsBatch. Each loads the stored auth cookie
 * into the client before the call, saves it back afterwards for most methods, and echoes the
 * request and the result through Generic.CreateResponse. CreateIfInvoice chains upload, record
 * creation, XML parsing, attachment records, signature check, signing and deployment, passing the
 * record id from step to step. RetrievePfInvoiceBatchNum yields the batch number that
 * UpdatePfInvoiceStatus stamps on each status change. DownloadInvoice saves files over HTTP into a
 * folder and uses IsInFolder to keep each built file name directly inside it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Obnolix.ApiWrapper
{
    /// <summary>
    /// Has only static members and no fields of its own; the state they share is Program.Config and
    /// Program.Client, whose cookie slot every request overwrites before calling.
    /// </summary>
    public class E2Api
    {
        /// <summary>
        /// Sends one call, named by method[0]; the other entries of method are only tested for the
        /// Auth method names that decide whether the cookie is saved. Returns the whole response
        /// token, which carries an error member when the server reported a failure, or null when
        /// any step inside the try threw.
        /// </summary>
        public static JToken SendJsonRpcRequest(List<string> method, Dictionary<string, object> parameters, string resultBasic = null, bool writeResultApi = true)
        {
            StringBuilder jsonSb = new StringBuilder();
            // The id is a lowercase GUID in hyphenated "D" form. This dictionary is only
            // serialized into jsonSb for echoing; the actual call below is built from method[0]
            // and parameters by Program.Client.Call.
            Dictionary<string, object> batchDict = new Dictionary<string, object> { { "id", Guid.NewGuid().ToString("D").ToLowerInvariant() }, { "method", method[0]} };
            // A null parameters argument becomes an empty dictionary, so both the echoed "params"
            // and the real call carry an object rather than null.
            if (parameters == null)
            {
                parameters = new Dictionary<string, object>();
            }
            batchDict.Add("params", parameters);
            // The echo text is built before the try, so an exception while serializing is not
            // caught by the handler below and reaches the caller.
            Generic.WriteJsonResult(jsonSb, batchDict);

            try
            {
                string authCookieName;
                string authCookiePath;

                // First, client must first obtain the latest updates to authenication cookies from server.
                // For this reason cookie synchronization happens here.
                if (CookieManagerHelper.CookieExists(Program.Config.DeprecatedAuthCookiePath))
                {
                    // The deprecated name and path are used whenever a cookie exists at the
                    // deprecated path; the batch method tests the current path first instead, so
                    // with cookies at both paths the two methods load different cookies.
                    authCookieName = Program.Config.DeprecatedAuthCookieName;
                    authCookiePath = Program.Config.DeprecatedAuthCookiePath;
                }
                else
                {
                    authCookieName = Program.Config.AuthCookieName;
                    authCookiePath = Program.Config.AuthCookiePath;
                }

                // The stored cookie is placed on the client under the chosen name before the call,
                // so the request carries the saved session.
                Program.Client[authCookieName] = CookieManagerHelper.GetCookie(authCookieName, authCookiePath, Program.Config.ServerJsonRpcUrl, Program.Config.ServerDirectory);

                // Request execution to get back response.
                JToken result = Program.Client.Call(method[0], parameters);

                // It is important to save updated cookies.
                if (method.Contains("Auth.AuthenticateUsername"))
                {
                    // After Auth.AuthenticateUsername the client's cookie is saved only when the
                    // response has no error member, so a failed sign-in leaves the stored cookie
                    // untouched.
                    if (result["error"] == null)
                    {
                        Cookie newCookie = Program.Client[authCookieName];
                        if (newCookie != null)
                        {
                            CookieManagerHelper.SetCookie(newCookie, authCookiePath, Program.Config.ServerJsonRpcUrl);
                        }
                    }
                }
                else if (!method.Contains("Auth.IdentifyUsername") && !method.Contains("Auth.SignOut") && !method.Contains("Auth.GetSessionInfo"))
                {
                    // Any method other than the four Auth names listed saves the client's cookie
                    // back regardless of whether the response holds an error; IdentifyUsername,
                    // SignOut and GetSessionInfo never save it.
                    Cookie newCookie = Program.Client[authCookieName];
                    if (newCookie != null)
                    {
                        CookieManagerHelper.SetCookie(newCookie, authCookiePath, Program.Config.ServerJsonRpcUrl);
                    }
                }

                // The request echo is written before the error check, so on a server error the
                // request text is still echoed but the result is not, and the caller receives the
                // error token to inspect.
                if (writeResultApi)
                {
                    // Write to response json request for batch format. 
                    // This is not batch function! It just resembles batch json structure so that we distinquish meaning.
                    Generic.CreateResponse(Generic.ParseJsonObject(jsonSb.ToString()).ToString(), null, false, writeToResponse: true);
                }

                if (result["error"] != null)
                {
                    return result;
                }

                if (writeResultApi)
                {
                    // resultBasic travels with the result text; it is null unless the caller
                    // passed one.
                    Generic.CreateResponse(result.ToString(), resultBasic, false, writeToResponse: true);
                }

                return result;
            }
            catch (Exception ex)
            {
                // Every exception in the cookie handling, the call or the echo ends here:
                // ex.Message is reported with the third argument true, and null is returned in
                // place of a token.
                Generic.CreateResponse(null, ex.Message, true, writeToResponse: true);
                return null;
            }
        }


        /// <summary>
        /// Wraps the caller's calls between a $.BeginSynchronizedBatch and a $.EndSynchronizedBatch
        /// entry and sends them with one Client.Call. The caller's method and parameters lists are
        /// changed in place and keep both marker entries, so parameters must hold exactly one
        /// dictionary per method entry, and a list reused later must be cleared first. For example,
        /// two Data.Create calls become four entries: begin, create, create, end.
        /// </summary>
        public static JArray SendJsonRpcRequestAsBatch(List<string> method, List<Dictionary<string, object>> parameters, bool transaction, out bool batchRolledBack)
        {
            StringBuilder jsonSb = new StringBuilder();
            // batchRolledBack is set to true below only when transaction is true and some element
            // lacks a result member.
            batchRolledBack = false;

            // Add required functions to define batch.
            method.Insert(0, "$.BeginSynchronizedBatch");
            method.Add("$.EndSynchronizedBatch");

            List<Dictionary<string, object>> batchList = new List<Dictionary<string, object>>();
            string requestIdPart = Guid.NewGuid().ToString("D").ToLowerInvariant();
            int requestIdNum = 0;

            // Transaction is true if all methods in batch should be executed in one transaction. False otherwise.
            if (transaction)
            {
                // The transaction flag rides in the begin marker's params; the end marker gets an
                // empty dictionary, so parameters[i] stays aligned with method[i] after the
                // insertions.
                parameters.Insert(0, new Dictionary<string, object> { { "transaction", true } });
                parameters.Add(new Dictionary<string, object>());
            }
            else
            {
                parameters.Insert(0, new Dictionary<string, object>());
                parameters.Add(new Dictionary<string, object>());
            }
            
            // Create list of requests as part of batch
            foreach (string request in method)
            {
                // Ids are the shared GUID text with a 1-based suffix, e.g. "<guid>1" for the begin
                // marker and "<guid>2" for the first caller entry. requestIdNum is both the
                // parameters index and the suffix minus one.
                Dictionary<string, object> batchDict = new Dictionary<string, object> { { "id", requestIdPart + (requestIdNum + 1) }, { "method", request }, { "params", parameters[requestIdNum] }};
                batchList.Add(batchDict);
                requestIdNum++;
            }

            // This JSON text is only echoed; the request actually sent is built by Client.Call
            // from the two lists.
            Generic.WriteJsonBatchResult(jsonSb, batchList);

            try
            {
                // First, client must first obtain the latest updates to authenication cookies from server.
                // For this reason cookie synchronization happens here.
                string authCookieName;
                string authCookiePath;

                // Here the current cookie path is tested first, and the deprecated name and path
                // are used only when no cookie exists at the current path.
                if (CookieManagerHelper.CookieExists(Program.Config.AuthCookiePath))
                {
                    authCookieName = Program.Config.AuthCookieName;
                    authCookiePath = Program.Config.AuthCookiePath;
                }
                else
                {
                    authCookieName = Program.Config.DeprecatedAuthCookieName;
                    authCookiePath = Program.Config.DeprecatedAuthCookiePath;
                }
                
                Program.Client[authCookieName] = CookieManagerHelper.GetCookie(authCookieName, authCookiePath, Program.Config.ServerJsonRpcUrl, Program.Config.ServerDirectory);
                
                // The full lists, markers included, go to the client; result[0], the first element
                // of the returned array, is the one checked for authentication success and for
                // early errors below.
                JArray result = Program.Client.Call(method, parameters);

                // It is important to save updated cookies.
                if (method.Contains("Auth.AuthenticateUsername"))
                {
                    // Only the first array element decides whether a successful
                    // Auth.AuthenticateUsername saves the cookie.
                    if (result[0]["error"] == null)
                    {
                        Cookie newCookie = Program.Client[authCookieName];
                        if (newCookie != null)
                        {
                            CookieManagerHelper.SetCookie(newCookie, authCookiePath, Program.Config.ServerJsonRpcUrl);
                        }
                    }
                }
                else if (!method.Contains("Auth.IdentifyUsername") && !method.Contains("Auth.SignOut") && !method.Contains("Auth.GetSessionInfo"))
                {
                    Cookie newCookie = Program.Client[authCookieName];
                    if (newCookie != null)
                    {
                        CookieManagerHelper.SetCookie(newCookie, authCookiePath, Program.Config.ServerJsonRpcUrl);
                    }
                }
                
                // Write to response json request for batch format. 
                // This is not batch function! It just resembles batch json structure so that we distinquish meaning.
                Generic.CreateResponse(JArray.Parse(jsonSb.ToString()).ToString(), null, false, writeToResponse: true);
                
                // An error in the first element returns the whole array without writing the
                // per-item results, and batchRolledBack stays false on this path.
                if (result[0]["error"] != null)
                {
                    return result;
                }

                // Each request/method in current call instance write its result/error as its own json object (see in this method how they are constructed!).
                if (jsonSb.ToString().StartsWith("["))
                {
                    // Let the DAW parser know it is an array (opening bracket)
                    Generic.CreateResponse("[", null, false, writeToResponse: true);

                    // Writes an opening bracket, then each element's result text, or its error
                    // text when it has no result member, then a closing bracket. With transaction
                    // true, any element written as an error sets batchRolledBack. The begin and
                    // end marker responses are included in this output.
                    for (int i = 0; i < result.Count; i++)
                    {
                        if (result[i]["result"] != null)
                        {
                            Generic.CreateResponse(result[i]["result"].ToString(), null, false, writeToResponse: true);
                        }
                        else
                        {
                            Generic.CreateResponse(result[i]["error"].ToString(), null, false, writeToResponse: true);
                            if (transaction)
                            {
                                batchRolledBack = true;
                            }
                        }
                        requestIdNum++;
                    }

                    // Let the DAW parser know the end of JSON array (closing bracket)
                    Generic.CreateResponse("]", null, false, writeToResponse: true);
                }
                else
                {
                    if (result["result"] != null)
                    {
                        Generic.CreateResponse(result[0].ToString(), null, false, writeToResponse: true);
                    }
                }

                return result;
            }
            catch (Exception ex)
            {
                Generic.CreateResponse(null, ex.Message, true, writeToResponse: true);
                return null;
            }
        }


        /// <summary>
        /// Create invoice in ERP.
        /// </summary>
        /// <param name="fileName">XML (UBL 2.1) file path.</param>
        /// <param name="uploadFileName">Create file path.</param>
        /// <param name="upload">Upload.</param>
        /// <param name="entity">Entity.</param>
        /// <param name="field">Field.</param>
        /// <param name="parseFile">Parse file.</param>
        /// <param name="eracun">eRacun.</param>
        /// <param name="scanFile">Scan file path.</param>
        /// <param name="autosend">Automatic process for Signing invoice and Deploy to Moja Izvorna.</param>
        /// <returns>Return invoice id.</returns>
        public static JObject CreateIfInvoice(string fileName, string uploadFileName = null, bool upload = false, string entity = "IF_eRacuni", string field = "Racun", string parseFile = null, bool xml = false, string scanFile = null, bool autosend = false, bool eracun = false)
        {
            // Json response list of files
            List<Dictionary<string, string>> fileIdsList = new List<Dictionary<string, string>>();
            // Steps run in a fixed order: optional upload of fileName and any scan files, merge of
            // a key-value metadata file, Data.Create, optional XML parsing, then for eracun the
            // attachment records, the signature check and, with autosend, signing and deployment.
            // xmlFileId starts as the created record id and is replaced by the parsed master id
            // when one is returned. The create, parse, check, sign and deploy steps throw
            // exceptions whose messages start with a step tag such as IFCreate;ERROR;.
            Dictionary<string, object> values = new Dictionary<string, object>();
            List<string> method;
            List<Dictionary<string, object>> parameters;
            Dictionary<string, object> extensionParameters;
            
            string xmlFileId = string.Empty;
            string url = string.Empty;
            string autoInvoiceStatus = string.Empty;

            // Upload is initiated only if its value is true.
            if (upload)
            {
                if (!string.IsNullOrEmpty(fileName))
                {
                    // UploadInvoice adds the uploaded file reference to values under field and
                    // returns it in url. When upload is false, url stays empty and is still passed
                    // to ParseXml later.
                    UploadInvoice(fileName, field, eracun, values, out url);
                }
                else
                {
                    throw new Exception("UploadXML;ERROR;File not given!");
                }

                if (!string.IsNullOrEmpty(scanFile))
                {
                    try
                    {
                        // The scan files are tied to the invoice file by the 36 characters after
                        // "File/", the length of a hyphenated GUID: for "File/<id>?inline=true",
                        // IndexOf returns 0, so the slice starts at 5. A failure here is only
                        // reported, not rethrown, so the invoice is still created; fileIdsList,
                        // filled by this call, later drives the attachment records.
                        Generic.UploadListOfFiles(scanFile,
                            url.Substring(url.IndexOf("File/", StringComparison.Ordinal) + 5, 36), fileName,
                            values, fileIdsList);
                    }
                    catch (Exception ex)
                    {
                        Generic.CreateResponse(null, ex.Message, writeToResponse: true);
                    }
                }
            }

            // Invoice client-server metadata upload
            if (!string.IsNullOrEmpty(uploadFileName))
            {
                string KvContent = Generic.GetFileContentAsText(uploadFileName, "IFCreate;ERROR;Napaka pri branju KV datoteke.");
                if (!string.IsNullOrEmpty(KvContent))
                {
                    // Adds missing outer braces, so a file containing "A":1 becomes {"A":1}, while
                    // content that already starts with { and ends with } is left unchanged.
                    if (!KvContent.StartsWith("{"))
                    {
                        KvContent = "{" + KvContent;
                    }
                    if (!KvContent.EndsWith("}"))
                    {
                        KvContent = KvContent + "}";
                    }
                    // When the content does not parse, the xml and eracun steps are switched off,
                    // but the record is still created from values without the key-value data.
                    if (Generic.ParseJsonObject(KvContent, "IFCreate;ERROR;Napaka v KV datoteki.") == null)
                    {
                        xml = false;
                        eracun = false;
                    }
                    else
                    {
                        Dictionary<string, object> kvValues = JObject.Parse(KvContent).ToObject<Dictionary<string, object>>();
                        // The key-value entries are merged into values after the uploaded file
                        // reference was added, so both end up in the created record.
                        Generic.MergeSerialized(values, kvValues);
                    }
                }
            }

            // Both null and empty entity fall back to the default entity name.
            if (string.IsNullOrEmpty(entity))
            {
                entity = "IF_eRacuni";
            }

            // If field is "customInvoice", Status is "Ni eračun" whatever autosend says; otherwise
            // autosend true gives "Pripravljen" and false gives "Nov". The indexer assignment
            // replaces any Status taken from the key-value file, whereas the three Add calls below
            // throw ArgumentException if values already holds those keys.
            autoInvoiceStatus = autosend ? "Pripravljen" : "Nov";
            // Metadata special group for invoice entity.
            values["Status"] = field.Equals("customInvoice") ? "Ni eračun" : autoInvoiceStatus;
            values.Add("DatumUraPrejema", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"));
            values.Add("IzvorPrejema", "DAW-ERP");
            // UserPrejema is "User,Organisation" as read from Auth.SessionInfo, so a session
            // without those entries cannot reach this point without an exception from that lookup.
            values.Add("UserPrejema", Auth.SessionInfo["User"] + "," + Auth.SessionInfo["Organisation"]);

            // Prepare JSON RPC request for invoice creation.
            method = new List<string>();
            parameters = new List<Dictionary<string, object>>();
            method.Add("Data.Create");
            parameters.Add(new Dictionary<string, object> { { "entity", entity }, { "values", values }, { "format", "Flat" } });
            
            // Only parameters[0] is sent; the list just mirrors the shape the batch method uses.
            JToken resultCreate = SendJsonRpcRequest(method, parameters[0]);

            if (resultCreate["error"] != null)
            {
                throw new Exception($"IFCreate;ERROR;{resultCreate["error"]["data"]}");
            }

            JObject result = (JObject) resultCreate["result"];
            if (result["values"] != null)
            {
                // The record id is taken from the first element of result.values. If values is
                // absent, xmlFileId stays empty, and every later step in this method receives that
                // empty id.
                xmlFileId = ((JArray)result["values"])[0]["id"].ToString();
                Generic.CreateResponse(null, $"IFCreate;OK;{xmlFileId}", writeToResponse: true);
            }

            if (xml)
            {
                // A missing parseFile falls back to ParseFileCfg from the configuration; with
                // neither set, the method throws after the record has already been created.
                if (string.IsNullOrEmpty(parseFile))
                {
                    if (!string.IsNullOrEmpty(Program.Config.ParseFileCfg))
                    {
                        parseFile = Program.Config.ParseFileCfg;
                    }
                    else
                    {
                        throw new Exception("IFParse;ERROR;Parse file not given!");
                    }
                }
                if (!string.IsNullOrEmpty(parseFile))
                {
                    // url is a string, so ParseXml sends Xml.Parse. modify true keeps xmlFileId as
                    // the target id, and writeToResponse false yields emit 0 and store 1.
                    JToken resultParse = ParseXml(entity, xmlFileId, url, parseFile, writeToResponse: false, modify: true);

                    if (resultParse["error"] != null)
                    {
                        throw new Exception($"IFParse;ERROR;{resultParse["error"]["data"]}");
                    }

                    if (resultParse["result"] != null)
                    {
                        // It is assumed that in xml-parse.js two objects: master and details are defined.

                        var output = (JObject) resultParse["result"];
                        // A master id, when present, replaces xmlFileId, so the attachments, the
                        // signature check and deployment all refer to the parsed record rather
                        // than to the one just created.
                        if (output.GetValue("master") != null)
                        {
                            // Master object is a single json object. Typically only one id for invoice import is expected.
                            var masterObject = (JObject)output.GetValue("master");
                            if (masterObject.GetValue("id") != null)
                            {
                                xmlFileId = masterObject.GetValue("id").ToString();
                                Generic.CreateResponse(null, $"IFParse;OK;{xmlFileId}", writeToResponse: true);
                            }
                        }

                        if (output.GetValue("details") != null)
                        {
                            // Each details property is reported with its element count; a property
                            // holding three lines produces "IFParseChild;OK;<name>;3". The cast
                            // throws if a property value is not an array.
                            foreach (JProperty tmp in ((JObject)output.GetValue("details")).Properties())
                            {
                                // Get entity name
                                string tmpName = tmp.Name;

                                // Number of imported item lines 
                                JArray tmpValue = (JArray)tmp.Value;

                                Generic.CreateResponse(null, $"IFParseChild;OK;{tmpName};{tmpValue.Count}", writeToResponse: true);
                            }
                        }
                    }
                }
            }

            if (eracun)
            {
                string attachmentFileName = "";

                // Attachment records are created only when the scan-file upload produced entries;
                // without scan files, the signature check still runs.
                if (fileIdsList.Count > 0)
                {
                    // fileId and attachmentFileName carry over between entries; an entry missing a
                    // key reuses the previous entry's value.
                    string fileId = "";
                    int methodNum = 1;

                    method = new List<string>();
                    parameters = new List<Dictionary<string, object>>();

                    foreach (Dictionary<string, string> dict in fileIdsList)
                    {
                        foreach (KeyValuePair<string, string> fileIdDict in dict)
                        {
                            if (string.Equals(fileIdDict.Key, "fileName", StringComparison.OrdinalIgnoreCase))
                            {
                                 attachmentFileName = fileIdDict.Value;
                            }

                            if (string.Equals(fileIdDict.Key, "fileId", StringComparison.OrdinalIgnoreCase))
                            {
                                 fileId = fileIdDict.Value;
                            }
                        }
                        // Prepare JSON RPC request for attachment creation.

                        method.Add("Data.Create");
                        // Naziv_priloge keeps the text after the last backslash, so
                        // "C:\scan\a.pdf" gives "a.pdf" and OpisPriloge ends in ".pdf"; a name
                        // without a backslash is kept whole because LastIndexOf returns -1. Zap_st
                        // numbers the entries from 1, and IF_eRacuniMC links each one to
                        // xmlFileId.
                        parameters.Add(new Dictionary<string, object>
                        {
                            {"entity", "IF_eRacuni_Priloge"},
                            {
                                "values", new Dictionary<string, object>
                                {
                                    {"Zap_st", methodNum},
                                    {"Naziv_priloge", attachmentFileName.Substring(attachmentFileName.LastIndexOf('\\') + 1)},
                                    {"OpisPriloge", "Račun v obliki " + Path.GetExtension(attachmentFileName)},
                                    {"MestoPriloge", "File/" + fileId + "?inline=true"},
                                    {"IF_eRacuniMC", xmlFileId}
                                }
                            },
                            {"format", "Flat"}
                        });
                        methodNum++;
                    }

                    // methodNum ends one past the entry count, so 2 means exactly one attachment,
                    // sent as a single request. Three attachments leave methodNum at 4 and go out
                    // as a non-transactional batch of five entries, markers included.
                    if (methodNum == 2)
                    {
                        JToken attachmentResult = SendJsonRpcRequest(method, parameters[0]);

                        if (attachmentResult["error"] != null)
                        {
                            throw new Exception(attachmentResult.ToString());
                        }
                        Generic.CreateResponse(null, $"IFPrilogeCreate;OK;{attachmentResult["result"]["values"][0]["id"]}", writeToResponse: true);
                    }
                    else
                    {
                        // The batch result also contains the begin and end marker entries, which
                        // carry no result.values and are not reported.
                        JArray attachmentResult = SendJsonRpcRequestAsBatch(method, parameters, transaction: false, batchRolledBack: out bool rolledBack);
                        // The error test runs before the marker entries are skipped, so an error
                        // on the begin or end marker also throws, with the element's full text as
                        // the message.
                        foreach (JObject elem in attachmentResult)
                        {
                            if (elem.GetValue("error") != null)
                            {
                                throw new Exception(elem.ToString());
                            }
                            if (elem == attachmentResult.First || elem == attachmentResult.Last)
                                continue;
                            Generic.CreateResponse(null, $"IFPrilogeCreate;OK;{elem.GetValue("result")["values"][0]["id"]}", writeToResponse: true);
                        }
                    }
                }

                // Check signature
                method = new List<string>();
                // Runs the eInvoiceChecker extension on the single id xmlFileId; its answer
                // decides whether autosend must sign before deploying.
                method.Add("Extension.Execute");

                extensionParameters = new Dictionary<string, object>
                {
                    {"extension", "eInvoiceChecker"},
                    {"args", new Dictionary<string, object>
                    {
                        {"Ids", new[] {xmlFileId}}
                    }}
                };
                JToken resultECheck = SendJsonRpcRequest(method, extensionParameters);

                if (resultECheck["error"] != null)
                {
                    throw new Exception($"SignatureCheck;ERROR;{resultECheck["error"]["data"]}");
                }

                // Only the first element of the result array is examined; the casts throw if
                // result is not an array of objects.
                JObject resultECheckJson = (JObject) ((JArray) resultECheck["result"])[0];

                // A status of "error" aborts with the checker's details before any signature or
                // schema result is reported.
                if (resultECheckJson.GetValue("status").ToString() == "error")
                {
                    throw new Exception($"SignatureCheck;ERROR;{resultECheckJson.GetValue("details")}");
                }

                bool signFlag;

                // Compares the token's text form, so a JSON boolean true, which prints as True,
                // counts as signed; any other value, including false or a string, takes the
                // unsigned branch.
                if (resultECheckJson.GetValue("signature").ToString() == "True")
                {
                    signFlag = true;

                    if (resultECheckJson.GetValue("valid") != null)
                    {
                        // valid is reported as OK only when its text form is True; any other
                        // present value is reported as a signature error.
                        Generic.CreateResponse(null, resultECheckJson.GetValue("valid").ToString() == "True" ? $"SignatureCheck;OK;SIGNED;{xmlFileId}" : $"SignatureCheck;ERROR;SIGNED;{xmlFileId}", writeToResponse: true);
                    }

                    if (resultECheckJson.GetValue("xsdvalid") != null)
                    {
                        if (resultECheckJson.GetValue("xsdvalid").ToString() == "True")
                        {
                            Generic.CreateResponse(null, $"ShemaCheck;OK;XSDVALID;{xmlFileId}", writeToResponse: true);
                        }
                        else
                        {
                            Generic.CreateResponse(null, $"ShemaCheck;ERROR;NOTXSDVALID;{xmlFileId}", writeToResponse: true);
                        }
                    }
                }
                else
                {
                    signFlag = false;

                    if (resultECheckJson.GetValue("status").ToString() == "error")
                    {
                        Generic.CreateResponse(null, $"SignatureCheck;ERROR;NOTSIGNED;{xmlFileId}", writeToResponse: true);
                    }
                    else
                    {
                        Generic.CreateResponse(null, $"SignatureCheck;OK;NOTSIGNED;{xmlFileId}", writeToResponse: true);
                    }
                }

                // Unsigned invoices are signed with XAdES and deployed for each "ok" signer
                // result; already signed invoices are deployed directly and then marked
                // JePodpisan.
                if (autosend)
                {
                    // If false, it must be signed. Sign and send.
                    if (!signFlag)
                    {
                        method = new List<string>();

                        method.Add("Extension.Execute");

                        extensionParameters = new Dictionary<string, object>
                        {
                            { "extension", "eInvoiceSigner" },
                            {
                                "args", new Dictionary<string, object>
                                {
                                    { "Ids", new[] { xmlFileId } },
                                    { "SignatureType", "XAdES" }
                                }
                            }
                        };

                        JToken resultSigner = SendJsonRpcRequest(method, extensionParameters);

                        if (resultSigner["error"] != null)
                        {
                            throw new Exception($"SignatureCheck;ERROR;{resultSigner["error"]["data"]}");
                        }

                        // Signer elements without a status member, or with a status other than
                        // "error" or "ok", are skipped without any report.
                        foreach (JObject resultElem in (JArray)resultSigner["result"])
                        {
                            if (resultElem.GetValue("status") != null)
                            {
                                string status = resultElem.GetValue("status").ToString();

                                switch (status)
                                {
                                    case "error":
                                        Generic.CreateResponse(null, $"Signature;ERROR;{resultElem.GetValue("reason")}", writeToResponse: true);
                                        break;
                                    case "ok":
                                        Generic.CreateResponse(null, "Signature;OK;", writeToResponse: true);

                                        // Deployment runs inside the loop, so it is requested once
                                        // for each "ok" element, each time with the same Ids.
                                        method = new List<string>();

                                        method.Add("Extension.Execute");

                                        extensionParameters = new Dictionary<string, object>
                                        {
                                            { "extension", "eInvoiceDeployer" },
                                            {
                                                "args", new Dictionary<string, object>
                                                {
                                                    { "Ids", new[] { xmlFileId } },
                                                    { "Deploy", true },
                                                    { "Service", "Auto" },
                                                    { "Environment", "Prod" }
                                                }
                                            }
                                        };

                                        JToken resultEDeployer = SendJsonRpcRequest(method, extensionParameters);

                                        if (resultEDeployer["error"] != null)
                                        {
                                            throw new Exception($"Send;ERROR;{resultEDeployer["error"]["data"]}");
                                        }

                                        // Each returned invoice is reported with its status
                                        // upper-cased, so "ok" becomes "Send;OK;<id>". The casts
                                        // throw if result has no invoices array.
                                        foreach (JObject tmp in (JArray)((JObject)resultEDeployer["result"]).GetValue("invoices"))
                                        {
                                            Generic.CreateResponse(null, $"Send;{tmp.GetValue("status").ToString().ToUpper()};{tmp.GetValue("id")}", writeToResponse: true);
                                        }
                                        break;
                                }
                            }
                        }
                    }
                    // If true, it is already signed. Just send.
                    else
                    {
                        method = new List<string>();

                        method.Add("Extension.Execute");

                        extensionParameters = new Dictionary<string, object>
                        {
                            { "extension", "eInvoiceDeployer" },
                            {
                                "args", new Dictionary<string, object>
                                {
                                    { "Ids", new[] { xmlFileId } },
                                    { "Deploy", true },
                                    { "Service", "Auto" },
                                    { "Environment", "Prod" }
                                }
                            }
                        };

                        JToken resultEDeployer = SendJsonRpcRequest(method, extensionParameters);

                        if (resultEDeployer["error"] != null)
                        {
                            throw new Exception($"Send;ERROR;{resultEDeployer["error"]["data"]}");
                        }

                        foreach (JObject tmp in (JArray)((JObject)resultEDeployer["result"]).GetValue("invoices"))
                        {
                            Generic.CreateResponse(null, $"Send;{tmp.GetValue("status").ToString().ToUpper()};{tmp.GetValue("id")}", writeToResponse: true);
                        }

                        // Single quotes in the id are doubled for the filter text, so O'x becomes
                        // Id='O''x'. The response is not checked, and JePodpisan is set only in
                        // this already-signed branch.
                        SendJsonRpcRequest(new List<string> { "Data.Modify" }, new Dictionary<string, object> { {"entity", entity}, {"filter", "Id='" + xmlFileId.Replace("'", "''") + "'"}, {"values", new Dictionary<string, object> {{ "JePodpisan", true}}}});
                    }
                }
            }

            var responseJson = new JObject();

            // For eRacun the final id is returned with the create result; otherwise the raw create
            // response is.
            if (eracun)
            {
                // For eracun the returned id is the final xmlFileId, possibly the parsed master
                // id, next to the create result; otherwise the whole create response is returned.
                responseJson["id"] = xmlFileId;
                responseJson["result"] = resultCreate["result"];
                return responseJson;
            }
            return (JObject)resultCreate;
        }


        /// <summary>
        /// Update invoice status in invoice table and create workflow item in workflow table.
        /// </summary>
        /// <param name="arguments">Cmd line argument (status)</param>
        /// <param name="idList">List of invoice ids.</param>
        /// <param name="batchNum">PF eRacun batch number.</param>
        /// <returns>API response to url object API.</returns>
        public static JToken UpdatePfInvoiceStatus(CmdLineArguments arguments, List<string> idList, int batchNum)
        {
            // For each id, sends one transactional batch: begin with transaction true, Data.Modify
            // on the invoice row, Data.Create of a workflow row, then end. Every batch's result
            // array is collected and returned as one JSON array, in idList order.
            List<string> method = new List<string>();
            List<Dictionary<string, object>> parameters = new List<Dictionary<string, object>>();
            List<JToken> arrayList = new List<JToken>();

            foreach (string id in idList)
            {
                // Clearing is required because SendJsonRpcRequestAsBatch inserts the marker
                // entries into these same lists on each pass.
                method.Clear();
                parameters.Clear();

                // Prepare JSON RPC request for invoice status update.
                // Update PF_eRacuni table (entity). 
                method.Add("Data.Modify");
                method.Add("Data.Create");
                // Quotes in the id are doubled; a null id formats as Id = '', so that filter
                // targets rows with an empty Id.
                parameters.Add(new Dictionary<string, object>() {
                            { "entity", "isedico/PF_eRacuni" },
                            { "filter", string.Format("Id = '{0}'", id?.Replace("'", "''")) },
                            { "values", new Dictionary<string, object> { { "Status", "Prevzet-ERP" }, { "DatumUraPrevzemaERP", DateTime.Now }, { "StObdPrevzemaERP", batchNum } } }
                    }
                );
                // Opomba combines the batch number with the lower-cased arg1 argument; batchNum 42
                // and arg1 "XML" give "PrevzemERP, št. obdelave: 42 (xml)".
                parameters.Add(new Dictionary<string, object>() {
                            { "entity", "isedico/PF_eRacuni_WF_Zgod" },
                            { "values", new Dictionary<string, object> { { "PF_eRacuniMC", id }, { "DateTime", DateTime.Now }, { "StatusAkcije", true }, { "Ime", Auth.SessionInfo["User"] }, { "Username", Auth.SessionInfo["Username"] }, { "Akcija", "PrevzemERP" }, { "Opomba", string.Format("PrevzemERP, št. obdelave: {0} ({1})", batchNum, arguments["arg1"].ToLower()) } } }
                        }
                );

                JArray result = SendJsonRpcRequestAsBatch(method, parameters, transaction: true, batchRolledBack: out bool rolledBack);

                arrayList.Add(result);

                bool errorExists = false;

                // An error member on any element, markers included, produces one generic message
                // without the id, pointing to the echoed API response.
                foreach (JToken elem in result)
                {
                    if (elem["error"] != null)
                    {
                        errorExists = true;
                        break;
                    }
                }

                if (errorExists)
                {
                    Generic.CreateResponse(null, "Data.Modify;ERROR;See API response above which is viewable only in advanced API response mode (parameter \"ResponseLogLevel\" in config file).", false, writeToResponse: true);
                }
                else
                { 
                    // rolledBack is consulted only when no element had an error member.
                    if (rolledBack)
                    {
                        Generic.CreateResponse(null, $"Data.Modify;ERROR;{id};Batch request defined as a db transaction has been rolled back.", writeToResponse: true);
                    }
                    else
                    {
                        Generic.CreateResponse(null, $"Data.Modify;OK;{id}", writeToResponse: true);
                    }
                }
            }

            return JToken.FromObject(arrayList);
        }


        /// <summary>
        /// Retrieve batch number from invoices to be used for update invoice
        /// status from one batch.
        /// </summary>
        /// <param name="batchNum">Batch number</param>
        public static void RetrievePfInvoiceBatchNum(out int batchNum)
        {
            // batchNum stays 0 when the query fails or finds no rows; otherwise it is the stored
            // maximum plus one, so a stored maximum of 41 yields 42.
            batchNum = 0;

            // Prepare JSON RPC request for getting max batch number for invoice.
            JToken resultCount = SendJsonRpcRequest(new List<string> { "Data.GetEntityData" }, new Dictionary<string, object> { { "entity", "isedico/PF_eRacuni" }, { "filter", "MAX(StObdPrevzemaERP)" }, { "select", "StObdPrevzemaERP" }, { "take", 1 } });
            if (resultCount["error"] != null)
            {
                Generic.CreateResponse(null, $"Data.Modify;ERROR;{resultCount["error"]}", false, writeToResponse: true);
                return;
            }

            JObject eracun = (JObject)resultCount["result"];
            // The count is read from result.count, and the value from the first data row; the
            // lookups throw if either member is absent.
            if (eracun.GetValue("count").ToObject<int>() > 0)
            {
                batchNum = eracun.GetValue("data")[0]["StObdPrevzemaERP"].ToObject<int>();
                batchNum = batchNum + 1; // This is new batch number
            }
        }


        /// <summary>
        /// Upload XML invoice to server.
        /// </summary>
        /// <param name="fileName">XML (UBL 2.1) file path.</param>
        /// <param name="field">Invoice field name.</param>
        /// <param name="eracun">eRacun flag</param>
        /// <param name="values">Invoice values (json to string, to be merged with possible latter KV data)</param>
        /// <param name="url">url to uploaded file on server</param>
        public static void UploadInvoice(string fileName, string field, bool eracun, Dictionary<string, object> values, out string url)
        {
            // Uploads fileName via Generic.UploadFile and records the returned id both in values
            // under field and in url; eracun adds an automatic XSLT option to that reference.
            try
            {
                JObject result = Generic.UploadFile(fileName);

                if (result != null)
                {
                    // success is compared as the text "false", so only that exact text counts as
                    // failure; any other value proceeds to read the id.
                    if (result.Value<string>("success").Equals("false"))
                    {
                        throw new Exception($"UploadXML;ERROR;{fileName}");
                    }

                    var id = result.Value<string>("id");
                    // A null field falls back to "Racun", the same default CreateIfInvoice uses.
                    if (field == null)
                    {
                        field = "Racun";
                    }

                    if (eracun)
                    {
                        // The values entry and url are identical strings; CreateIfInvoice later
                        // slices the id back out of url after "File/".
                        values.Add(field, "File/" + id + "?inline=true&xslt=auto");
                        url = "File/" + id + "?inline=true&xslt=auto";
                    }
                    else
                    {
                        values.Add(field, "File/" + id + "?inline=true");
                        url = "File/" + id + "?inline=true";
                    }

                    Generic.CreateResponse(null, $"UploadXML;OK;File/{id}", writeToResponse: true);
                   
                }
                else
                {
                    throw new Exception($"UploadXML;ERROR;{fileName}");
                }

            }
            catch (Exception xcpt)
            {
                // Every exception is wrapped here, including the two thrown above, so a failed
                // upload of a.xml reaches the caller as "UploadXML;ERROR;UploadXML;ERROR;a.xml".
                throw new Exception($"UploadXML;ERROR;{xcpt.Message}");
            }
        }


        //Output variable:
        //  - output: JsonResult [master{id}, details][{EntityName1}:[], {EntityName2}:[]]
        /// <summary>
        /// Xml parse api function
        /// </summary>
        /// <param name="entity">Entity</param>
        /// <param name="id">Id</param>
        /// <param name="xmlInput">XML (UBL 2.1) file path</param>
        /// <param name="parseFile">Configuration file name (usually os \Etc\xml-parse.json)</param>
        /// <param name="writeToResponse">Write to console json response if true.</param>
        /// <param name="modify">Enables and disables to write xml-parse-flat result data in database.</param>
        public static JToken ParseXml<T>(string entity, string id, T xmlInput, string parseFile, bool writeToResponse = false, bool modify = false)
        {
            // Chooses between Xml.Parse and Xml.ParseEx by the runtime type of xmlInput and sends
            // one request. writeToResponse inverts the emit and store flags: true gives emit 1 and
            // store 0, false gives emit 0 and store 1.
            int emit = 0;
            int store = 1;

            if (writeToResponse)
            {
                emit = 1;
                store = 0;
            }

            // Without modify the id is sent as an empty string rather than omitted.
            if (!modify)
            {
                id = "";
            }
            
            List<string> method = new List<string>();
            Dictionary<string, object> parameters;

            // A string input goes out as "xml" with Xml.Parse; any other value, null included,
            // goes out as "row" with Xml.ParseEx.
            if (xmlInput is string)
            {
                method.Add("Xml.Parse"); 
                parameters = new Dictionary<string, object>
                {
                    {"xml", xmlInput},
                    {"parse", parseFile},
                    {"emit", emit},
                    {"store", store},
                    {"entity", entity},
                    {"id", id}
                };
            }
            else
            {
                method.Add("Xml.ParseEx");
                parameters = new Dictionary<string, object>
                {
                    {"row", xmlInput},
                    {"parse", parseFile},
                    {"emit", emit},
                    {"store", store},
                    {"entity", entity},
                    {"id", id}
                };
            }
            
            // SendJsonRpcRequest keeps its default writeResultApi true here, so the request and
            // result are echoed whatever writeToResponse is.
            return SendJsonRpcRequest(method, parameters);
        }


        /// <summary>
        /// Download Invoice XML (UBL 2.1) and attachments for that invoice.
        /// </summary>
        /// <param name="authCookieName">authCookieName</param>
        /// <param name="filePath">filePath where to download files</param>
        /// <param name="prilogeBool">prilogeBool is for future use to check is Prilogas are required.</param>
        /// <param name="data">json data that is result from Data.GetEntityData</param>
        /// <param name="fileIds">Return list of fileIds from downloaded invoices.</param>
        public static void DownloadInvoice(string authCookieName, string filePath, bool prilogeBool, JArray data, out List<string> fileIds)
        {
            // Downloads, for each row of data, the invoice XML and, with prilogeBool, its
            // attachments into filePath. Every failure is reported per file and the loop
            // continues. fileIds receives the Id of every row, whether or not its download
            // succeeded.
            List<string> method = new List<string>();
            
            List<string> ids = new List<string>();
            WebClient client = new WebClient { Encoding = Encoding.UTF8 };
            // The Cookie header is set to the authCookieName argument exactly as passed.
            client.Headers.Add(HttpRequestHeader.Cookie, authCookieName);

            foreach (JObject eracun in data)
            {
                // A missing Id becomes an empty string, which then appears in file names, in
                // messages and in the attachment filter.
                string id = eracun.Value<string>("Id")??string.Empty;
                ids.Add(id);
                string url = eracun.Value<string>("Racun");
                string zapSt = eracun.Value<string>("UjpZapSt");
                string datumUraPrejema = null;
                if (eracun.GetValue("DatumUraPrejema") != null)
                {
                    // The receipt time becomes twelve digits in yyMMddHHmmss form; when the member
                    // is absent it stays null and adds nothing, giving
                    // "\PF_<id>_ID<zapSt>_000_Faktura.xml".
                    datumUraPrejema = Convert.ToDateTime(eracun.GetValue("DatumUraPrejema").ToString()).ToString("yyMMddHHmmss");
                }

                if (!string.IsNullOrEmpty(url))
                {
                    string tmpUrl = null;
                    try
                    {
                        // The URL must start with "File" and the 36 characters after "File/" must
                        // parse as a GUID; tmpUrl is rebuilt from the parsed GUID, so
                        // "File/<guid>?inline=true" is fetched as "File/<guid>".
                        if (!url.StartsWith("File") ||
                            !Generic.TryParseGuid(
                                url.Substring(url.IndexOf("File/", StringComparison.Ordinal) + 5, 36),
                                out Guid fileId))
                        {
                            throw new InvalidDataException($"Invoice url is not valid. Details: {url}");
                        }

                        tmpUrl = $"File/{fileId}";

                        // A name built from server values that would land outside filePath itself
                        // is rejected before anything is deleted or written.
                        if (!IsInFolder(filePath, "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt + "_000_Faktura.xml"))
                        {
                            throw new InvalidDataException($"Invoice file name is not valid. Details: {id}");
                        }

                        // An existing file is deleted first, so the download always writes a fresh
                        // copy.
                        if (File.Exists(filePath + "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt + "_000_Faktura.xml"))
                        {
                            File.Delete(filePath + "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt + "_000_Faktura.xml");
                        }

                        client.DownloadFile(Program.Config.ServerUrl + tmpUrl, filePath + "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt + "_000_Faktura.xml");
                        // A response without a content-disposition header counts as not found: the
                        // saved file is deleted and a 404-style error is reported.
                        if (string.IsNullOrEmpty(client.ResponseHeaders["content-disposition"]))
                        {
                            File.Delete(filePath + "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt + "_000_Faktura.xml");
                            Generic.CreateResponse(null, "Dl;ERROR;" + id + ";(404) File not found: " + tmpUrl, writeToResponse: true);
                        }
                        else
                        {
                            Generic.CreateResponse(null, "Dl;OK;" + id + ";" + tmpUrl, writeToResponse: true);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors are reported per invoice and the loop moves on; the attachments
                        // of this row are still fetched.
                        Generic.CreateResponse(ex.Message, "Dl;ERROR;" + id + ";Unsuccessfully downloaded: " + tmpUrl, writeToResponse: true);
                    }
                }
                else
                {
                    Generic.CreateResponse(null, "Dl;ERROR;" + id + ";Invoice file (XML) not specified.", writeToResponse: true);
                }

                if (prilogeBool)
                {
                    // One entry is appended per row, so this list grows, but SendJsonRpcRequest
                    // sends only its first entry.
                    method.Add("Data.GetEntityData");

                    // Attachments are matched by the invoice Id with single quotes doubled, and
                    // ordered by Zap_st, so the file numbering below follows that order.
                    JToken result = SendJsonRpcRequest(method, new Dictionary<string, object> { { "entity", "isedico/PF_eRacuni_Priloge" }, { "filter", "PF_eRacuniMC = '" + id.Replace("'", "''") + "'" }, { "select", "Id, MestoPriloge, PF_eRacuniMC, Naziv_priloge" }, { "orderBy", "Zap_st" } });

                    if (result["error"] != null)
                    {
                        Generic.CreateResponse(null, $"Data.GetData;ERROR;{result["error"]["data"]}", true, writeToResponse: true);
                    }
                    else
                    {
                        // Continues only when data is a non-empty array; the indexing throws if
                        // result or data is absent.
                        if (result["result"]["data"].Type == JTokenType.Array && result["result"]["data"].HasValues)
                        {
                            JObject resultData = result.Value<JObject>("result");
                            if (resultData.GetValue("data") != null)
                            {
                                JArray attachments = resultData.Value<JArray>("data");
                                if (attachments.Count > 0)
                                {
                                    // Attachment files are numbered from 1 in three digits, 1
                                    // giving "001", while the invoice itself always uses "000";
                                    // the counter also advances for failed attachments, so each
                                    // number matches the attachment's position in the list.
                                    int priloga = 1;
                                    WebClient attachmentClient = new WebClient { Encoding = Encoding.UTF8 };
                                    attachmentClient.Headers.Add(HttpRequestHeader.Cookie, authCookieName);
                                    foreach (JObject attachment in attachments)
                                    {
                                        url = null;
                                        try
                                        {
                                            url = attachment.Value<string>("MestoPriloge");
                                            if (!string.IsNullOrEmpty(url))
                                            {
                                                // Same GUID check as for the invoice URL; an empty
                                                // MestoPriloge skips it and is reported as
                                                // unspecified below.
                                                if (!url.StartsWith("File") ||
                                                    !Generic.TryParseGuid(
                                                        url.Substring(url.IndexOf("File/", StringComparison.Ordinal) + 5,
                                                            36), out Guid fileId))
                                                {
                                                    throw new InvalidDataException(
                                                        $"Attachment url is not valid. Details: {url}");
                                                }

                                                url = $"File/{fileId}";
                                            }

                                            if (!string.IsNullOrEmpty(url))
                                            {
                                                string iidPrilogaFile = "\\PF" + datumUraPrejema + "_" + id + "_ID" + zapSt +
                                                                     "_" + priloga.ToString("000") + "_" + attachment.Value<string>("Naziv_priloge");
                                                // Naziv_priloge comes from the server, so a name
                                                // containing folder parts that leaves filePath is
                                                // rejected before any file is touched.
                                                if (!IsInFolder(filePath, iidPrilogaFile))
                                                {
                                                    throw new InvalidDataException(
                                                        $"Attachment file name is not valid. Details: {attachment.Value<string>("Naziv_priloge")}");
                                                }

                                                if (File.Exists(filePath + iidPrilogaFile))
                                                {
                                                    File.Delete(filePath + iidPrilogaFile);
                                                }

                                                attachmentClient.DownloadFile(Program.Config.ServerUrl + url, filePath + iidPrilogaFile);
                                                if (string.IsNullOrEmpty(attachmentClient.ResponseHeaders["content-disposition"]))
                                                {
                                                    File.Delete(filePath + iidPrilogaFile);
                                                    Generic.CreateResponse(null, "Dl;ERROR;" + id + ";(404) File not found: " + url, writeToResponse: true);
                                                }
                                                else
                                                {
                                                    Generic.CreateResponse(null, "Dl;OK;" + id + ";" + url, writeToResponse: true);
                                                }
                                            }
                                            else
                                            {
                                                Generic.CreateResponse(null, "Dl;ERROR;" + id + ";Attachment file not specified.", writeToResponse: true);
                                            }

                                        }
                                        catch (Exception ex)
                                        {
                                            Generic.CreateResponse(ex.Message, "Dl;ERROR;" + id + ";Unsuccessfully downloaded: " + url, writeToResponse: true);
                                        }

                                        priloga++;
                                    }
                                    attachmentClient.Dispose();
                                }
                            }
                        }
                    }
                }
            }
            client.Dispose();
            fileIds = ids;
        }


        /// <summary>
        /// Returns true only when the combined path's directory is filePath itself, ignoring
        /// trailing separators and letter case. For filePath "C:\out", "\a.xml" resolves to C:\out
        /// and passes, while "\..\a.xml" resolves to C:\ and "\sub\a.xml" to C:\out\sub, and both
        /// fail.
        /// </summary>
        private static bool IsInFolder(string filePath, string relativeFile)
        {
            string folder = Path.GetFullPath(filePath + "\\").TrimEnd('\\', '/');
            string target = Path.GetDirectoryName(Path.GetFullPath(filePath + relativeFile));
            return target != null && string.Equals(folder, target.TrimEnd('\\', '/'), StringComparison.OrdinalIgnoreCase);
        }


        /// <summary>
        /// Asks the server to convert the file with the given id to PDF and returns the raw
        /// response in result; it throws when the response has an error member or its result status
        /// is "error".
        /// </summary>
        public static void ConvertToPdf(string fileId, bool deleteSource, out JToken result)
        {
            List<string> method = new List<string>();
            List<Dictionary<string, object>> parameters = new List<Dictionary<string, object>>();

            method.Add("File.ConvertFileToPdfCloud");

            Dictionary<string, object> parameter = new Dictionary<string, object> {{"file", fileId}};

            if (deleteSource)
            {
                // deleteSource is sent only when true; otherwise the member is left out of the
                // request.
                parameter.Add("deleteSource", true);
            }

            parameters.Add(parameter);

            result = SendJsonRpcRequest(method, parameters[0]);

            if (result["error"] != null || result["result"]?.Value<string>("status") == "error")
            {
                // A status of "error" without an error member yields a fixed message, since there
                // is no error data to report.
                if (string.IsNullOrEmpty(result["error"]?.ToString()))
                {
                    throw new Exception($"File;ERROR;{"Internal error occured during conversion to pdf."}");    
                }
                throw new Exception($"File;ERROR;{result["error"]["data"]}");
            }
        }


        /// <summary>
        /// Creates an updater for client, sets it to throw on errors and passes extraLoopbackArgs,
        /// turns each progress phase into a response line, and returns the result of its TryUpdate
        /// call.
        /// </summary>
        public static bool TryUpdate(JsonRpcClient client, string extraLoopbackArgs = "autoupdate", bool autoExecuteInitialProccess = false)
        {
            AutoUpdater autoUpdater = AutoUpdater.ForAssembly(null, client);

            autoUpdater.ThrowOnErrors = true;
            autoUpdater.ExtraLoopbackArgs = extraLoopbackArgs;

            // Phases not listed in the switch produce no output; Error and UpdateFound include
            // e.Details in their line.
            autoUpdater.OnProgress += delegate(object sender, ProgressEventArgs e)
            {
                switch (e.Phase)
                {
                    case AutoUpdaterProgressPhase.CheckingForUpdate:
                        Generic.CreateResponse(null,"Checking for updates... ", false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.Error:
                        Generic.CreateResponse(null, e.Details, false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.NoUpdate:
                        Generic.CreateResponse(null, "No update available.", false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.UpdateFound:
                        Generic.CreateResponse(null, $"Found version {e.Details}.", false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.DownloadingUpdate:
                        Generic.CreateResponse(null, "Downloading update... ", false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.Downloaded:
                        Generic.CreateResponse(null, "Done.", false, writeToResponse: true);
                        break;
                    case AutoUpdaterProgressPhase.ApplyingUpdate:
                        Generic.CreateResponse(null, "Applying update... ", false, writeToResponse: true);
                        Generic.CreateResponse(null, null, true, writeToResponse: true);

                        break;
                    default:
                        break;
                }
            };

            return autoUpdater.TryUpdate(true, autoExecuteInitialProccess);
        }
    }
}
