/*
 * Base for a request sent through RestAccessManager and finished by ProcessResponse when a
 * response arrives or by ProcessFailedHttpRequest on a failure. Both paths report to the
 * RestRequestCallback, which receives either the deserialized Result and a success call, or the
 * error with a flag telling whether the request will be tried again. Resend counts attempts and
 * mirrors the count into the callback before the subclass sends again.
 */
using System;
using System.Collections.Generic;
using System.Net;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Base class of a REST request: it is queued through <see cref="RestAccessManager"/>, and its response is
  /// handed to <see cref="Callback"/>.
  /// </summary>
  public abstract class RestRequest
  {
    protected RestRequest(RestRequestCallback callback)
    {
      Callback = callback;
    }

    #region Properties

    public RestRequestCallback Callback { get; private set; }

    internal abstract HttpClient HttpClient { get; }

    public DateTime SentTime { get; internal set; }

    public DateTime ResponseReceivedTime { get; internal set; }

    public int ResendAttempts { get; private set; }

    #endregion Properties

    #region Methods

    internal void Resend()
    {
      // The count is raised and copied to the callback before sending again, so any failure of the
      // resent request already sees the new count.
      ResendAttempts++;
      Callback.ResendAttempts = ResendAttempts;
      Callback.OnRequestResent();
      ResendInternal();
    }

    internal abstract bool ResendInternal();

    internal virtual void OnRequestSent()
    {}

    internal virtual void OnResponseProcessingStart()
    {}

    internal virtual void OnResponseProcessingEnded()
    {}

    internal virtual void OnResponseProcessingFailed()
    {}

    internal virtual object DeserializeResponse(HttpResponseMessage httpResponseMessage)
    {
      return null;
    }

    protected bool Send(HttpRequestMessage requestMessage)
    {
      // When HttpClient is null the && stops before the manager is called, and false is returned
      // with nothing queued.
      return HttpClient != null && RestAccessManager.GetManager().SendRequest(requestMessage, this);
    }

    internal void ProcessResponse(HttpResponseMessage httpResponseMessage)
    {
      try
      {
        // Optional steps chosen by interface run in order: cookies, then the raw content, then
        // deserialization; an exception in any of them skips the rest.
        IProcessResponseCookies cookieProcessor = this as IProcessResponseCookies;
        if (cookieProcessor != null)
        {
          cookieProcessor.ProcessResponseCookies(GetCookies(httpResponseMessage));
        }

        IProcessHttpContent contentProcessor = this as IProcessHttpContent;
        if (contentProcessor != null)
        {
          contentProcessor.ProcessHttpContent(httpResponseMessage.Content);
        }

        Callback.Result = DeserializeResponse(httpResponseMessage);
      }
      catch (Exception ex)
      {
        LogWriter.LogInternalError("REST response not processed: " + ex.Message);
        // A processing error becomes a failure carrying the response's HTTP status and a zero
        // service code; the return keeps ProcessSuccessfulRequest and OnResponseProcessingEnded
        // from running.
        ProcessFailedRequest(ex, httpResponseMessage.StatusCode, 0);
        return;
      }

      Callback.ProcessSuccessfulRequest();
      OnResponseProcessingEnded();
    }

    internal virtual void ProcessFailedHttpRequest(Exception exception)
    {
      ProcessFailedRequest(exception, 0, 0);
    }

    internal virtual void ProcessFailedHttpRequest(HttpResponseMessage httpResponseMessage, HttpStatusCode httpStatusCode)
    {
      ProcessFailedRequest(null, httpStatusCode, 0);
    }

    /// <summary>
    /// Ends the request as failed, with no further attempt.
    /// </summary>
    internal void ProcessFailedRequest(Exception exception, HttpStatusCode httpStatusCode, int statusCode)
    {
      OnResponseProcessingFailed();
      Callback.ProcessFailedRequest(exception, httpStatusCode, statusCode, false);
    }

    /// <summary>
    /// Gets the cookies that the response sets, each name with its "name=value" pair.
    /// </summary>
    private static Dictionary<string, string> GetCookies(HttpResponseMessage httpResponseMessage)
    {
      Dictionary<string, string> cookies = new Dictionary<string, string>();
      string[] headers = httpResponseMessage.Headers == null ? null : httpResponseMessage.Headers.GetValues("Set-Cookie");

      // The ?? turns a null header list into no iterations, giving an empty dictionary.
      foreach (string header in headers ?? new string[0])
      {
        // Only the part before the first ';' is kept: "sid=abc; Path=/; HttpOnly" gives key "sid"
        // and value "sid=abc".
        string pair = header.Split(';')[0].Trim();
        int equals = pair.IndexOf('=');
        // equals > 0 skips pairs with no '=' or with an empty name; a name set by two headers
        // keeps the pair of the later one.
        if (equals > 0)
        {
          cookies[pair.Substring(0, equals)] = pair;
        }
      }
      return cookies;
    }

    #endregion Methods
  }
}
