// Stand-in for the Microsoft.Http client library (no registry serves it): request, response and content
// messages, with only the members that the Wildcat REST client calls.
using System;
using System.IO;
using System.Net;
using System.Text;

namespace Microsoft.Http
{
    public class HttpContent
    {
        readonly byte[] _bytes;

        internal HttpContent(byte[] bytes, string contentType)
        {
            _bytes = bytes;
            ContentType = contentType;
        }

        public static HttpContent Create(string text)
        {
            return Create(text, "text/plain; charset=utf-8");
        }

        public static HttpContent Create(string text, string contentType)
        {
            return new HttpContent(Encoding.UTF8.GetBytes(text), contentType);
        }

        public string ContentType { get; private set; }

        public byte[] ReadAsByteArray()
        {
            return (byte[])_bytes.Clone();
        }

        public Stream ReadAsStream()
        {
            return new MemoryStream(_bytes, false);
        }

        public string ReadAsString()
        {
            return Encoding.UTF8.GetString(_bytes);
        }
    }

    public class HttpRequestMessage
    {
        public HttpRequestMessage(string method, string uri)
            : this(method, uri, null)
        {
        }

        public HttpRequestMessage(string method, string uri, HttpContent content)
        {
            Method = method;
            Uri = new Uri(uri, UriKind.RelativeOrAbsolute);
            Content = content;
        }

        public string Method { get; private set; }

        // Relative until sent; HttpClient resolves it against its base address.
        public Uri Uri { get; internal set; }

        public HttpContent Content { get; private set; }
    }

    public class HttpResponseMessage : IDisposable
    {
        internal HttpResponseMessage(HttpStatusCode statusCode, WebHeaderCollection headers, HttpContent content)
        {
            StatusCode = statusCode;
            Headers = headers;
            Content = content;
        }

        public HttpStatusCode StatusCode { get; private set; }

        public WebHeaderCollection Headers { get; private set; }

        public HttpContent Content { get; private set; }

        public void EnsureStatusIsSuccessful()
        {
            if ((int)StatusCode < 200 || (int)StatusCode > 299)
                throw new InvalidOperationException("HTTP " + (int)StatusCode + " " + StatusCode + ": " + Content.ReadAsString());
        }

        // The body is read when the response arrives, so there is nothing left to release.
        public void Dispose()
        {
        }
    }
}
