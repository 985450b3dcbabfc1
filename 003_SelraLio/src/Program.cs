/*
 * Synchronizes invoice records between a local SQL Server database and a remote HTTP service in a
 * single console run. Main takes a connection string and a user ID, reads the client ID from the
 * settings table, then runs Upload before Download. Upload sends each pending local row as a
 * multipart POST built by UploadFiles and deletes the row only when the service answers "OK".
 * Download asks the service for a sequence number up to 100 times, fetches the XML and PDF for
 * each number it gets, stores them through a stored procedure, and requests a remote DELETE only
 * after the local store succeeds. A named mutex stops a second process from proceeding while the
 * first one holds it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.IO;
using MsSqlDBUtility;
using System.Net;
using System.Threading;
using System.Collections.Specialized;
using NLog;

namespace SelraLio
{
    class Program
    {
        static Logger log = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Both endpoints come from appSettings and fall back to the built-in address when the key
        /// is missing.
        /// </summary>
        private static string url = System.Configuration.ConfigurationManager.AppSettings["url"] ?? "https://invoices.example/Service.ashx";
        private static string uploadUrl = System.Configuration.ConfigurationManager.AppSettings["uploadUrl"] ?? @"https://invoices.example/Upload.ashx";
        /// <summary>
        /// The mutex is named, so every process on the machine that uses the same name shares it.
        /// It is not initially owned, so Main has to acquire it with WaitOne.
        /// </summary>
        static Mutex mutex = new Mutex(initiallyOwned: false, name: "Velbetix Sync v0.1.");
        /// <summary>
        /// Used as HttpWebRequest.Timeout, which is in milliseconds, so 50000 is 50 seconds.
        /// </summary>
        private const int TIMOUT = 50000;
        /// <summary>
        /// Applied both as the process-wide default and to each request's service point.
        /// </summary>
        private const int CONN_LIMIT = 105;

        /// <summary>
        /// Every message goes both to the console and to the NLog debug level.
        /// </summary>
        public static void LogStuff(String message)
        {
            Console.WriteLine(message);
            log.Debug(message);
        }

        static void Main(string[] args)
        {
        
            try
            {                
                // Waits up to 5 seconds for the mutex. A false result means another process still
                // holds it, so this run exits without touching the database.
                var mutexResult = mutex.WaitOne(TimeSpan.FromSeconds(5), false);
                if (!mutexResult)
                {
                    LogStuff("Another instance of the app is running. Bye!");
                    return;
                }

                LogStuff("verzija 0.0 -------------------------------------------------");
                // This must be set before any request is created, because it only affects service
                // points created afterwards.
                ServicePointManager.DefaultConnectionLimit = CONN_LIMIT;

                // Exactly two arguments are required, and the first must be non-blank and at least
                // 15 characters long. The second argument is not validated.
                if (args.Count() != 2 || String.IsNullOrWhiteSpace(args[0]) || args[0].Length < 15)
                {
                    LogStuff("Manjka parameter connection string ali UporabnikID.");
                    Console.Beep();Console.Beep();Console.Beep();
                    return;
                }


                var connString = args[0];
                var UporabnikID = args[1];
                LogStuff("Connection string: (hidden)");
                LogStuff("UporabnikID:" + UporabnikID);

                String resultMessage = "";
                // The client ID is read once and sent with every upload and download request.
                var StrankaID = GetStrankaID(connString);
                // Upload runs first and returns an empty string. Download returns either "\n" or
                // "LAST: n", and the combined text is logged.
                resultMessage += Upload(connString, StrankaID, UporabnikID);

                resultMessage += Download(connString, StrankaID);
                LogStuff(resultMessage);
                LogStuff("Press ANY KEY");

            }
            catch (Exception ex)
            {                
                // Any exception that escapes Upload, Download or the SQL calls ends the run here,
                // after its message and stack trace are logged.
                LogStuff(ex.Message);
                LogStuff(ex.StackTrace);
            }
        }


        private static string Upload(string connString, string StrankaID, string UporabnikID)
        {              
            DataTable tableInvoices = ListInvoicesForUpload(connString, UporabnikID);
            LogStuff("StrankaID: " + StrankaID + " ListInvoicesForUpload count: " + tableInvoices.ToString());
            foreach (DataRow invoice in tableInvoices.Rows) 
            {
                // The hard cast requires Zaporedje to be a bigint column. Any other type throws,
                // and the exception escapes to Main.
                var zaporedje = (long)invoice["Zaporedje"];
                // Both `as` casts yield null when the column holds DBNull.
                var xml = invoice["VsebinaXML"] as String;
                byte[] file = invoice["Posnetek"] as byte[];
                
                var reqparm = new System.Collections.Specialized.NameValueCollection();

                reqparm["xml"] = xml;
                reqparm["StrankaID"] = StrankaID;

                var filex = new UploadFile();
                                
                filex.ContentType = "application/pdf"; 
                filex.Filename = @"Fajl.pdf";
                               
                var filesList = new List<UploadFile>();


                // Without a snapshot, no file part is added, and the request carries only the xml
                // and StrankaID form values.
                if (file != null)
                {
                    filex.Stream = new MemoryStream(file);
                    filesList.Add(filex);
                    LogStuff("terPrejetiRacuniIzmenjava dolžina posnetka: " + file.Length);                    
                }
                else
                {
                    LogStuff("terPrejetiRacuniIzmenjava posnetek je prazen");
                }
                var response = UploadFiles(uploadUrl, filesList, reqparm);
                // OK stays "FAILED" when UploadFiles returned null after a WebException.
                String OK = "FAILED";
                if (response != null && !String.IsNullOrWhiteSpace(OK))
                {
                    OK = response;
                }

                // Only the exact body "OK", after trimming, deletes the local row. Any other
                // answer leaves the row in place, so it is sent again on the next run.
                if (OK.Trim() == "OK")
                    MarkAsTranferred(connString, zaporedje);
                else
                    LogStuff("Something went wrong, not marking as transferred. Actual response: " + OK);

            }
            
            LogStuff("Upload finished");
            return "";
        }

        private static string Download(string connString, string StrankaID)
        {
            // One WebClient is reused for every PDF download in the loop. Setting Proxy to null
            // bypasses the system proxy.
            WebClient client = new WebClient();
            client.Proxy = null;
            LogStuff("StrankaID: " + StrankaID + " Download...");
            Console.WriteLine("Start for");
            // At most 100 service polls are made per run. An iteration that gets no sequence
            // number does not end the loop.
            for (int i = 0; i < 100; i++)
            {

                // Zaporedje is reset on each pass and stays 0 unless the service returns a
                // parsable number.
                long Zaporedje = 0;
                try
                {     
                    var request = (HttpWebRequest)WebRequest.Create(url + "?StrankaID=" + StrankaID);
                    LogStuff("client.Execute... " + url);
                    request.Timeout = TIMOUT;
                    request.ServicePoint.ConnectionLimit = CONN_LIMIT;
                    var response = (HttpWebResponse)request.GetResponse();
                    if (response.StatusCode == HttpStatusCode.OK)
                    {

                        String zaporedjeFromService = "";
                        // The `true` argument lets the reader detect the encoding from a
                        // byte-order mark.
                        using (var sr = new StreamReader(response.GetResponseStream(), true))
                        {
                            zaporedjeFromService = sr.ReadToEnd();
                        }

                                              

                        // TryParse leaves 0 for an empty or non-numeric body, so the rest of the
                        // iteration is skipped.
                        long.TryParse(zaporedjeFromService, out Zaporedje);                        
                        LogStuff("Downloaded zaporedje... " + zaporedjeFromService);

                    }
                    else
                    {
                        // GetResponse throws for 4xx and 5xx statuses, so this branch is reached
                        // only for success codes other than 200.
                        LogStuff("StatusCode BAD");
                    }
                    
                    
                }
                catch (Exception e)
                {
                    LogStuff("Exception from wc.DownloadString: " + e.Message);
                    // A failure while asking for the next number ends Download entirely. For
                    // example, a failure on the fourth pass (i = 3) returns "LAST: 3".
                    return "LAST: " + i;
                }                
                // Requests from here on are outside the try block, so their exceptions propagate
                // to Main and stop the run.
                if (Zaporedje > 0)
                {
                    LogStuff("RUNNING Zaporedje:" + Zaporedje);
                    var request = (HttpWebRequest)WebRequest.Create(url + "?Zaporedje=" + Zaporedje.ToString() + "&StrankaID=" + StrankaID);
                    request.Accept = "application/xml";
                    request.Timeout = TIMOUT;
                    request.ServicePoint.ConnectionLimit = CONN_LIMIT;

                    String resultString = "";
                    var response = (HttpWebResponse)request.GetResponse();


                    if (response.StatusCode == HttpStatusCode.OK)
                    {
                        using (var sr = new StreamReader(response.GetResponseStream(), true))
                        {
                            resultString = sr.ReadToEnd();
                        }
                    }
                    // An empty XML body means nothing is stored and no DELETE is sent, so the
                    // service may offer the same number again.
                    if (!String.IsNullOrWhiteSpace(resultString))
                    {
                        LogStuff("XML found");
                        client.Headers.Add("Accept", "application/pdf");
                        // QueryString entries are set by key, so each pass replaces the previous
                        // pass's values.
                        client.QueryString["Zaporedje"] = Zaporedje.ToString();
                        client.QueryString["StrankaID"] = StrankaID;

                        // If the PDF download fails, file stays null and the XML is still stored,
                        // without a snapshot.
                        byte[] file = null;
                        try
                        {
                            file = client.DownloadData(url);
                        }
                        catch (Exception ex)
                        {
                            LogStuff("Napaka pri klicu:file = client.DownloadData(url);");
                            LogStuff(ex.Message);
                        }

                        var result = StoreToLocal(connString, resultString, file);

                        // The remote copy is deleted only after the local procedure reports
                        // success, so a failed store leaves the record on the service for a later
                        // run.
                        if (result)
                        {
                            try
                            {

                                LogStuff("Stored to local OK; requesting DELETE");
                                var request2 = (HttpWebRequest)WebRequest.Create(url + "?Zaporedje=" + Zaporedje.ToString() + "&StrankaID=" + StrankaID);
                                request2.Method = "DELETE";
                                var response2 = (HttpWebResponse)request2.GetResponse();
                                if (response2.StatusCode == HttpStatusCode.OK)
                                {
                                    using (var sr = new StreamReader(response2.GetResponseStream(), true))
                                    {
                                        LogStuff("DELETE response: " + sr.ReadToEnd());
                                    }
                                }
                            }
                            catch(Exception e)
                            {
                                // A failed DELETE is only logged, and the loop continues with the
                                // next poll.
                                LogStuff(e.Message);
                            }
                        }
                        else
                        {
                            LogStuff("Stored to local ERROR");
                        }
                    }                   
                }            
            
                LogStuff("i: " + i);


            }

            LogStuff("FOR FINISHED; download finished...");
            return "\n";
        }



        /// <summary>
        /// Calls the dbo.qerPrejetiRacuniXmlIzmenjava stored procedure with the XML and optional
        /// PDF bytes. It returns true only when the scalar result is the integer 1.
        /// </summary>
        private static bool StoreToLocal(String connString, String xml, byte[] file)
        {

            var paramPsnetek = new SqlParameter("@Posnetek", SqlDbType.Binary);
            paramPsnetek.IsNullable = true;
            // When there is no file, the parameter is left without a value.
            if (file != null)
            {
                paramPsnetek.Value = file;
            }

            var o = SqlHelper.ExecuteScalar(connString, CommandType.StoredProcedure, "dbo.qerPrejetiRacuniXmlIzmenjava"
               ,             
              new SqlParameter("@strXML", xml),
              paramPsnetek
               );
            if (o != null && o != DBNull.Value)
            {
                // The cast requires the scalar to be an SQL int. A value of 1 means stored, and
                // any other integer gives false.
                return (int)o == 1;
            }
            return false;
        }

        private static DataTable ListInvoicesForUpload(string connString, String UporabnikID)
        {
            // Selects this user's rows that have non-empty XML, in ascending Zaporedje order, so
            // lower sequence numbers are uploaded first.
            var cmdText = "SELECT * FROM terPrejetiRacuniIzmenjava WHERE UporabnikIDJoObdeluje=@UporabnikID AND DataLength(VsebinaXML)>0 ORDER BY Zaporedje";            
            using (var conn = new SqlConnection(connString))
            {
                var data = SqlHelper.ExecuteDataset(conn, CommandType.Text, cmdText,
                   new SqlParameter("@UporabnikID", UporabnikID)
                    );
                // The first table of the returned dataset holds the query result. The connection
                // is disposed when the using block ends.
                return data.Tables[0];                
            }
        }

        /// <summary>
        /// A transferred row is removed outright rather than flagged, which is why Upload never
        /// sees it again.
        /// </summary>
        private static void MarkAsTranferred(string connString, long zaporedje)
        {
            var cmdText = "DELETE FROM terPrejetiRacuniIzmenjava WHERE Zaporedje=@Zaporedje";
            SqlHelper.ExecuteNonQuery(connString, CommandType.Text, cmdText,
                new SqlParameter("@Zaporedje", zaporedje)
                );
        }

        private static string GetStrankaID(string connString)
        {
            // Reads StrankaID from the settings table and casts the scalar straight to string.
            var res = SqlHelper.ExecuteScalar(connString, CommandType.Text, "SELECT StrankaID FROM tfsNastavitev");
            return (string)res;
        }


        /// <summary>
        /// Builds a multipart/form-data POST by hand: the text values come first, then each file
        /// part, then the closing delimiter. It returns the response body, or null on a
        /// WebException.
        /// </summary>
        public static string UploadFiles(string address, IEnumerable<UploadFile> files, NameValueCollection values)
        {
            // The empty checks here only log. The request is still sent.
            if (files == null || files.Count() == 0)
            {
                LogStuff("no files to upload");
            }
            if (values == null || values.Count == 0)
            {
                LogStuff("no values to upload");
            }

            foreach (var file in files)
            {
                LogStuff("Uploading " + file.Filename + " " + file.Name + " " + file.ContentType);
            }

            var request = WebRequest.Create(address);
            request.Method = "POST";
            request.Timeout = TIMOUT;
            // The boundary is the current tick count in hex behind a run of dashes, which makes a
            // collision with the body content unlikely.
            var boundary = "---------------------------" + DateTime.Now.Ticks.ToString("x", System.Globalization.NumberFormatInfo.InvariantInfo);
            request.ContentType = "multipart/form-data; boundary=" + boundary;
            // The header declares the bare boundary, while the lines in the body use it with a
            // leading "--", as the multipart format requires.
            boundary = "--" + boundary;

            try
            {
                using (var requestStream = request.GetRequestStream())
                {
                    // Write the values
                    foreach (string name in values.Keys)
                    {
                        // Each value part is written as a delimiter line, a Content-Disposition
                        // header, a blank line, and then the UTF-8 value followed by a newline.
                        var buffer = Encoding.ASCII.GetBytes(boundary + Environment.NewLine);
                        requestStream.Write(buffer, 0, buffer.Length);
                        buffer = Encoding.ASCII.GetBytes(string.Format("Content-Disposition: form-data; name=\"{0}\"{1}{1}", name,
                            Environment.NewLine));
                        requestStream.Write(buffer, 0, buffer.Length);
                        buffer = Encoding.UTF8.GetBytes(values[name] + Environment.NewLine);
                        requestStream.Write(buffer, 0, buffer.Length);
                    }

                    // Write the files
                    foreach (var file in files)
                    {
                        var buffer = Encoding.ASCII.GetBytes(boundary + Environment.NewLine);
                        requestStream.Write(buffer, 0, buffer.Length);
                        // The file part header is UTF-8 encoded, so non-ASCII file names are
                        // written as UTF-8 bytes.
                        buffer = Encoding.UTF8.GetBytes(string.Format("Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"{2}", file.Name,
                            file.Filename, Environment.NewLine));
                        requestStream.Write(buffer, 0, buffer.Length);
                        buffer = Encoding.ASCII.GetBytes(string.Format("Content-Type: {0}{1}{1}", file.ContentType,
                            Environment.NewLine));
                        requestStream.Write(buffer, 0, buffer.Length);

                        var buffer2 = new byte[4096];
                        int sz = 0;
                        // Copies the stream in chunks of up to 4096 bytes, starting from its
                        // current position. A freshly created MemoryStream starts at 0.
                        while ((sz = file.Stream.Read(buffer2, 0, buffer2.Length)) > 0)
                        {
                            requestStream.Write(buffer2, 0, sz);
                        }

                        buffer = Encoding.ASCII.GetBytes(Environment.NewLine);
                        requestStream.Write(buffer, 0, buffer.Length);
                    }

                    // The closing delimiter adds a trailing "--" to mark the end of the body.
                    var boundaryBuffer = Encoding.ASCII.GetBytes(boundary + "--");
                    requestStream.Write(boundaryBuffer, 0, boundaryBuffer.Length);
                }

                using (var response = request.GetResponse())
                using (var responseStream = new StreamReader(response.GetResponseStream()))
                {
                    // The raw body is returned untrimmed, and Upload trims it before comparing it
                    // with "OK".
                    var resp = responseStream.ReadToEnd();
                    LogStuff("response: " + resp);
                    return resp;
                }
            }
            catch (WebException e)
            {
                // When the server sent an error response, its body is logged. Otherwise, for
                // example on a timeout, the exception message and stack trace are logged.
                if (e != null && e.Response != null)
                {
                    using (var errorResponse = e.Response)
                    using (var errorStream = new StreamReader(errorResponse.GetResponseStream()))
                    {
                        LogStuff(errorStream.ReadToEnd());
                    }
                }
                else
                {
                    LogStuff(e.Message);
                    LogStuff(e.StackTrace);
                }
                // A null result makes Upload treat the row as FAILED and keep it.
                return null;
            }
        }
    }
}
