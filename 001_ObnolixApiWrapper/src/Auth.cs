/*
 * Wraps the session-related JSON-RPC calls. Each method puts one method name in a list, builds a
 * parameter dictionary, passes both to E2Api.SendJsonRpcRequest, and then checks the returned
 * token's "error" and "result" members. IsAuthenticated reads the session info and, on the first
 * success, caches user and organization fields in the static SessionInfo. Authenticate is a
 * two-call challenge exchange, with a proof computed locally between the calls. SignOut clears the
 * client cookies, cookie files and a user-level environment variable, but only when the server
 * reports no error.
 */
using System;
using Newtonsoft.Json.Linq;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace Obnolix.ApiWrapper
{
	public class Auth
	{
        /// <summary>
        /// Process-wide cache shared by every caller. IsAuthenticated fills it once and then
        /// returns early, which keeps the Add calls below from throwing on duplicate keys.
        /// </summary>
        public static Dictionary<string, string> SessionInfo = new Dictionary<string, string>();
        public static JToken ManageSession()
        {
            var methods = new List<string>();
            methods.Add("Auth.AcquireSessionTransferNonce");
            // The parameter object holds a single entry whose key and value are both empty.
            var body = new Dictionary<string, object>() { { "", "" } };
            JToken result = E2Api.SendJsonRpcRequest(methods, body, null, true);
            return result;
        }

        public static bool IsAuthenticated(string username = null, bool writeToResponse = false, bool writeResultApi=true, bool overwriteResponseFile=true)
        {
            JToken result;
            var methods = new List<string>();
            methods.Add("Auth.GetSessionInfo");
            var body = new Dictionary<string, object>() { { "", "" } };
            result = E2Api.SendJsonRpcRequest(methods, body, null, false);

            if (result == null)
            {
                return false;
            }

            // An "error" member means the session is not authenticated. A null result was already
            // treated the same way above.
            if (result["error"] != null) 
            {
                try
                {
                    if (writeResultApi)
                    {
                        Generic.CreateResponse(result.ToString(), "Authentication;ERROR;Not authenticated!", writeToResponse, null, overwriteResponseFile); 
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
            }
            else if (!string.IsNullOrEmpty(username) && !string.Equals(username, result["result"]["User"]["AuthenticationDetails"]["Username"].ToString(), StringComparison.OrdinalIgnoreCase))
            {
                if (writeResultApi)
                {
                    Generic.CreateResponse(result.ToString(), "Authentication;ERROR;Not authenticated!", writeToResponse, null, overwriteResponseFile);
                }
                return false;
            }
            else
            {

                try
                {
                    // Once the cache holds "User", later successful calls return here. They do not
                    // refresh the cache and write no response, so SessionInfo keeps the first
                    // session's values.
                    if (SessionInfo.ContainsKey("User"))
                    {
                        return true;
                    }

                    SessionInfo.Add("User", result["result"]["User"]["Name"].ToString());
                    SessionInfo.Add("Username", result["result"]["User"]["PrimaryUsername"].ToString());
                    // Organization fields are copied only when Organization is a JSON object with
                    // at least one property. Otherwise the else branch stores empty strings for
                    // all five organization keys.
                    if ((result["result"]["Organization"].Type == JTokenType.Object) && result["result"]["Organization"].HasValues)
                    {
                        SessionInfo.Add("Organisation", result["result"]["Organization"]["Title"].ToString());
                        SessionInfo.Add("VatNo", result["result"]["Organization"]["VatNo"].ToString());

                        if (result["result"]["Organization"]["BankAccounts"] != null)
                        {
                            String bankAccounts = result["result"]["Organization"]["BankAccounts"].ToString();
                            // Flattens the JSON array text into a comma list. For example, ["A1",
                            // "B2"] is serialized over several lines; removing brackets,
                            // backslashes and quotes and then all whitespace leaves "A1,B2".
                            // Whitespace inside the values is removed too.
                            bankAccounts = bankAccounts.Replace("[", "").Replace("]", "").Replace("\\", "").Replace("\"", "").Trim();
                            SessionInfo.Add("BankAccounts", Regex.Replace(bankAccounts, @"\s+", string.Empty, RegexOptions.Multiline));
                        }

                        SessionInfo.Add("ConvertFilesCloud", result["result"]["Organization"]["ConvertFilesCloud"].ToString());
                        if (result["result"]["Organization"]["ConvertFilesAllowedTypes"] != null)
                        {
                            String convertFilesAllowedTypes = result["result"]["Organization"]["ConvertFilesAllowedTypes"].ToString();
                            convertFilesAllowedTypes = convertFilesAllowedTypes.Replace("[", "").Replace("]", "").Replace("\\", "").Replace("\"", "").Trim();
                            SessionInfo.Add("ConvertFilesAllowedTypes", Regex.Replace(convertFilesAllowedTypes, @"\s+", string.Empty, RegexOptions.Multiline));
                        }

                        if (writeResultApi)
                        {
                            Generic.CreateResponse(null, "Authentication;OK;User.Name:" + SessionInfo["User"] + ";Organization.Title:" + SessionInfo["Organisation"], writeToResponse, null, overwriteResponseFile);
                        }
                    } else {
                        SessionInfo.Add("Organisation", "");
                        SessionInfo.Add("VatNo", "");
                        SessionInfo.Add("BankAccounts", "");
                        SessionInfo.Add("ConvertFilesCloud", "");
                        SessionInfo.Add("ConvertFilesAllowedTypes", "");
                        if (writeResultApi)
                        {
                            Generic.CreateResponse(null, "Authentication;OK;User.Name:" + SessionInfo["User"] + ";Organization.Title:;", writeToResponse, null, overwriteResponseFile);
                        }
                    }
                    return true;

                }
                catch (Exception ex)
                {
                    // Any failure while reading the expected fields writes the exception message
                    // as a response and ends the process with exit code -1.
                    Generic.CreateResponse(null, ex.Message, true, null, overwriteResponseFile);
                    Environment.Exit(-1);
                }
                    return false;

            }
        }

        public static bool Authenticate(Dictionary<string, string> user, out JToken result)
		{
			List<String> methods = new List<String> ();
			methods.Add ("Auth.IdentifyUsername");
	    	// First step of the exchange: the "result" of this call is the challenge used below.
	    	result = E2Api.SendJsonRpcRequest(methods, new Dictionary<string, object>() { { "username", user["username"] }}, "IdentifyUsername;OK;User.Name:"+user["username"], true);
			if (result == null || result ["error"] != null || result ["result"] == null) 
			{
				return false;
			}

			// The proof is derived from the username, the password and the challenge text, so the
			// password itself is not sent in either call.
			var proof = Generic.ComputeUserAuthProof (user ["username"], user ["password"], result ["result"].ToString ());
			methods.Clear ();
			methods.Add ("Auth.AuthenticateUsername");
	    	// The out parameter is overwritten here. The caller therefore receives the second
	    	// response after a full run, or the first response if the run stopped after the first
	    	// call.
	    	result = E2Api.SendJsonRpcRequest(methods, new Dictionary<string, object>() { { "challenge", result ["result"].ToString () }, { "proof", proof }, { "persist", true }}, "AuthenticateUsername;OK;User.Name:"+user["username"], true);
			if (result == null || result ["error"] != null || result ["result"] == null) 
			{
				return false;
			}

			return true;
		}

		public static bool SignOut(out JToken result)
		{
			var methods = new List<String>() { "Auth.SignOut" };
	    	result = E2Api.SendJsonRpcRequest(methods, null, null, true);
			// Local sign-out state is cleared only after the server accepts the sign-out, so a
			// failed call leaves the cookies in place.
			if (result != null && result ["error"] == null)
			{
				//Success, destroy cookies.
				Program.Client.ClearCookies ();
				if(CookieManagerHelper.CookieExists(Program.Config.AuthCookiePath) && CookieManagerHelper.CookieExists(Program.Config.AuthCookiePath))
				{
					CookieManagerHelper.RemoveCookie(Program.Config.AuthCookiePath);
				}
				if(CookieManagerHelper.CookieExists(Program.Config.DeprecatedAuthCookiePath) && CookieManagerHelper.CookieExists(Program.Config.DeprecatedAuthCookiePath))
				{
					CookieManagerHelper.RemoveCookie(Program.Config.DeprecatedAuthCookiePath);
				}

                // Removes the user-scoped response variable if one was set.
                if (Environment.GetEnvironmentVariable("obnolixWrapperResponse", EnvironmentVariableTarget.User) != null)
                {
                    Environment.SetEnvironmentVariable("obnolixWrapperResponse", null, EnvironmentVariableTarget.User);
                }
            }

			// The return value uses the same success test as the cleanup block.
			if (result == null || result ["error"] != null) {
				return false;
			}
			return true;
		}
	}
}
