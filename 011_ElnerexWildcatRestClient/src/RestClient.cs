using System;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Base class of the clients of a REST service: holds the <see cref="Microsoft.Http.HttpClient"/> of the
  /// connection and the <see cref="RequestSender"/> that queues the requests.
  /// </summary>
  public abstract class RestClient : IDisposable
  {
    protected RestClient(RequestSender requestSender)
    {
      RequestSender = requestSender;
    }

    /// <summary>
    /// Gets the HTTP client of the connection; null until connected and after the connection is terminated.
    /// </summary>
    public HttpClient HttpClient { get; internal set; }

    public RequestSender RequestSender { get; private set; }

    internal EventHandler<SendCompletedEventArgs> SendCompletedCallback { get; set; }

    internal void SuspendSendingRequests()
    {
      RequestSender.SuspendSendingRequests();
    }

    internal void ResumeSendingRequests()
    {
      RequestSender.ResumeSendingRequests();
    }

    /// <summary>
    /// Drops the connection: the next connect creates a new HTTP client.
    /// </summary>
    protected internal void Terminate()
    {
      if (HttpClient != null)
      {
        HttpClient.SendCompleted -= SendCompletedCallback;
        HttpClient = null;
      }
    }

    public virtual void Dispose()
    {
      Terminate();
    }
  }
}
