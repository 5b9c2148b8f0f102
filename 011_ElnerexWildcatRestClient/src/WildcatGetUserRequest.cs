/*
 * Fetches one user's attributes. Execute saves the id and sends a GET to the user path, and the
 * JSON body is read as JsonUserData and copied into a new WildcatUser.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get attributes for a specified user.
  /// </summary>
  public class WildcatGetUserRequest : WildcatRequest
  {
    #region Constructor
    public WildcatGetUserRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetUser;
    }
    #endregion
    #region Internal Methods

    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      JsonUserData userData = HttpResponseUtilities<JsonUserData>.Deserialize (httpResponseMessage);
      // Only the six fields the WildcatUser constructor copies are carried into the result.
      return new WildcatUser (userData);
    }

    #endregion
    #region Public Methods

    public bool Execute (string userId)
    {
      // Saved so that a resend through ResendInternal targets the same user.
      _userId = userId;

      string subPath = UserRequestsUrls.GetUserUrl (_userId);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute (_userId);
    }
    #endregion

    #region Members

    string _userId;
    #endregion
  }
}
