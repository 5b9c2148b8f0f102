using System;
using System.Net;
using System.Runtime.Serialization;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Base class of the requests sent to the Wildcat service through <see cref="WildcatClient"/>. A request that
  /// fails on the network is resent; one that the service refuses for an invalid session waits for a reconnect.
  /// </summary>
  public abstract class WildcatRequest : RestRequest
  {
    protected const string wwwFormUrlencodedContentTypeString = "application/x-www-form-urlencoded";

    protected WildcatRequest(RestRequestCallback callback) : base(callback)
    {
    }

    /// <summary>
    /// Gets the Wildcat client.
    /// </summary>
    internal WildcatClient WildcatClient
    {
      get { return RestAccessManager.GetManager().WildcatClient; }
    }

    internal override HttpClient HttpClient
    {
      get { return WildcatClient.HttpClient; }
    }

    #region Send

    protected bool SendGetRequest(string url)
    {
      return Send(new HttpRequestMessage("GET", url));
    }

    protected bool SendPostRequest(string url, HttpContent content)
    {
      return Send(new HttpRequestMessage("POST", url, content));
    }

    protected bool SendPutRequest(string url, HttpContent content)
    {
      return Send(new HttpRequestMessage("PUT", url, content));
    }

    protected bool SendDeleteRequest(string url)
    {
      return Send(new HttpRequestMessage("DELETE", url));
    }

    #endregion Send

    #region Failures

    internal override void ProcessFailedHttpRequest(Exception exception)
    {
      if ((exception as WebException).AllowResendingRequests() && ResendAttempts < WildcatClient.MaximumResendAttempts)
      {
        WildcatClient.AddRequestToResenderQueue(this);
        Callback.ProcessFailedRequest(exception, 0, 0, true);
        return;
      }

      base.ProcessFailedHttpRequest(exception);
    }

    internal override void ProcessFailedHttpRequest(HttpResponseMessage httpResponseMessage, HttpStatusCode httpStatusCode)
    {
      int statusCode = GetWildcatStatusCode(httpResponseMessage);

      if (!(this is WildcatConnectRequest) && WildcatClient.IsInvalidSessionIdFailure(httpStatusCode, statusCode))
      {
        WildcatClient.AddRequestWaitingForNewSessionId(this);
        Callback.ProcessFailedRequest(null, httpStatusCode, statusCode, true);
        WildcatClient.Reconnect();
        return;
      }

      ProcessFailedRequest(null, httpStatusCode, statusCode);
    }

    /// <summary>
    /// Gets the service's own status code from an error body such as {"statusCode":4001,"message":"..."}; 0 if
    /// the body holds none.
    /// </summary>
    private static int GetWildcatStatusCode(HttpResponseMessage httpResponseMessage)
    {
      try
      {
        ErrorData errorData = HttpResponseUtilities<ErrorData>.Deserialize(httpResponseMessage);
        return errorData == null ? 0 : errorData.statusCode;
      }
      catch (Exception)
      {
        return 0;
      }
    }

    [DataContract]
    private class ErrorData
    {
      [DataMember]
      public int statusCode;
    }

    #endregion Failures
  }
}
