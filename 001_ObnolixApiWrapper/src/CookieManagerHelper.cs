/*
 * Stores an authentication cookie as a JSON list in a file and reads it back. SetCookie replaces
 * the file with a single cookie. GetCookie loads every stored cookie into a CookieContainer, reads
 * all of them back through reflection, and returns the first whose name, domain and path fit the
 * server. On the read path, a missing or empty file, bad JSON or a rejected cookie leads to null
 * or to skipping that cookie. On the write and delete paths, failures are reported through
 * Generic.CreateResponse and the process exits with -1.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Reflection;
using Newtonsoft.Json;

namespace Obnolix.ApiWrapper
{
    internal class CookieManagerHelper
    {
        /// <summary>
        /// A plain property bag, so that Newtonsoft.Json can serialize it. Only the seven copied
        /// Cookie properties survive a round trip.
        /// </summary>
        internal class StoredCookie
        {
            public string Name { get; set; }
            public string Value { get; set; }
            public string Domain { get; set; }
            public string Path { get; set; }
            public DateTime Expires { get; set; }
            public bool Secure { get; set; }
            public bool HttpOnly { get; set; }

            public static StoredCookie FromCookie(Cookie cookie)
            {
                return new StoredCookie
                {
                    Name = cookie.Name,
                    Value = cookie.Value,
                    Domain = cookie.Domain,
                    Path = cookie.Path,
                    Expires = cookie.Expires,
                    Secure = cookie.Secure,
                    HttpOnly = cookie.HttpOnly
                };
            }

            public Cookie ToCookie()
            {
                // The Cookie constructor takes the path before the domain.
                return new Cookie( Name, Value, Path, Domain )
                {
                    Expires = Expires,
                    Secure = Secure,
                    HttpOnly = HttpOnly
                };
            }
        }

        public static Cookie GetCookie(string authCookieName, string authCookiePath, string serverJsonRpcUrl, string serverDirectory)
        {
            // Returns null for a file that is missing or has zero length.
            if ( !CookieExists( authCookiePath ) )
                return null;

            CookieContainer cookieContainer;
            using ( var stream = File.Open( authCookiePath, FileMode.Open ) )
            using ( var reader = new StreamReader( stream ) )
            {
                var file = new FileInfo( authCookiePath );
                if ( file.Length == 0 )
                    return null;

                List<StoredCookie> storedCookies;
                try
                {
                    // Only JsonException is turned into null; other read errors propagate to the
                    // caller.
                    storedCookies = JsonConvert.DeserializeObject<List<StoredCookie>>( reader.ReadToEnd() );
                }
                catch ( JsonException )
                {
                    return null;
                }

                if ( storedCookies == null )
                    return null;

                cookieContainer = new CookieContainer();
                foreach ( var storedCookie in storedCookies )
                {
                    if ( storedCookie == null )
                        continue;

                    // Cookies the container rejects are dropped one by one, so the remaining ones
                    // still load.
                    try
                    {
                        cookieContainer.Add( storedCookie.ToCookie() );
                    }
                    catch ( CookieException )
                    {
                    }
                    catch ( ArgumentException )
                    {
                    }
                }
            }

            // The first cookie request may retrieve a cookie that is associated with the api;
            // pick the one with the auth cookie name whose domain and path match the server.
            foreach ( Cookie cookie in GetCookies( new Uri( serverJsonRpcUrl ), cookieContainer, true ) )
            {
                // The name comparison is ordinal and case-sensitive.
                if ( !cookie.Name.Equals( authCookieName ) )
                    continue;
                
                // The leading dot is stripped, and the server host then only has to contain the
                // rest of the domain as a substring.
                var domain = cookie.Domain.TrimStart( new[] { '.' } );
                if ( !new Uri( serverJsonRpcUrl ).Host.Contains( domain ) )
                    continue;

                // Both paths are compared with every slash removed and case ignored, so "/api/"
                // matches "api".
                if ( !string.Equals( cookie.Path.Replace( "/", "" ), serverDirectory.Replace( "/", "" ), StringComparison.OrdinalIgnoreCase ) )
                    continue;

                return cookie;
            }

            return null;
        }

        public static void SetCookie(Cookie cookie, string authCookiePath, string serverJsonRpcUrl)
        {
            var cookieContainer = new CookieContainer();
            // Adding the cookie against the server URI makes the container check it, so an unfit
            // cookie throws before the file is created. The container is not used afterward.
            cookieContainer.Add( new Uri( serverJsonRpcUrl ), cookie );

            if ( !Directory.Exists( Path.GetDirectoryName( authCookiePath ) ) )
            {
                try
                {
                    // if the cookie folder is not exist, create it 
                    Directory.CreateDirectory( Path.GetDirectoryName( authCookiePath ) );
                }
                catch ( Exception ex )
                {
                    Generic.CreateResponse( ex.Message, ex.Message, true, null, true );
                    Environment.Exit( -1 );
                }
            }

            // File.Create truncates any earlier contents, leaving only this one cookie stored.
            using ( Stream stream = File.Create( authCookiePath ) )
            {
                try
                {
                    var storedCookies = new List<StoredCookie> { StoredCookie.FromCookie( cookie ) };
                    using ( var writer = new StreamWriter( stream ) )
                    {
                        writer.Write( JsonConvert.SerializeObject( storedCookies ) );
                    }
                }
                catch ( Exception ex )
                {
                    Generic.CreateResponse( ex.Message, ex.Message, true, null, true );
                    Environment.Exit( -1 );
                }
            }
        }

        /// <summary>
        /// Returns false and leaves the file in place when it is missing or empty. It returns true
        /// after a delete, and a failed delete ends the process.
        /// </summary>
        public static bool RemoveCookie(string file)
        {
            try
            {
                if ( !CookieExists( file ) )
                    return false;

                try
                {
                    File.Delete( file );
                    return true;
                }
                catch ( Exception ex )
                {
                    Generic.CreateResponse( ex.Message, ex.Message, true, null, true );
                    Environment.Exit( -1 );
                    return false;
                }
            }
            catch ( Exception ex )
            {
                Generic.CreateResponse( ex.Message, ex.Message, true, null, true );
                Environment.Exit( -1 );
                return false;
            }
        }

        public static bool CookieExists(string file)
        {
            try
            {
                var cookieFile = new FileInfo( file );
                // FileInfo.Length throws for a missing file, which the catch turns into false, so
                // File.Exists is reached only when the length could be read.
                return cookieFile.Length > 0 && File.Exists( file );
            }
            catch ( Exception )
            {
                return false;
            }
        }

        /// <summary>
        /// When all is true, the method walks CookieContainer's private m_domainTable and each
        /// entry's m_list to collect every cookie, whatever requestUri is. If either field isn't
        /// found, nothing from that part is added. When all is false, it returns only the cookies
        /// the container would send to requestUri.
        /// </summary>
        public static CookieCollection GetCookies(Uri requestUri, CookieContainer container, Boolean all)
        {
            var cookieCollection = new CookieCollection();
            if ( all )
            {
                FieldInfo fieldInfo = container.GetType().GetField("m_domainTable", BindingFlags.Instance | BindingFlags.NonPublic);
                if ( fieldInfo == null )
                    return cookieCollection;

                var domains = (IDictionary) fieldInfo.GetValue( container );
                foreach ( object domain in domains.Values )
                {
                    var fieldInfoc = domain.GetType().GetField("m_list", BindingFlags.Instance | BindingFlags.NonPublic);
                    if ( fieldInfoc == null )
                        continue;

                    foreach ( CookieCollection list in ( (IDictionary) fieldInfoc.GetValue( domain ) ).Values )
                    {
                        cookieCollection.Add( list );
                    }   
                }
                    
            }
            else
            {
                cookieCollection = container.GetCookies(requestUri);
            }

            return cookieCollection;
        }
    }
}
