/*
 * Sends one request to a URI with a user name and password offered only for Digest authentication
 * at that URI. Failing statuses such as 401 come back as a WebException carrying the response.
 */
using System;
using System.Net;

namespace DigestClient
{
    // GET with HTTP Digest authentication; the framework answers the server's Digest challenge
    public class DigestHttpWebRequest
    {
        private string _username;
        private string _password;

        public string Method { get; set; }

        public DigestHttpWebRequest(string username, string password)
        {
            _username = username;
            _password = password;
        }

        public HttpWebResponse GetResponse(Uri uri)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
            // Method is passed on unchanged, so it must be set before GetResponse is called.
            request.Method = Method;
            CredentialCache credentials = new CredentialCache();
            credentials.Add(uri, "Digest", new NetworkCredential(_username, _password));
            request.Credentials = credentials;
            return (HttpWebResponse)request.GetResponse();
        }
    }
}
