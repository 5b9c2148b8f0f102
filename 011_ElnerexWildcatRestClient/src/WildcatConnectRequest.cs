using Microsoft.Http;
using System.Collections.Generic;
using System.Globalization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to connect to the Wildcat service.
  /// </summary>
  public class WildcatConnectRequest : WildcatRequest, IProcessResponseCookies
  {
    #region Constructor
    internal WildcatConnectRequest (RestRequestCallback callback): base (callback)
    {
      callback.RequestType = RestRequestType.Connect;
    }
    #endregion

    #region Public Properties
    /// <summary>
    /// Gets the object that encapsulates the results of the connect request, which includes a <see cref="WildcatUser"/> object,
    /// and a dictionary that contains all of the <see cref="WildcatAccount"/> objects and their role for this user.
    /// <seealso cref="WildcatConnectRequest.RequestResults"/>.
    /// </summary>
    public RequestResults Results
    {
      get; internal set;
    }

    #endregion

    #region Internal Methods

    internal bool Execute (string userId, string password)
    {
      _userId = userId;
      _password = password;

      HttpContent content = CreateAuthenticateRequestContent (userId, password);
      return SendPostRequest (_authenticateUrl, content);
    }

    internal override bool ResendInternal ()
    {
      return Execute (_userId, _password);
    }

    internal override void OnRequestSent ()
    {
      WildcatClient.SuspendSendingRequests();
    }

    internal override void OnResponseProcessingStart ()
    {
      WildcatClient.ResumeSendingRequests();
    }

    internal override void OnResponseProcessingEnded ()
    {
      WildcatClient.ResendRequestsWaitingForNewSessionId();
    }

    internal override void OnResponseProcessingFailed ()
    {
      WildcatClient.Terminate();
    }

    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      JsonConnectResponseData connectResponseData = HttpResponseUtilities<JsonConnectResponseData>.Deserialize(
        httpResponseMessage);

      Results = new RequestResults();

      Results.User = new WildcatUser (connectResponseData);
      Results.MjSessionId = connectResponseData.MjSessionId;

      foreach (JsonAccountData accountData in connectResponseData.Accounts)
      {
        Results.Accounts.Add (new WildcatAccount (accountData), accountData.Role);
      }

      return Results;
    }

    void IProcessResponseCookies.ProcessResponseCookies (Dictionary<string, string> cookies)
    {
      WildcatClient.ProcessResponseCookies (this, cookies);
    }
    #endregion

    #region Private Methods

    private static HttpContent CreateAuthenticateRequestContent (string userId, string password)
    {
      userId = JsonUtilities.ConvertSpecialCharacters (userId);
      password = JsonUtilities.ConvertSpecialCharacters (password);

      string format = "{{\"user\":\"{0}\", \"password\":\"{1}\"}}";
      return HttpContent.Create (string.Format (CultureInfo.InvariantCulture, format, userId, password));
    }
    #endregion

    #region Nested Types

    /// <summary>
    /// Encapsulates the results of the connect request, which includes a <see cref="WildcatUser"/> object
    /// and a dictionary that contains all of the <see cref="WildcatAccount"/> objects and their role for this user.
    /// </summary>
    public class RequestResults
    {
      internal RequestResults ()
      {
        Accounts = new Dictionary<WildcatAccount, string>();
      }

      /// <summary>
      /// Gets the session id for the connection.
      /// </summary>
      public string MjSessionId
      {
        get; internal set;
      }

      /// <summary>
      /// Gets the <see cref="WildcatUser"/> object for this connection.
      /// </summary>
      public WildcatUser User
      {
        get;
        internal set;
      }

      /// <summary>
      /// Gets the dictionary that contains all of the <see cref="WildcatAccount"/> objects and their role
      /// for this user.
      /// </summary>
      public Dictionary<WildcatAccount, string> Accounts
      {
        get; internal set;
      }
    }

    #endregion

    #region Members

    string _userId;
    string _password;

    string _authenticateUrl = UserRequestsUrls.AuthenticateUrl;
    #endregion
  }
}
