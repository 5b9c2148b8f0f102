/*
 * Re-authentication reuses the connect request unchanged and pairs it with a callback that reports
 * to the shared client. Both outcomes clear the client's Reconnecting flag so a later Reconnect
 * call can send again. Success passes the new session id to the host notifications; failure
 * notifies the host and cancels the requests held in both of the client's pending queues.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to re-authenticate with the Wildcat service.
  /// </summary>
  internal class WildcatReconnectRequest : WildcatConnectRequest
  {
    #region Constructor
    /// <summary>
    /// Having a distinct type lets the client's resender queue insert this request at the front,
    /// ahead of other requests.
    /// </summary>
    public WildcatReconnectRequest (WildcatReconnectCallback reconnectCallback) : base (reconnectCallback)
    {
    }
    #endregion
  }

  internal class WildcatReconnectCallback : RestRequestCallback
  {
    public WildcatReconnectCallback () : base (RestRequestType.Connect)
    {
    }

    public override void OnRequestComplete ()
    {
      WildcatClient.Reconnecting = false;
      IWildcatClientNotifications restClientNotifications = WildcatClient.RestClientNotifications;

      if (restClientNotifications != null)
      {
        // The result is used only when it is the connect results type; otherwise no authentication
        // notice is sent.
        WildcatConnectRequest.RequestResults requestResults = Result as WildcatConnectRequest.RequestResults;
        if (requestResults != null)
        {
          restClientNotifications.OnAuthenticated (requestResults.MjSessionId);
        }
      }
    }

    public override void OnRequestFailed (IRestRequestError errorInfo, bool retrying)
    {
      WildcatClient.Reconnecting = false;
      IWildcatClientNotifications restClientNotifications = WildcatClient.RestClientNotifications;

      if (restClientNotifications != null)
      {
        restClientNotifications.OnFailedToReauthenticate();
      }
      WildcatClient.CancelAllPendingRequests();
    }

    /// <summary>
    /// Gets the Wildcat client.
    /// </summary>
    WildcatClient WildcatClient
    {
      // Resolved through the access manager on each use rather than stored.
      get { return RestAccessManager.GetManager().WildcatClient; }
    }
  }
}
