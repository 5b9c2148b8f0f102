using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  class PendingRequestsHelper
  {
    /// <summary>
    /// Gets the number or requests in queue
    /// </summary>
    public int RequestCount
    {
      get
      {
        return _requests.Count;
      }
    }

    /// <summary>
    /// Adds a request to be processed later.
    /// </summary>
    /// <param name="request">The request</param>
    public void AddRequest (RestRequest request)
    {
      _requests.Add (request);
    }

    /// <summary>
    /// Inserts a request into the queue
    /// </summary>
    /// <param name="request">The request</param>
    /// <param name="index">The position into the queue</param>
    public void InsertRequest (RestRequest request, int index)
    {
      _requests.Insert (index, request);
    }

    /// <summary>
    /// Cancels a request
    /// </summary>
    /// <param name="request">The request</param>
    /// <returns>True if request was found and canceled</returns>
    public bool CancelRequest (RestRequest request)
    {
      bool found = _requests.Remove (request);

      if (found)
      {
        request.Callback.OnRequestCancelled();
      }

      return found;
    }

    /// <summary>
    /// Cancels all requests that are pending.
    /// </summary>
    public void CancelAllRequests ()
    {
      foreach (RestRequest request in _requests)
      {
        request.Callback.OnRequestCancelled();
      }

      _requests.Clear();
    }

    /// <summary>
    /// Processes requests that have a cancellation pending.
    /// </summary>
    public void ProcessPendingCancellationRequests ()
    {
      List<RestRequest> copy = new List<RestRequest>();

      foreach (RestRequest request in _requests)
      {
        if (request.Callback.CancellationPending)
        {
          request.Callback.OnRequestCancelled();
        }
        else
        {
          copy.Add (request);
        }
      }

      _requests.Clear();
      _requests = copy;
    }

    /// <summary>
    /// Resends all of the requests in the queue
    /// </summary>
    public void ResendAllRequests ()
    {
      foreach (RestRequest request in _requests)
      {
        request.Resend();
      }
      _requests.Clear();
    }

    // Member variables

    protected List<RestRequest> _requests = new List<RestRequest>();
  }
}
