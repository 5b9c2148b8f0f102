// Stand-in for the Microsoft.Http client library (no registry serves it): the members that the Wildcat REST
// client calls, handing on to System.Net.HttpWebRequest. HTTP error statuses come back as responses with their
// body; only network failures come back as errors.
using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using Microsoft.Http.Headers;

namespace Microsoft.Http
{
    public class HttpClient
    {
        public HttpClient(Uri baseAddress)
        {
            BaseAddress = baseAddress;
            TransportSettings = new HttpTransportSettings();
            DefaultHeaders = new RequestHeaders();
        }

        public Uri BaseAddress { get; private set; }

        public HttpTransportSettings TransportSettings { get; private set; }

        public RequestHeaders DefaultHeaders { get; private set; }

        public event EventHandler<SendCompletedEventArgs> SendCompleted;

        // Sends on the thread pool and raises SendCompleted on the caller's synchronization context.
        public void SendAsync(HttpRequestMessage request, object userState)
        {
            AsyncOperation operation = AsyncOperationManager.CreateOperation(userState);
            ThreadPool.QueueUserWorkItem(delegate
            {
                HttpResponseMessage response = null;
                Exception error = null;
                try
                {
                    response = Send(request);
                }
                catch (Exception e)
                {
                    error = e;
                }
                operation.PostOperationCompleted(delegate
                {
                    EventHandler<SendCompletedEventArgs> handler = SendCompleted;
                    if (handler != null)
                        handler(this, new SendCompletedEventArgs(request, response, error, userState));
                }, null);
            });
        }

        public HttpResponseMessage Get(string uri)
        {
            return Send(new HttpRequestMessage("GET", uri));
        }

        public HttpResponseMessage Post(string uri, HttpContent content)
        {
            return Send(new HttpRequestMessage("POST", uri, content));
        }

        public HttpResponseMessage Put(string uri, HttpContent content)
        {
            return Send(new HttpRequestMessage("PUT", uri, content));
        }

        public HttpResponseMessage Delete(string uri)
        {
            return Send(new HttpRequestMessage("DELETE", uri));
        }

        HttpResponseMessage Send(HttpRequestMessage request)
        {
            if (!request.Uri.IsAbsoluteUri)
                request.Uri = new Uri(BaseAddress, request.Uri);

            HttpWebRequest web = (HttpWebRequest)WebRequest.Create(request.Uri);
            web.Method = request.Method;
            web.KeepAlive = false;
            if (TransportSettings.ConnectionTimeout > TimeSpan.Zero)
                web.Timeout = (int)TransportSettings.ConnectionTimeout.TotalMilliseconds;
            web.ClientCertificates.AddRange(TransportSettings.ClientCertificates);
            if (DefaultHeaders.UserAgent != null)
                web.UserAgent = DefaultHeaders.UserAgent.ToString();
            if (DefaultHeaders.Cookie.Count > 0)
                web.Headers[HttpRequestHeader.Cookie] = string.Join("; ", DefaultHeaders.Cookie);
            if (request.Content != null)
            {
                byte[] body = request.Content.ReadAsByteArray();
                web.ContentType = request.Content.ContentType;
                web.ContentLength = body.Length;
                using (Stream stream = web.GetRequestStream())
                    stream.Write(body, 0, body.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)web.GetResponse();
            }
            catch (WebException e) when (e.Status == WebExceptionStatus.ProtocolError && e.Response != null)
            {
                response = (HttpWebResponse)e.Response;
            }
            using (response)
            using (Stream stream = response.GetResponseStream())
            using (MemoryStream body = new MemoryStream())
            {
                stream.CopyTo(body);
                return new HttpResponseMessage(response.StatusCode, response.Headers,
                    new HttpContent(body.ToArray(), response.ContentType));
            }
        }
    }

    public class HttpTransportSettings
    {
        public HttpTransportSettings()
        {
            ClientCertificates = new X509CertificateCollection();
        }

        public TimeSpan ConnectionTimeout { get; set; }

        public X509CertificateCollection ClientCertificates { get; private set; }
    }

    public class SendCompletedEventArgs : AsyncCompletedEventArgs
    {
        public SendCompletedEventArgs(HttpRequestMessage request, HttpResponseMessage response, Exception error, object userState)
            : base(error, false, userState)
        {
            Request = request;
            Response = response;
        }

        public HttpRequestMessage Request { get; private set; }

        public HttpResponseMessage Response { get; private set; }
    }
}
