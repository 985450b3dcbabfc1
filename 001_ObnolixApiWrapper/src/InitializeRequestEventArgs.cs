/*
 * Carries an HttpWebRequest to event handlers so they can adjust it; the reference is fixed when
 * the object is built and exposed read-only.
 */
using System;
using System.Net;

namespace Obnolix.ApiWrapper
{
    public sealed class InitializeRequestEventArgs : EventArgs
    {
        private readonly HttpWebRequest _request;

        public InitializeRequestEventArgs(HttpWebRequest request)
        {
            _request = request;
        }

        public HttpWebRequest Request
        {
            get { return _request; }
        }
    }
}
