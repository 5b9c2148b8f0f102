/*
 * Throttled queue that sends HTTP requests in batches on a Windows Forms timer. Send places a
 * request in the pending dictionary. Each timer tick moves pending requests into the sent
 * dictionary until the in-flight count reaches the batch size. OnResponseReceived frees a slot by
 * removing the request from the sent dictionary. The dictionaries are not locked, so every access
 * relies on running on the UI thread, where the timer raises Tick.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public class RequestSender : IDisposable
  {
    /// <summary>
    /// Queued requests not yet sent, keyed by message so one message cannot be queued twice.
    /// </summary>
    private Dictionary<HttpRequestMessage, RestRequest> _pendingRequests = new Dictionary<HttpRequestMessage, RestRequest>();
    /// <summary>
    /// Requests sent and still awaiting a response; their count is what the batch size limits.
    /// </summary>
    private Dictionary<HttpRequestMessage, RestRequest> _sentRequests = new Dictionary<HttpRequestMessage, RestRequest>();

    private const int _defaultBatchSize = 10;
    /// <summary>
    /// Upper limit on requests in flight at once, not on requests sent per tick.
    /// </summary>
    private int _batchSize = _defaultBatchSize;

    private const int _defaultTimerInterval = 100;
    private Timer _sendRequestsTimer = new Timer();

    internal RequestSender()
    {
      _sendRequestsTimer.Interval = _defaultTimerInterval;
      _sendRequestsTimer.Tick += OnTimer;
      _sendRequestsTimer.Start();
    }

    #region Properties

    public int PendingRequestCount
    {
      get { return _pendingRequests.Count; }
    }

    public int SentRequestCount
    {
      get { return _sentRequests.Count; }
    }

    #endregion Properties

    #region Methods

    public void ConfigureRestQueue(int batchSize, int interval)
    {
      // The batch size can only grow: with the default of 10, passing 5 leaves it at 10, while 20
      // raises it to 20.
      if (batchSize > _batchSize)
      {
        _batchSize = batchSize;
      }

      // A zero or negative interval keeps the current timer interval.
      if (interval > 0)
      {
        _sendRequestsTimer.Interval = interval;
      }
    }

    public bool Send(HttpRequestMessage requestMessage, RestRequest restRequest)
    {
      bool added = false;

      // A message that is already pending or in flight is rejected, and false is returned.
      if (!_pendingRequests.ContainsKey(requestMessage) && !_sentRequests.ContainsKey(requestMessage))
      {
        _pendingRequests.Add(requestMessage, restRequest);
        added = true;
      }

      return added;
    }

    public bool OnResponseReceived(HttpRequestMessage requestMessage)
    {
      // Returns false for null or unknown messages, such as those already dropped by
      // RemoveRequests.
      if (requestMessage != null && _sentRequests.ContainsKey(requestMessage))
      {
        _sentRequests.Remove(requestMessage);
        return true;
      }

      return false;
    }

    public void StopRequestProcessing()
    {
      if (_sendRequestsTimer.Enabled)
      {
        _sendRequestsTimer.Stop();
      }
    }

    internal void SuspendSendingRequests()
		{
			_sendRequestsTimer.Stop();
		}

		internal void ResumeSendingRequests()
		{
			_sendRequestsTimer.Start();
		}

		#endregion Methods

    #region Static Send Request

    private static void SendRequest(HttpRequestMessage requestMessage, RestRequest restRequest)
    {
      // A request without an HttpClient is skipped and none of its hooks run.
      if (restRequest.HttpClient != null)
      {
        restRequest.SentTime = DateTime.Now;
        restRequest.Callback.OnBeforeSendRequest();
        // restRequest goes in as the user state, which RestAccessManager reads back from
        // e.UserState when the response arrives.
        restRequest.HttpClient.SendAsync(requestMessage, restRequest);
        restRequest.OnRequestSent();
      }
    }

    private bool SendNextBatch()
		{
		  // Nothing is sent while the in-flight count is at the limit; otherwise the method
		  // returns true even if no request is sent.
		  if (_sentRequests.Count >= _batchSize)
      {
        return false;
      }

		  // Set on each batch, before any request is sent.
		  RestSyncronizationContext.SetSynchronizationContext();

      var sentRequests = new List<HttpRequestMessage>();
		  // Iterates over a copy because sending may add to _pendingRequests; entries sent from
		  // the copy are removed afterwards.
		  Dictionary<HttpRequestMessage, RestRequest> pendingRequests = new Dictionary<HttpRequestMessage, RestRequest>(_pendingRequests);
		  foreach (var kvp in pendingRequests)
		  {
        // Checked inside the loop so the in-flight count never exceeds the limit; with a limit of
        // 10 and 7 in flight, at most 3 are sent.
        if (_sentRequests.Count >= _batchSize)
        {
          break;
        }

        var requestMessage = kvp.Key;
  		  var restRequest = kvp.Value;

        if (restRequest.HttpClient == null)
        {
          // Requests without a client stay pending and are retried on later ticks.
          continue;
        }

        SendRequest(requestMessage, restRequest);
        sentRequests.Add(requestMessage);

        _sentRequests.Add(requestMessage, restRequest);
      }

      // Remove the sent requests from the _pendingRequests
		  foreach (var requestMessage in sentRequests)
        _pendingRequests.Remove(requestMessage);

      return true;
		}

    #region Event Handlers

    private void OnTimer(object sender, EventArgs e)
    {
      SendNextBatch();
    }

    #endregion

    #endregion Event Handlers

    /// <summary>
    /// Sets the timer to null, so calling Dispose again does nothing; Start or Stop calls made
    /// after Dispose would throw.
    /// </summary>
    public void Dispose()
    {
      if (_sendRequestsTimer != null)
      {
        _sendRequestsTimer.Stop();
        _sendRequestsTimer.Tick -= OnTimer;
        _sendRequestsTimer.Dispose();
        _sendRequestsTimer = null;
      }
    }

    /// <summary>
    /// Removes every request of requestType or a subclass from both queues. Keys are collected
    /// first because a dictionary cannot change while it is being enumerated. A response that later
    /// arrives for a removed in-flight request makes OnResponseReceived return false.
    /// </summary>
    public void RemoveRequests(Type requestType)
    {
      foreach (var httpRequestMessage in GetRequestList(requestType, _pendingRequests))
      {
        _pendingRequests.Remove(httpRequestMessage);
      }

      foreach (var httpRequestMessage in GetRequestList(requestType, _sentRequests))
      {
        _sentRequests.Remove(httpRequestMessage);
      }
    }

    private static List<HttpRequestMessage> GetRequestList(Type requestType, Dictionary<HttpRequestMessage, RestRequest> requests)
    {
      var requestMessages = new List<HttpRequestMessage>();

      foreach (var kvp in requests)
      {
        var restRequest = kvp.Value;

        if (requestType.IsAssignableFrom(restRequest.GetType()))
        {
          requestMessages.Add(kvp.Key);
        }
      }

      return requestMessages;
    }
  }
}
