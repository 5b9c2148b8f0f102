using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Elnerex.Wildcat.RestClient
{
  class RestRequestsResender : PendingRequestsHelper, IDisposable
  {
    #region Constructor
    public RestRequestsResender ()
    {
      UseAdaptiveDelay = true;
    }
    #endregion

    /// <summary>
    /// Starts the timer that resends pending requests at a specified interval. 
    /// </summary>
    public void Start ()
    {
      _timer.Interval = BaseDelay;
      _timer.Tick += new EventHandler (OnResendRequestsTimer);
      _timer.Start();
    }

    /// <summary>
    /// Stops the timer that resends pending requests at a specified interval. 
    /// </summary>
    public void Stop ()
    {
      _timer.Stop();
    }

    /// <summary>
    /// Gets or sets an indication whether the resender should change the interval according to the
    /// exponential policy.
    /// </summary>
    public bool UseAdaptiveDelay { get; set; }

    /// <summary>
    /// Gets or sets the base of the exponential backoff in milliseconds.  The delay for the first resend
    /// attempt equals <c>BaseDelay</c>. If <c>UseAdaptiveDelay</c> equals <c>true</c>, the delay for the second
    /// resend attempt equals twice <c>BaseDelay</c>; the third, four times <c>BaseDelay</c> and so on.
    /// </summary>
    public int BaseDelay
    {
      get
      {
        return _baseDelay;
      }

      set
      {
        if (value > 0)
        {
          _timer.Interval = _baseDelay = value;
        }
      }
    }

    /// <summary>
    /// Release the resources occupied by this class.
    /// </summary>
    public virtual void Dispose ()
    {
      _timer.Stop();
      _timer.Tick -= new EventHandler (OnResendRequestsTimer);
      _timer.Dispose();
      _timer = null;
    }

    #region Private Methods

    private void OnResendRequestsTimer (object sender, EventArgs e)
    {
      ResendRequests();
    }

    private void ResendRequests ()
    {
      List<RestRequest> remainingRequests = new List<RestRequest>();

      DateTime now = DateTime.Now;

      foreach (RestRequest request in _requests)
      {
        double elapsed = now.Subtract (request.ResponseReceivedTime).TotalMilliseconds;

        int factor = 1;

        if (UseAdaptiveDelay && request.ResendAttempts > 0)
        {
          // Note that we are using left shift operator for faster calculation of power of 2: 1, 2, 4, 8, ..
          factor = 2 << (request.ResendAttempts - 1);
        }

        if (elapsed >= factor * BaseDelay)
        {
          try
          {
            request.Resend();
          }

          // We don't expect exceptions from Resend() method but this is to be as safe as possible
          catch (Exception ex)
          {
            LogWriter.LogInfo ("Exception during resending REST request: " + ex.Message);

            // The call was not sent due to a failure during a call to InternalSend. Call OnSendRequestFailed to handle it
            request.Callback.OnSendRequestFailed (ex);
          }
        }
        else
        {
          // Requests that are not due yet are kept and copied back to the queue once all
          // due requests have been resent.
          remainingRequests.Add (request);
        }
      }

      _requests.Clear();
      _requests = remainingRequests;
    }
    #endregion

    private Timer _timer = new Timer();
    private int _baseDelay = 10000;
    // 10 seconds
  }
}
