using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Defines a class that sends HTTP requests for communicating with the Wild Cat cloud service.  This class
  /// derives from <see cref="RestClient"/>.
  /// </summary>
  public class WildcatClient : RestClient
  {
    #region Public Methods

    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatClient"/> class.
    /// </summary>
    /// <param name="requestSender">The object that sends HTTP requests.</param>
    /// <param name="sendCompletedCallback">
    /// The method that defines the callback function that is executed when a
    /// request has been sent.
    /// <seealso cref="RequestSender.SendCompleted"/>
    /// </param>
    internal WildcatClient (RequestSender requestSender, EventHandler<SendCompletedEventArgs> sendCompletedCallback)
      : base (requestSender)
    {
      SendCompletedCallback = sendCompletedCallback;

      // default maximum number of resend attempts before request fails:
      MaximumResendAttempts = 5;
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Gets or sets the user id string (i.e., the email address to which the Wild Cat account is registered).
    /// <remarks>This property is set when <see cref="WildcatClient.Connect"/> is called.</remarks>
    /// </summary>
    public string UserId
    {
      get;
      set;
    }

    /// <summary>
    /// Gets or sets the user password authentication string.
    /// <remarks>This property is set when <see cref="WildcatClient.Connect"/> is called.</remarks>
    /// </summary>
    public string Password
    {
      get;
      set;
    }

    /// <summary>
    /// Gets or sets the pathname on disk of the user certificate.  The certificate file is located in the host
    /// application's installation directory.
    /// </summary>
    public string CertificatePath
    {
      get;
      set;
    }

    /// <summary>
    /// Gets or sets the certificate password.
    /// </summary>
    public string CertificatePassword
    {
      get;
      set;
    }

    /// <summary>
    /// Gets or sets a string that will be sent in the user agent key in the HTTP header. This string identifies
    /// the host application in request headers.
    /// </summary>
    public string UserAgent
    {
      get;
      set;
    }

    /// <summary>
    /// Gets or sets an interface that defines methods for notifying the host application when the client object is
    /// populated with data obtained from the cloud service.
    /// </summary>
    public IWildcatClientNotifications RestClientNotifications
    {
      get;
      set;
    }
    #endregion

    #region Internal Properties

    /// <summary>
    /// Gets or sets an indication whether re-authenticating is in progress.
    /// </summary>
    internal bool Reconnecting { get; set; }

    #endregion

    #region Public Methods

    /// <summary>
    /// Sets the connection timeout.
    /// </summary>
    /// <param name="seconds">The connection timeout</param>
    public void SetConnectionTimeout(int seconds)
    {
      if (seconds > 0)
      {
        _connectionTimeout = new TimeSpan(0, 0, seconds);

        if (HttpClient != null)
        {
          HttpClient.TransportSettings.ConnectionTimeout = _connectionTimeout;
        }
      }
    }

    /// <summary>
    /// Gets and sets the maximum number of times a REST request will be resend before it fails.
    /// </summary>
    public int MaximumResendAttempts { get; set; }

    /// <summary>
    /// Connects to the cloud service using the configuration settings.
    /// </summary>
    /// <param name="callback">The <see cref="RestRequestCallback"></see> object that defines the callback to be executed
    /// when the request completes</param>
    /// <returns>Indicates if the request to connect was sent successfully or not.</returns>
    public bool Connect (RestRequestCallback callback)
    {
      if (HttpClient == null)
      {
        return false;
      }

      WildcatConnectRequest connectRequest = new WildcatConnectRequest (callback);
      return connectRequest.Execute (UserId, Password);
    }

    /// <summary>
    /// Connects to the cloud service related to the specified url using the authentication information provided.
    /// </summary>
    /// <param name="url">The URL of the service</param>
    /// <param name="userId">The user id sent to the cloud service</param>
    /// <param name="password">The password sent to the cloud service</param>
    /// <param name="callback">Callback interface invoked when the request is completed</param>
    /// <returns>If the request is sent successfully</returns>
    public bool Connect (string url, string userId, string password, RestRequestCallback callback)
    {
      try
      {
        Initialize (url, userId, password);

        return Connect (callback);
      }
      catch (Exception)
      {
        return false;
      }
    }

    /// <summary>
    /// Authenticates with the cloud service using both user id/password and user id/certificate authentication.
    /// </summary>
    /// <param name="url">The URL of the service</param>
    /// <param name="userId">The user id sent to the cloud service</param>
    /// <param name="password">The password sent to the cloud service</param>
    /// <param name="certificatePath">The path to the user certificate file</param>
    /// <param name="certificatePassword">The password to decrypt the user certificate</param>
    /// <param name="userAgent">A user agent string describing the application making the request</param>
    /// <param name="callback">Callback interface invoked when the request is completed</param>
    /// <returns>If the request is sent successfully</returns>
    public bool Connect (string url, string userId, string password, string certificatePath, string certificatePassword,
      string userAgent, RestRequestCallback callback)
    {
      try
      {
        Initialize (url, userId, password);
        SetCertificate (certificatePath, certificatePassword, userAgent);

        return Connect (callback);
      }
      catch (Exception)
      {
        return false;
      }
    }

    /// <summary>
    /// Creates and sends a REST request to the cloud service to terminate the session, which will
    /// disconnect the session to the cloud service and invalidate the user's current session id.
    /// </summary>
    /// <param name="callback">Callback interface invoked when the request is completed</param>
    /// <returns>If the request is sent successfully</returns>
    public bool Disconnect (RestRequestCallback callback)
    {
      if (HttpClient == null)
      {
        return false;
      }

      WildcatDisconnectRequest disconnectRequest = new WildcatDisconnectRequest (callback);
      return disconnectRequest.Execute();
    }

    /// <summary>
    /// Sets values for managing resending pending REST requests using an exponential backoff policy.
    /// </summary>
    /// <param name="baseDelay">The amount of time in milliseconds between when the request resender object will invoke
    /// the method that resends requests that failed.</param>
    /// <param name="adaptiveDelay">Indicates if the delay timing between resending a request will be based on
    /// an exponential back off policy.</param>
    public void ConfigureRestRequestsResender (int baseDelay, bool adaptiveDelay)
    {
      _restRequestsResender.BaseDelay = baseDelay;
      _restRequestsResender.UseAdaptiveDelay = adaptiveDelay;
    }

    /// <summary>
    /// Terminates the connection to the cloud service and releases all resources used by this object.
    /// </summary>
    public override void Dispose ()
    {
      Terminate();
      _restRequestsResender.Dispose();

      base.Dispose();
    }

    #endregion

    #region Internal Methods

    /// <summary>
    /// Re-authenticates with the cloud service when the current session id expires in the middle of
    /// processing requests.
    /// </summary>
    /// <returns>Indicates if the request to re-authenticate was sent successfully or not.</returns>
    internal bool Reconnect ()
    {
      if (Reconnecting)
      {
        return true;
      }

      Reconnecting = true;

      if (RestClientNotifications != null)
      {
        RestClientNotifications.OnReconnecting();
      }

      if (_reconnectRequest == null)
      {
        _reconnectCallback = new WildcatReconnectCallback();
        _reconnectRequest = new WildcatReconnectRequest (_reconnectCallback);
      }

      LogWriter.LogInfo ("Sending reconnect request");

      return _reconnectRequest.Execute (UserId, Password);
    }

    /// <summary>
    /// Processes the cookies returned with the response. The session cookie is saved as a default header
    /// so that it will be submitted with future requests.
    /// </summary>
    /// <remarks>This method is called internally.</remarks>
    /// <param name="request"> The request associated with the response.</param>
    /// <param name="cookies">The cookies returned with the response.</param>
    internal void ProcessResponseCookies (WildcatRequest request, Dictionary<string, string> cookies)
    {
      string sessionCookie = null;

      if (request is WildcatConnectRequest && cookies != null && cookies.TryGetValue ("JSESSIONID", out sessionCookie))
      {
        Microsoft.Http.Headers.HeaderValues<Microsoft.Http.Headers.Cookie> cookie = HttpClient.DefaultHeaders.Cookie;
        cookie.Clear();
        cookie.AddString (sessionCookie);
      }
    }

    internal void ResendRequestsWaitingForNewSessionId ()
    {
      if (_requestsWaitingForNewSessionId.RequestCount > 0)
      {
        _requestsWaitingForNewSessionId.ResendAllRequests();
      }
    }

    internal void AddRequestToResenderQueue (RestRequest request)
    {
      //
      // We need to insert reconnect requests (which is a subclass of connect requests) at the
      // beginning of the resender queue to make sure that it is resent before other requests
      //
      if (request is WildcatReconnectRequest)
      {
        _restRequestsResender.InsertRequest (request, 0);
      }
      else
      {
        _restRequestsResender.AddRequest (request);
      }
    }

    internal void AddRequestWaitingForNewSessionId (RestRequest request)
    {
      _requestsWaitingForNewSessionId.AddRequest (request);
    }

    protected internal void Terminate ()
    {
      //
      // Stop resending and sending Wildcat requests
      //
      _restRequestsResender.Stop();
      CancelAllPendingRequests();
      RequestSender.RemoveRequests (typeof (WildcatRequest));

      //
      // Now call the base class
      //
      base.Terminate();
    }
    internal void CancelAllPendingRequests ()
    {
      _restRequestsResender.CancelAllRequests();
      _requestsWaitingForNewSessionId.CancelAllRequests();
    }
    #endregion

    #region Private Methods

    /// <summary>
    /// Sets the user certificate to be presented to the cloud service server by the client object for authentication.
    /// <note>Note: The cloud service may require that both user id/password authentication and user id/certificate
    /// authentication be sent as clear text in the HTTP header. The exact requirement is determined by the specific
    /// cloud service.</note>
    /// </summary>
    /// <param name="certificatePath">The path to the user certificate file</param>
    /// <param name="certificatePassword">The password to decrypt the user certificate</param>
    /// <param name="userAgent">A user agent string describing the application making the request</param>
    /// <returns>If the request is sent successfully</returns>
    private bool SetCertificate (string certificatePath, string certificatePassword, string userAgent)
    {
      if (HttpClient == null)
      {
        return false;
      }

      //
      // If a certificate is already set it's OK; we just let the call go through
      //
      if (HttpClient.TransportSettings.ClientCertificates.Count > 0)
      {
        return true;
      }

      //
      // If any of the parameters are NULL, then we indicate failure
      //
      if (string.IsNullOrEmpty (certificatePath) || !System.IO.File.Exists (certificatePath) ||
        string.IsNullOrEmpty (certificatePassword) || string.IsNullOrEmpty (userAgent))
      {
        return false;
      }
      try
      {
        System.Security.Cryptography.X509Certificates.X509Certificate cert =
            new System.Security.Cryptography.X509Certificates.X509Certificate2 (certificatePath, certificatePassword);
        HttpClient.TransportSettings.ClientCertificates.Add (cert);

        //
        // HttpClient requires a user agent in the header to target certain clients
        //
        HttpClient.DefaultHeaders.UserAgent = new Microsoft.Http.Headers.ProductOrComment (
          new Microsoft.Http.Headers.Product (userAgent));
      }
      catch (Exception)
      {
        return false;
      }

      CertificatePath = certificatePath;
      CertificatePassword = certificatePassword;
      UserAgent = userAgent;

      return true;
    }

    /// <summary>
    /// Initialize the Wildcat client
    /// </summary>
    /// <param name="url">The connection URL</param>
    /// <param name="userId">The user ID</param>
    /// <param name="password">The password</param>
    private void Initialize (string url, string userId, string password)
    {
      UserId = userId;
      Password = password;

      //
      // Create and initialize the requestSender object
      //
      if (HttpClient == null)
      {
        HttpClient = new HttpClient (new Uri (url));

        if (_connectionTimeout != TimeSpan.Zero)
        {
          HttpClient.TransportSettings.ConnectionTimeout = _connectionTimeout;
        }

        HttpClient.SendCompleted += SendCompletedCallback;
        _restRequestsResender.Start();
      }
    }
    #endregion

    #region Private types

    /// <summary>
    /// Determines if the HTTP status code of the response message is one that indicates that the Session Id
    /// used in the request is invalid
    /// </summary>
    /// <param name="httpStatusCode">The HTTP status code of the response message</param>
    /// <param name="wildcatStatusCode">The internal WildCat status code from the response body</param>
    /// <returns>If the SessionId was not valid</returns>
    internal static bool IsInvalidSessionIdFailure (System.Net.HttpStatusCode httpStatusCode,
      int wildcatStatusCode)
    {
      return (wildcatStatusCode == 4000
        || wildcatStatusCode == 4001
        || wildcatStatusCode == 10033
        || wildcatStatusCode == 10054
        || wildcatStatusCode == 30007
        || wildcatStatusCode == 30001
        || wildcatStatusCode == 30005
        || wildcatStatusCode == 30008);
    }
    #endregion

    #region Members

    //
    // Members that can be set via configuration
    //
    TimeSpan _connectionTimeout = new TimeSpan (0);

    //
    // These are members that are set internally
    //
    WildcatReconnectRequest _reconnectRequest;
    WildcatReconnectCallback _reconnectCallback;

    PendingRequestsHelper _requestsWaitingForNewSessionId = new PendingRequestsHelper();
    RestRequestsResender _restRequestsResender = new RestRequestsResender();
    #endregion
  }
}
