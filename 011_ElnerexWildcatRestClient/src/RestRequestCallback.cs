/*
 * Base callback that receives the lifecycle of one REST request through virtual no-op hooks that
 * subclasses override. The internal Process methods set IsSuccessful before calling a hook and
 * discard any exception it throws. A faulty override therefore cannot disrupt response handling.
 * Requests set RequestType in their constructors, and IsValid depends on it.
 */
using System;
using System.Net;

namespace Elnerex.Wildcat.RestClient
{
  public class RestRequestCallback
  {
    private RestRequestType _requestType = RestRequestType.Unspecified;

    /// <summary>
    /// Leaves RequestType Unspecified until a request's constructor assigns it.
    /// </summary>
    protected RestRequestCallback()
    {
    }

    internal RestRequestCallback(RestRequestType requestType)
    {
      RequestType = requestType;
    }

    #region Event Handlers

    #region Call Through

    public virtual void OnBeforeSendRequest()
    {}

    public virtual void OnSendRequestFailed(Exception exception)
    {}

    public virtual void OnRequestResent()
		{}

    public virtual void OnRequestComplete()
    {}

    public virtual void OnRequestCancelled()
    {}

	  public virtual void OnRequestFailed(IRestRequestError errorInfo, bool retrying)
    {}

    #endregion Call Through

    #endregion Event Handlers

    #region Properties

    public bool IsSuccessful { get; set; }

    public object Result { get; internal set; }

    public int ResendAttempts { get; internal set; }

    public bool CancellationPending { get; internal set; }

    public RestRequestType RequestType
    {
      get { return _requestType; }
      internal set { _requestType = value; }
    }

    public bool IsValid
    {
      // An Unspecified type makes RestAccessManager treat the response as BadRequest.
      get { return RequestType != RestRequestType.Unspecified; }
    }

    #endregion Properties

    #region Methods

    #region Internal

    internal void ProcessSuccessfulRequest()
    {
      // Set before the hook runs, so an override already sees the outcome.
      IsSuccessful = true;

      try
      {
        OnRequestComplete();
      }
      catch (Exception)
      {}
    }

    internal void ProcessFailedRequest(Exception exception, HttpStatusCode httpStatusCode, int wildcatStatusCode, bool retrying)
    {
      IsSuccessful = false;

      try
      {
        OnRequestFailed(new RestRequestError(exception, httpStatusCode, wildcatStatusCode), retrying);
      }
      catch (Exception)
      {}
    }

    internal void ProcessPendingCancellationRequest()
    {
      IsSuccessful = false;

      try
      {
        OnRequestCancelled();
      }
      catch (Exception)
      {}
    }

    #endregion Internal

    #region User

    /// <summary>
    /// Only sets a flag; the request still runs, and when its response arrives RestAccessManager
    /// calls OnRequestCancelled instead of the success or failure hooks.
    /// </summary>
    public void CancelRequest()
    {
      CancellationPending = true;
    }

    #endregion User

    #endregion Methods
  }
}
