/*
 * Process-wide singleton that owns one RequestSender and the two clients that share it. It sends
 * requests and routes each completed response. Both clients get SendCompletedCallback, which frees
 * the request's queue slot first. The callback then passes the response to the RestRequest that
 * was given to SendAsync as the user state. It handles cancellation, transport errors, non-OK
 * statuses and success, in that order.
 */
using System;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public sealed class RestAccessManager : IDisposable
  {
    /// <summary>
    /// Created once, during type initialization; GetManager always returns this instance, even
    /// after Dispose.
    /// </summary>
    private static RestAccessManager _restAccessManager = new RestAccessManager();

    private WildcatClient _wildcatClient;
    private MftClient _mftClient;

    private RequestSender _requestSender = new RequestSender();

    private RestAccessManager()
    {
      _wildcatClient = new WildcatClient(_requestSender, SendCompletedCallback);
      _mftClient = new MftClient(_requestSender, SendCompletedCallback);
    }

    #region Properties

    public WildcatClient WildcatClient { get { return _wildcatClient; } }
    public MftClient MftClient { get { return _mftClient; } }

    #endregion Properties

    #region Methods

    public static RestAccessManager GetManager()
    {
      return _restAccessManager;
    }

    public void ConfigureRestQueue(int batchSize, int interval)
    {
      _requestSender.ConfigureRestQueue(batchSize, interval);
    }

    public void Dispose()
    {
      // The timer is stopped before the clients are disposed, so no new batch starts while they
      // shut down.
      _requestSender.StopRequestProcessing();

      _mftClient.Dispose();
      _wildcatClient.Dispose();
      _requestSender.Dispose();

      RestSyncronizationContext.DisposeSynchronizationContext();
    }

    internal bool SendRequest(HttpRequestMessage requestMessage, RestRequest restRequest)
    {
      return _requestSender.Send(requestMessage, restRequest);
    }

    private bool OnResponseReceived(HttpRequestMessage requestMessage)
    {
      return _requestSender.OnResponseReceived(requestMessage);
    }

    #endregion Methods

    #region Callbacks

    private void SendCompletedCallback(object sender, SendCompletedEventArgs e)
    {
      // Checks that the callback runs on the synchronization context set before sending.
      RestSyncronizationContext.VerifyCurrentSynchronizationContext();

      LogWriter.LogInfo("REST response received: " + e.Request.Method + " " + e.Request.Uri.AbsoluteUri);

      try
      {
        // Runs first so the in-flight slot is freed even if a later check returns early or throws.
        OnResponseReceived(e.Request);

        RestRequest restRequest = e.UserState as RestRequest;
        if (restRequest == null)
        {
          LogWriter.LogInternalError("User state object is null");
          return;
        }

        RestRequestCallback restRequestCallback = restRequest.Callback;
        if (restRequestCallback == null)
        {
          LogWriter.LogInternalError("Callback is null");
          return;
        }

        restRequest.ResponseReceivedTime = DateTime.Now;

        restRequest.OnResponseProcessingStart();

        // Cancellation is checked before errors, so a cancelled request reports only
        // OnRequestCancelled, even if the send failed.
        if (restRequestCallback.CancellationPending)
        {
          LogWriter.LogInfo("Processing cancellation request");
          restRequestCallback.ProcessPendingCancellationRequest();
          return;
        }

        if (e.Error != null)
        {
          restRequest.ProcessFailedHttpRequest(e.Error);
          return;
        }

        var message = e.Response;

        var httpStatus = System.Net.HttpStatusCode.OK;
        // A missing response or a callback whose RequestType was never set is treated as
        // BadRequest, which sends it down the failure path.
        if (message == null || !restRequestCallback.IsValid)
        {
          httpStatus = System.Net.HttpStatusCode.BadRequest;
        }
        else
        {            
          httpStatus = message.StatusCode;
        }
       
        // Only 200 counts as success; any other code, such as 201 or 204, goes to
        // ProcessFailedHttpRequest.
        if (httpStatus != System.Net.HttpStatusCode.OK)
        {
          restRequest.ProcessFailedHttpRequest(message, httpStatus);
        }
        else
        {
          restRequest.ProcessResponse(message);              
        }
      }
      catch (Exception ex)
      {
        // Exceptions are logged and not rethrown, so one failing response cannot break the
        // callback for later ones.
        LogWriter.LogInternalError(ex.Message);
      }
      finally
      {
        LogWriter.LogInfo("REST response processed");
      }
    }

    #endregion Callbacks
  }
}
