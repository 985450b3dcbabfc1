/*
 * Static helpers for a console program that talks to a remote API. They build a login proof from
 * hashed credentials, read files as text, and write key/value data as JSON text by hand. They also
 * split JSON requests into method and parameter lists, upload and download files through the
 * server's File endpoint, and open a browser with a session nonce. Messages go through
 * CreateResponse, which collects text in the shared Program.ResponseObj buffer and may write that
 * whole buffer to Program.Config.ResponsePath. Many helpers pass writeToResponseFile false, so
 * their messages pile up until a later call writes the file. Settings and session data come from
 * Program.Config, Program.Arguments, Program.Client and Auth.SessionInfo.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Obnolix.ApiWrapper
{
    public static class Generic
    {
        /// <summary>
        /// The proof is the hex SHA-1 of (hex SHA-1 of password followed by the username salt)
        /// followed by challenge, so the server must rebuild the same string concatenations. For
        /// username "ab" the salt is the hash of "ba", and the proof is hash(hash(password + salt)
        /// + challenge).
        /// </summary>
        public static string ComputeUserAuthProof(string username, string password, string challenge)
        {
            string salt = ComputeStaticSalt(username);
            return ComputeHexSha1Hash(ComputeHexSha1Hash(password + salt) + challenge);
        }

        /// <summary>
        /// Returns the SHA-1 digest of the UTF-8 bytes of data as 40 lowercase hex characters.
        /// </summary>
        public static string ComputeHexSha1Hash(string data)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(data);
            SHA1CryptoServiceProvider sha1 = new SHA1CryptoServiceProvider();
            byte[] hash = sha1.ComputeHash(bytes);
            sha1.Clear();
            // BitConverter gives uppercase pairs joined by dashes, such as "0A-1B"; removing the
            // dashes and lowering the case gives "0a1b", the form the other helpers concatenate.
            return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant();
        }

        /// <summary>
        /// The salt is the hex SHA-1 of the username with its characters reversed, so "user" is
        /// hashed as "resu". A null username throws at Length.
        /// </summary>
        public static string ComputeStaticSalt(string username)
        {
            char[] reversed = new char[username.Length];
            int position = 0;
            for (int i = username.Length - 1; i >= 0; i--)
            {
                reversed[position++] = username[i];
            }
            return ComputeHexSha1Hash(new string(reversed));
        }

        /// <summary>
        /// Extension form of Guid parsing. Any exception from the Guid constructor, including one
        /// for null or badly formatted input, gives false and Guid.Empty instead of propagating.
        /// </summary>
        public static bool TryParseGuid(this string s, out Guid guid)
        {
            try
            {
                guid = new Guid(s);
                return true;
            }
            catch
            {
                guid = Guid.Empty;
                return false;
            }
        }

        /// <summary>
        /// Returns the file text, or null when the file is missing or reading fails. On failure the
        /// error goes to the response buffer only, with writeToResponseFile false, using message
        /// when given or a "GetFileContent;ERROR;" text otherwise.
        /// </summary>
        public static string GetFileContentAsText(string fileName, string message = null)
        {
            if (!File.Exists(fileName))
            {
                return null;
            }
            try
            {
                Encoding encoding;
                string content;
                byte[] sourceBytes, utf8Bytes;
                // StreamReader starts from Encoding.Default but switches to the encoding named by
                // a byte-order mark if it finds one, so CurrentEncoding after ReadToEnd reports
                // the encoding actually used.
                using (StreamReader reader = new StreamReader(fileName, Encoding.Default))
                {
                    content = reader.ReadToEnd();
                    encoding = reader.CurrentEncoding;
                    reader.Close();
                }
                if (encoding == Encoding.UTF8)
                {
                    return content;
                }
                sourceBytes = encoding.GetBytes(content);
                utf8Bytes = Encoding.Convert(encoding, Encoding.UTF8, sourceBytes);
                return Encoding.UTF8.GetString(utf8Bytes);
            }
            catch (Exception ex)
            {
                if (string.IsNullOrEmpty(message))
                {
                    message = "GetFileContent;ERROR;" + ex.Message;
                }
                CreateResponse(ex.Message, message, false, null, true);
                return null;
            }
        }

        /// <summary>
        /// Each invalid character is removed, not replaced, by splitting on those characters and
        /// joining the pieces. With includePath true only invalid path characters go, so separators
        /// such as '/' stay; with false the file-name set is used, which also strips separators. A
        /// null file throws.
        /// </summary>
        public static string GetValidFilePath(string file, bool includePath = true)
        {
            if (includePath)
            {
                return string.Join("", file.Split(Path.GetInvalidPathChars()));
            }
            return string.Join("", file.Split(Path.GetInvalidFileNameChars()));
        }

        /// <summary>
        /// Copies into first each pair of second whose key first lacks; keys already in first keep
        /// their values. With first {a:1} and second {a:2, b:3}, first becomes {a:1, b:3}. A null
        /// second leaves first unchanged.
        /// </summary>
        public static void MergeSerialized<TKey, TValue>(IDictionary<TKey, TValue> first, IDictionary<TKey, TValue> second)
        {
            if (second == null)
            {
                return;
            }
            if (first == null)
            {
                first = new Dictionary<TKey, TValue>();
            }
            foreach (KeyValuePair<TKey, TValue> pair in second)
            {
                if (!first.ContainsKey(pair.Key))
                {
                    first.Add(pair.Key, pair.Value);
                }
            }
        }

        /// <summary>
        /// Returns a JArray or a JObject for array or object text, and null for empty input or any
        /// other token, such as a bare number or string.
        /// </summary>
        public static JToken ParseJsonObject(string content, string message = null)
        {
            if (string.IsNullOrEmpty(content))
            {
                return null;
            }
            try
            {
                JToken token = JToken.Parse(content);
                if (token is JArray)
                {
                    return JArray.Parse(content);
                }
                if (token is JObject)
                {
                    return JObject.Parse(content);
                }
                return null;
            }
            catch (JsonReaderException ex)
            {
                if (string.IsNullOrEmpty(message))
                {
                    message = "ParseJsonRequestObject;ERROR;" + ex.Message;
                    CreateResponse(ex.Message, message, false, null, true);
                }
                else
                {
                    CreateResponse(null, message, false, null, true);
                }
                return null;
            }
        }

        /// <summary>
        /// Escapes quotes, backslashes and control characters, e.g. a"b becomes a\"b and a line
        /// break \n.
        /// </summary>
        private static string EscapeJsonString(string value)
        {
            // JsonConvert.ToString returns the escaped text inside a pair of double quotes.
            // Substring drops that first and last character so callers can add their own quotes.
            string quoted = JsonConvert.ToString(value);
            return quoted.Substring(1, quoted.Length - 2);
        }

        /// <summary>
        /// Appends obj as a JSON object, wrapped in "{ " and " }" with ", " between members; an
        /// empty sequence gives "{  }". Values are matched by runtime type in a fixed order.
        /// Anything unmatched throws NotSupportedException and leaves the partial text already
        /// appended in result. For example, n = 5 and s = "x" are written as { "n": 5, "s": "x" }.
        /// </summary>
        public static void WriteJsonResult(StringBuilder result, IEnumerable<KeyValuePair<string, object>> obj)
        {
            result.Append("{ ");
            int count = 0;
            foreach (KeyValuePair<string, object> pair in obj)
            {
                if (count > 0)
                {
                    result.Append(", ");
                }
                count++;
                result.Append('"');
                result.Append(EscapeJsonString(pair.Key));
                result.Append('"');
                result.Append(": ");
                if (pair.Value == null)
                {
                    result.Append("null");
                    continue;
                }

                string text = pair.Value as string;
                string[] textArray;
                IEnumerable<KeyValuePair<string, object>> nested;
                JArray jsonArray;
                JObject jsonObject;
                JValue jsonValue;
                short? shortValue;
                int? intValue;
                long? longValue;
                bool? boolValue;
                decimal? decimalValue;
                double? doubleValue;
                DateTime? dateValue;

                if (text != null)
                {
                    result.Append('"');
                    result.Append(EscapeJsonString(text));
                    result.Append('"');
                }
                else if ((textArray = pair.Value as string[]) != null)
                {
                    result.Append("[");
                    for (int i = 0; i < textArray.Length; i++)
                    {
                        if (i > 0)
                        {
                            result.Append(", ");
                        }
                        result.Append('"');
                        result.Append(EscapeJsonString(textArray[i]));
                        result.Append('"');
                    }
                    result.Append("]");
                }
                else if ((nested = pair.Value as IEnumerable<KeyValuePair<string, object>>) != null)
                {
                    WriteJsonResult(result, nested);
                }
                else if ((jsonArray = pair.Value as JArray) != null)
                {
                    result.Append("[");
                    int written = 0;
                    foreach (JToken item in jsonArray)
                    {
                        JObject itemObject = item as JObject;
                        if (itemObject != null)
                        {
                            IDictionary<string, object> itemValues = new Dictionary<string, object>();
                            foreach (KeyValuePair<string, JToken> property in itemObject)
                            {
                                itemValues.Add(property.Key, property.Value);
                            }
                            if (written > 0)
                            {
                                result.Append(", ");
                            }
                            written++;
                            WriteJsonResult(result, itemValues);
                        }
                    }
                    result.Append("]");
                }
                else if ((jsonObject = pair.Value as JObject) != null)
                {
                    // JObject properties are copied into a dictionary and written recursively, so
                    // their values land in the JToken branches.
                    IDictionary<string, object> objectValues = new Dictionary<string, object>();
                    foreach (KeyValuePair<string, JToken> property in jsonObject)
                    {
                        objectValues.Add(property.Key, property.Value);
                    }
                    WriteJsonResult(result, objectValues);
                }
                else if ((jsonValue = pair.Value as JValue) != null)
                {
                    result.Append('"');
                    result.Append(EscapeJsonString(jsonValue.ToString(CultureInfo.InvariantCulture)));
                    result.Append('"');
                }
                else if ((shortValue = pair.Value as short?).HasValue)
                {
                    result.Append(shortValue.Value.ToString());
                }
                else if ((intValue = pair.Value as int?).HasValue)
                {
                    result.Append(intValue.Value.ToString());
                }
                else if ((longValue = pair.Value as long?).HasValue)
                {
                    result.Append(longValue.Value);
                }
                else if ((boolValue = pair.Value as bool?).HasValue)
                {
                    result.Append(boolValue.Value ? "true" : "false");
                }
                else if ((decimalValue = pair.Value as decimal?).HasValue)
                {
                    // Decimal and double use the invariant culture, so the decimal separator is
                    // always a dot and 1.5 never becomes 1,5.
                    result.Append(decimalValue.Value.ToString(CultureInfo.InvariantCulture));
                }
                else if ((doubleValue = pair.Value as double?).HasValue)
                {
                    result.Append(doubleValue.Value.ToString(CultureInfo.InvariantCulture));
                }
                else if ((dateValue = pair.Value as DateTime?).HasValue)
                {
                    result.Append('"');
                    result.Append(dateValue.Value.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss", CultureInfo.InvariantCulture));
                    result.Append('"');
                }
                else
                {
                    throw new NotSupportedException("Unsupported value type: " + pair.Value.GetType().FullName);
                }
            }
            result.Append(" }");
        }

        /// <summary>
        /// Writes each dictionary through WriteJsonResult inside "[ " and " ]" with ", " between
        /// items; an empty list gives "[  ]".
        /// </summary>
        public static void WriteJsonBatchResult(StringBuilder result, List<Dictionary<string, object>> obj)
        {
            result.Append("[ ");
            int count = 0;
            foreach (Dictionary<string, object> item in obj)
            {
                if (count > 0)
                {
                    result.Append(", ");
                }
                count++;
                WriteJsonResult(result, item);
            }
            result.Append(" ]");
        }

        /// <summary>
        /// Turns a single request object, or an array of them, into two parallel lists:
        /// "methodList" (the method text) and "reqParams" (params converted to a dictionary). Entry
        /// i of one list belongs to entry i of the other, and any other token returns null. For
        /// {"method":"m","params":{"x":1}}, methodList is ["m"] and reqParams holds one dictionary
        /// with key x.
        /// </summary>
        public static Dictionary<string, object> PrepareRequestObjectFromJson(JToken content)
        {
            List<string> methodList = new List<string>();
            List<Dictionary<string, object>> reqParams = new List<Dictionary<string, object>>();
            if (content is JArray)
            {
                foreach (JToken item in (IEnumerable<JToken>)content)
                {
                    JObject request = JObject.FromObject(item);
                    JToken method;
                    // Every request must carry both "method" and "params". The first one missing
                    // either aborts the whole batch with a FormatException whose message uses the
                    // "CustomRequest;ERROR;" form.
                    if (!request.TryGetValue("method", out method))
                    {
                        throw new FormatException("CustomRequest;ERROR;Given json is not in adequate format! Details: could not retrieve \"method\" parameter.");
                    }
                    methodList.Add(method.ToString());
                    JToken parameters;
                    if (!request.TryGetValue("params", out parameters))
                    {
                        throw new FormatException("CustomRequest;ERROR;Given json is not in adequate format! Details: could not retrieve \"params\" parameter.");
                    }
                    // params must convert to a dictionary; a value that is not an object, such as
                    // an array, makes ToObject throw.
                    reqParams.Add(parameters.ToObject<Dictionary<string, object>>());
                }
            }
            else if (content is JObject)
            {
                JObject request = JObject.FromObject(content);
                JToken method;
                if (!request.TryGetValue("method", out method))
                {
                    throw new FormatException("CustomRequest;ERROR;Given json is not in adequate format! Details: could not retrieve \"method\" parameter.");
                }
                methodList.Add(method.ToString());
                JToken parameters;
                if (!request.TryGetValue("params", out parameters))
                {
                    throw new FormatException("CustomRequest;ERROR;Given json is not in adequate format! Details: could not retrieve \"params\" parameter.");
                }
                reqParams.Add(parameters.ToObject<Dictionary<string, object>>());
            }
            else
            {
                return null;
            }
            return new Dictionary<string, object>
            {
                { "methodList", methodList },
                { "reqParams", reqParams }
            };
        }

        /// <summary>
        /// Log level picks the text: "advanced" joins basic and API text with CRLF, "intermediate"
        /// keeps API text only, anything else keeps basic text only. Text accumulates in
        /// Program.ResponseObj (unless writeToResponse is false), and the file receives the whole
        /// buffer, not just this call's text; writeToResponseFile false adds without ending it.
        /// </summary>
        public static void CreateResponse(string resultApi = null, string resultBasic = null, bool writeToResponseFile = true, string encoding = null, bool overwriteResponseFile = true, bool writeToResponse = true)
        {
            string response = null;
            if (string.Equals(Program.Config.ResponseLogLevel, "advanced", StringComparison.OrdinalIgnoreCase))
            {
                if (!string.IsNullOrEmpty(resultBasic))
                {
                    response = resultBasic;
                    if (!string.IsNullOrEmpty(resultApi))
                    {
                        // CRLF goes between the two parts only when both are non-empty, so
                        // "advanced" with only API text gives that text alone.
                        response += "\r\n";
                    }
                }
                response += resultApi;
            }
            else if (string.Equals(Program.Config.ResponseLogLevel, "intermediate", StringComparison.OrdinalIgnoreCase))
            {
                response = resultApi;
            }
            else
            {
                response = resultBasic;
            }
            // Nothing is appended or echoed when writeToResponse is false or the chosen text is
            // empty. The file step below still runs and rewrites the existing buffer.
            if (writeToResponse && !string.IsNullOrEmpty(response))
            {
                if (Program.Config.WriteToConsole)
                {
                    Console.WriteLine(response);
                }
                Program.ResponseObj.Append(response);
                // Each appended message is followed by CRLF, so the buffer reads as one message
                // per line.
                if (Program.ResponseObj.Length != 0)
                {
                    Program.ResponseObj.Append("\r\n");
                }
            }
            // Returning here also skips the autoupdate messages below.
            if (!writeToResponseFile)
            {
                return;
            }
            if (!string.IsNullOrEmpty(Program.ResponseObj.ToString()))
            {
                // An addtolog argument forces append mode. It first writes two CRLFs, always in
                // UTF-8, to separate this output from earlier content.
                if (Program.Arguments.ArgPatternIgnored.Contains("addtolog") || Program.Arguments.ArgPatternIgnored.Contains("/addtolog"))
                {
                    File.AppendAllText(Program.Config.ResponsePath, "\r\n\r\n", Encoding.UTF8);
                    overwriteResponseFile = false;
                }
                try
                {
                    // Trailing line breaks are trimmed so the file does not end with the separator
                    // added after the last message.
                    string text = Program.ResponseObj.ToString().TrimEnd('\r', '\n');
                    // encoding is an encoding name passed to Encoding.GetEncoding; an unknown name
                    // throws into the catch below.
                    if (!string.IsNullOrEmpty(encoding))
                    {
                        if (overwriteResponseFile)
                        {
                            File.WriteAllText(Program.Config.ResponsePath, text, Encoding.GetEncoding(encoding));
                        }
                        else
                        {
                            File.AppendAllText(Program.Config.ResponsePath, text, Encoding.GetEncoding(encoding));
                        }
                    }
                    else if (overwriteResponseFile)
                    {
                        File.WriteAllText(Program.Config.ResponsePath, text, Encoding.UTF8);
                    }
                    else
                    {
                        File.AppendAllText(Program.Config.ResponsePath, text, Encoding.UTF8);
                    }
                }
                catch (Exception ex)
                {
                    // Any failure to write the file prints the error and ends the process with
                    // exit code -1.
                    Console.WriteLine(ex.Message);
                    Environment.Exit(-1);
                }
            }
            // The autoupdate and autoupdateauth modes then print a completion notice. With a
            // console argument the method also waits for a key press.
            if (!Program.Arguments.ContainsValue("autoupdate") && !Program.Arguments.ContainsValue("autoupdateauth"))
            {
                return;
            }
            if (Program.Arguments.ArgPatternIgnored.Contains("console") || Program.Arguments.ArgPatternIgnored.Contains("/console"))
            {
                Console.WriteLine("Update done.");
                Console.WriteLine("Press any key to continue...");
                Console.ReadKey(true);
                return;
            }
            Console.WriteLine("Loading, please wait...");
            Console.WriteLine("Update done.");
        }

        /// <summary>
        /// Clears the console when console output is on and empties the shared buffer, so the next
        /// CreateResponse writes only new messages.
        /// </summary>
        public static void ClearResponse()
        {
            if (Program.Config.WriteToConsole)
            {
                Console.Clear();
            }
            Program.ResponseObj.Length = 0;
        }

        /// <summary>
        /// msg always receives a text describing the result, whether or not the file exists.
        /// </summary>
        public static bool CheckFileIfExists(string file, out string msg)
        {
            msg = "Given file doesn't exists";
            if (File.Exists(file))
            {
                msg = "Given file exists";
                return true;
            }
            return false;
        }

        /// <summary>
        /// Building a FileInfo checks the path's form without opening the file, so this reports
        /// whether fileName is well formed, not whether it exists. The three caught types give
        /// false with their message; this includes null input, through ArgumentNullException. Other
        /// exceptions propagate.
        /// </summary>
        public static bool ChechFileIfValid(string fileName, out string responseMsg)
        {
            try
            {
                new FileInfo(fileName);
                responseMsg = null;
                return true;
            }
            catch (ArgumentException ex)
            {
                responseMsg = ex.Message;
                return false;
            }
            catch (PathTooLongException ex)
            {
                responseMsg = ex.Message;
                return false;
            }
            catch (NotSupportedException ex)
            {
                responseMsg = ex.Message;
                return false;
            }
        }

        public static JObject UploadFile(string fileName)
        {
            // ServerUrl is concatenated directly, so it must end with "/" to give ".../File". A
            // result that is not a JSON object throws.
            return Program.Client.Call(string.Format("{0}File", Program.Config.ServerUrl), fileName);
        }

        /// <summary>
        /// Replaces each run of invalid file-name characters with one underscore. Trailing dots,
        /// together with any invalid characters just before them, are replaced too, so "a:b."
        /// becomes "a_b_".
        /// </summary>
        private static string MakeValidFileName(string name)
        {
            string invalidChars = Regex.Escape(new string(Path.GetInvalidFileNameChars()));
            string pattern = string.Format("([{0}]*\\.+$)|([{0}]+)", invalidChars);
            return Regex.Replace(name, pattern, "_");
        }

        /// <summary>
        /// Uploads the files named in the comma-separated filePath and records them. A first item
        /// of "c2pdf" or the invoice file name turns on PDF conversion of the already uploaded
        /// invoice (invoiceFileId). A listed attachment-list text file can replace the items with
        /// its lines. Each file adds fileName and fileId to attachmentList, and the first sets
        /// values["PDF"] to an inline link. values must not already hold "PDF", since Add throws on
        /// a duplicate key.
        /// </summary>
        public static void UploadListOfFiles(string filePath, string invoiceFileId, string invoiceFile, Dictionary<string, object> values, List<Dictionary<string, string>> attachmentList)
        {
            if (string.IsNullOrEmpty(invoiceFileId) || string.IsNullOrEmpty(invoiceFile))
            {
                return;
            }
            int index;
            IList<string> paths = new List<string>(filePath.Split(new[] { "," }, StringSplitOptions.None));
            IList<string> listFilePath = new List<string>();
            if (paths.Count == 0)
            {
                return;
            }
            // Conversion mode depends on the first item: "c2pdf" is compared ignoring case, the
            // invoice file name exactly.
            bool convertToPdf = paths[0].Equals("c2pdf", StringComparison.OrdinalIgnoreCase) || paths[0].Equals(invoiceFile, StringComparison.Ordinal);
            for (index = 0; index < paths.Count; index++)
            {
                string path = paths[index];
                if (string.IsNullOrEmpty(path))
                {
                    continue;
                }
                string listFileName = Path.GetFileName(Program.Config.AttachmentListPath);
                // The attachment-list file is recognized only in its expected slot: the second
                // item in conversion mode, the first item otherwise. When found, it is added,
                // filePath is pointed at it and scanning stops, so later items are dropped.
                if (convertToPdf)
                {
                    if (listFileName != null && index == 1 && Path.GetFileName(path).Equals(listFileName.Trim()))
                    {
                        listFilePath.Add(path);
                        filePath = path;
                        break;
                    }
                }
                else if (listFileName != null && index == 0 && Path.GetFileName(path).Equals(listFileName.Trim()))
                {
                    listFilePath.Add(path);
                    filePath = path;
                    break;
                }
                string attachmentListName = Path.GetFileName(Program.Config.AttachmentListPath);
                // Other items are kept trimmed, but only when the configured attachment-list path
                // gives a file name and the item is not that list file.
                if (attachmentListName != null && !path.Trim().Equals("") && !Path.GetFileName(path).Equals(attachmentListName.Trim()))
                {
                    listFilePath.Add(path.Trim());
                }
            }

            // Reads the list file named by filePath and requires the configured list name to end
            // in ".txt". Its lines replace the collected items, with "c2pdf" put first again in
            // conversion mode so index 0 still stands for the invoice.
            Action readListFile = () =>
            {
                try
                {
                    string listFileName = Path.GetFileName(Program.Config.AttachmentListPath);
                    if (listFileName != null && Path.GetExtension(listFileName.Trim()) != ".txt")
                    {
                        throw new Exception("File representing a list of files to upload has to be a text file!\n");
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
                using (StreamReader reader = new StreamReader(filePath))
                {
                    listFilePath.Clear();
                    if (convertToPdf)
                    {
                        listFilePath.Insert(0, "c2pdf");
                    }
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        listFilePath.Add(line);
                    }
                }
            };

            // The list file is read only when it is the only item, plus the leading marker in
            // conversion mode. For example, "c2pdf,C:\in\list.txt" gives two items, and the second
            // contains the configured list name.
            if (convertToPdf)
            {
                if (listFilePath.Count == 2 && !string.IsNullOrEmpty(Program.Config.AttachmentListPath) && listFilePath[1].Contains(Path.GetFileName(Program.Config.AttachmentListPath).Trim()))
                {
                    readListFile();
                }
            }
            else if (listFilePath.Count == 1 && !string.IsNullOrEmpty(Program.Config.AttachmentListPath) && listFilePath[0].Contains(Path.GetFileName(Program.Config.AttachmentListPath).Trim()))
            {
                readListFile();
            }

            index = 0;
            foreach (string entry in listFilePath)
            {
                // In conversion mode, index 0 stands for the invoice itself, which is converted
                // from invoiceFileId rather than uploaded.
                if (index == 0)
                {
                    if (convertToPdf || entry.Equals("c2pdf", StringComparison.OrdinalIgnoreCase))
                    {
                        if (Auth.SessionInfo["ConvertFilesCloud"].Equals("true", StringComparison.OrdinalIgnoreCase))
                        {
                            // The entry is skipped without advancing index when the first path is
                            // not the invoice name, auto-conversion is on, the entry lacks "!c",
                            // and its extension is not found by a substring search in
                            // ConvertFilesAllowedTypes.
                            if (!paths[0].Equals(invoiceFile, StringComparison.Ordinal) && !entry.EndsWith("!c") && Program.Config.AutoConvertAllowedFormatsToPdf && Auth.SessionInfo["ConvertFilesAllowedTypes"].IndexOf(Path.GetExtension(entry), StringComparison.OrdinalIgnoreCase) == -1)
                            {
                                continue;
                            }
                            JToken converted;
                            E2Api.ConvertToPdf(invoiceFileId, false, out converted);
                            if (index == 0)
                            {
                                // The conversion result's uri plus "?inline=true" becomes the PDF
                                // link, and that uri with "File/" removed is the attachment id.
                                values.Add("PDF", converted["result"].Value<string>("uri") + "?inline=true");
                            }
                            attachmentList.Add(new Dictionary<string, string>
                            {
                                { "fileName", converted["result"]["details"]["file"].Value<string>("name") },
                                { "fileId", converted["result"].Value<string>("uri").Replace("File/", "") }
                            });
                        }
                        // With no further items there is nothing to upload, so the method ends
                        // here; otherwise the marker slot is used up and index moves past it.
                        if (listFilePath.Count < 2)
                        {
                            return;
                        }
                        index++;
                        continue;
                    }
                }
                // A "!c" marker, matched ignoring case, is cut off together with anything after
                // it, so "C:\docs\a.docx!c" uploads "C:\docs\a.docx". The EndsWith checks later
                // still read the original entry and match its exact case.
                string cleanPath = entry.IndexOf("!c", StringComparison.OrdinalIgnoreCase) > -1 ? entry.Remove(entry.IndexOf("!c", StringComparison.OrdinalIgnoreCase)) : entry;
                string directory = Path.GetDirectoryName(cleanPath);
                string name = Path.GetFileName(cleanPath);
                string fullName;
                if (!string.IsNullOrEmpty(directory))
                {
                    // Only the name part is cleaned; the directory is trimmed and joined with a
                    // backslash.
                    fullName = directory.Trim() + "\\" + MakeValidFileName(name.Trim());
                }
                else
                {
                    fullName = MakeValidFileName(name.Trim());
                }
                if (string.IsNullOrEmpty(fullName))
                {
                    continue;
                }
                JObject uploaded = UploadFile(fullName);
                string extension = Path.GetExtension(fullName).Replace(".", "");
                if (uploaded != null)
                {
                    // A response carrying "error" aborts the whole batch with an
                    // "Upload<EXT>;ERROR;" message built from its data field. Files uploaded
                    // before this stay in attachmentList.
                    if (uploaded.GetValue("error") != null)
                    {
                        throw new Exception(string.Concat("Upload", extension.ToUpper(), ";ERROR;", uploaded.GetValue("error")["data"]));
                    }
                    string fileId = uploaded.GetValue("id").ToString();
                    // Conversion runs when auto-conversion is configured or the entry ends with
                    // "!c", provided the session allows cloud conversion. Under auto-conversion
                    // the extension, here without its dot, must also appear in
                    // ConvertFilesAllowedTypes. The converted file's name and id then replace the
                    // uploaded ones.
                    if (Program.Config.AutoConvertAllowedFormatsToPdf || entry.EndsWith("!c"))
                    {
                        if (Auth.SessionInfo["ConvertFilesCloud"].Equals("true", StringComparison.OrdinalIgnoreCase))
                        {
                            if (!Program.Config.AutoConvertAllowedFormatsToPdf || Auth.SessionInfo["ConvertFilesAllowedTypes"].IndexOf(extension, StringComparison.OrdinalIgnoreCase) != -1)
                            {
                                JToken converted;
                                E2Api.ConvertToPdf(fileId, true, out converted);
                                fullName = converted["result"]["details"]["file"].Value<string>("name");
                                fileId = converted["result"].Value<string>("uri").Replace("File/", "");
                                if (index == 0)
                                {
                                    values.Add("PDF", "File/" + fileId + "?inline=true");
                                }
                            }
                        }
                    }
                    // If no conversion supplied the link, the first uploaded file's own id becomes
                    // the inline PDF link.
                    if (index == 0 && !values.ContainsKey("PDF"))
                    {
                        values.Add("PDF", string.Concat("File/", uploaded.GetValue("id"), "?inline=true"));
                    }
                    attachmentList.Add(new Dictionary<string, string>
                    {
                        { "fileName", fullName },
                        { "fileId", fileId }
                    });
                    // Success is logged to the buffer only; the response file is not written.
                    CreateResponse(null, "Upload" + extension.ToUpper() + ";OK;File/" + fileId, false, null, true);
                }
                else
                {
                    throw new Exception("Error uploading file " + fullName);
                }
                index++;
            }
        }

        /// <summary>
        /// Downloads each id (the key) from serverUrl + "File/" + id to its destination path (the
        /// value), sending authCookieName as the whole Cookie header. filePath is only checked to
        /// exist as a directory; destinations are used as given. The first failure stops the loop
        /// and throws, so fileIds is set only when every download succeeds.
        /// </summary>
        public static void DownloadFiles(string authCookieName, string serverUrl, IEnumerable<KeyValuePair<string, string>> files, string filePath, out List<string> fileIds, bool overwrite = false)
        {
            if (!Directory.Exists(filePath))
            {
                throw new Exception("Dl;ERROR; Given destination directory does not exist.");
            }
            WebClient client = new WebClient { Encoding = Encoding.UTF8 };
            client.Headers.Add(HttpRequestHeader.Cookie, authCookieName);
            List<string> downloaded = new List<string>();
            foreach (KeyValuePair<string, string> file in files)
            {
                string fileId = file.Key ?? string.Empty;
                string destination = file.Value ?? string.Empty;
                if (string.IsNullOrEmpty(fileId) || string.IsNullOrEmpty(destination))
                {
                    throw new Exception("Dl;ERROR;" + fileId + ";File name is not valid.");
                }
                try
                {
                    // Without overwrite, an existing destination is first renamed with a local
                    // timestamp suffix in the same folder, so r.pdf becomes
                    // r_<yyyyMMddTHHmmss>.pdf.
                    if (!overwrite && File.Exists(destination))
                    {
                        File.Move(destination, string.Format("{0}\\{1}_{2}{3}", Path.GetDirectoryName(destination), Path.GetFileNameWithoutExtension(destination), DateTime.Now.ToString("yyyyMMddTHHmmss"), Path.GetExtension(destination)));
                    }
                    client.DownloadFile(string.Format("{0}File/{1}", serverUrl, fileId), destination);
                    // A response without a Content-Disposition header counts as a missing file:
                    // the written file is deleted and a 404 error is raised.
                    if (string.IsNullOrEmpty(client.ResponseHeaders["content-disposition"]))
                    {
                        File.Delete(destination);
                        throw new Exception("Dl;ERROR; (404) File not found: " + fileId);
                    }
                    downloaded.Add(fileId);
                }
                catch (Exception ex)
                {
                    // Errors inside the loop, including those raised just above, are wrapped again
                    // with the "Dl;ERROR; Unsuccessfully downloaded: " prefix after the client is
                    // disposed.
                    client.Dispose();
                    throw new Exception("Dl;ERROR; Unsuccessfully downloaded: " + ex.Message);
                }
            }
            client.Dispose();
            fileIds = downloaded;
        }

        /// <summary>
        /// Opens Program.Config.Browser on a server page, signed in through the session-transfer
        /// nonce in Auth.ManageSession's result. Without a result, the session response text is
        /// thrown.
        /// </summary>
        public static void OpenBrowser(string id, string postopek, bool file = false, bool isId = true)
        {
            JToken session = Auth.ManageSession();
            if (session["result"] != null)
            {
                string inline = "";
                string url = "";
                // Any postopek containing "File/" is treated as a file link. An existing
                // "?inline=true" is stripped so it is not added twice.
                if (file || postopek.Contains("File/"))
                {
                    inline = "?inline=true";
                    file = true;
                }
                postopek = postopek.Replace("?inline=true", "");
                // The query parameters join with "&" when postopek already has a query string,
                // otherwise with "?".
                string separator = "?";
                if (postopek.Contains("?"))
                {
                    separator = "&";
                }
                // For a file, postopek "File" and id 42 give ServerUrl +
                // "File/42?inline=true&session-transfer-nonce=" + nonce. With isId false only the
                // nonce is appended. Otherwise id=42 and then the nonce are appended as query
                // parameters.
                if (file)
                {
                    url = string.Concat(Program.Config.ServerUrl, postopek, "/", id, inline, "&session-transfer-nonce=", session["result"]);
                }
                else if (!isId)
                {
                    url = string.Concat(Program.Config.ServerUrl, postopek, separator, "session-transfer-nonce=", session["result"]);
                }
                else
                {
                    url = string.Concat(Program.Config.ServerUrl, postopek, separator, "id=", id, inline, "&session-transfer-nonce=", session["result"]);
                }
                try
                {
                    // The URL is wrapped in quotes, with inner quotes encoded as %22, so it
                    // reaches the browser as one argument. The returned Process handle is disposed
                    // at once while the browser keeps running.
                    using (System.Diagnostics.Process.Start(Program.Config.Browser, "\"" + url.Replace("\"", "%22") + "\""))
                    {
                    }
                }
                catch (Exception ex)
                {
                    // A failed launch is only logged to the buffer, not thrown.
                    CreateResponse(null, "Open;ERROR;" + ex.Message + "! Please check if appropriate browser is defined in config. Available parameter options are: chrome, ie, opera, firefox(mozilla).", false, null, true);
                }
            }
            else
            {
                throw new Exception(session.ToString());
            }
        }
    }
}
