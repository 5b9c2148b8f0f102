/*
 * Lists the users of an account filtered by a role string. Execute stores both arguments and sends
 * a GET to the path built from them, and ResendInternal calls Execute again with the stored
 * values. DeserializeResponse turns the JSON array into WildcatAccountUser objects in the same
 * order.
 */
using Microsoft.Http;
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a collection of <see cref="WildcatAccountUser"/> objects
  /// </summary>
  public class WildcatGetAccountUsersRequest : WildcatRequest
  {
    #region Constructors
    public WildcatGetAccountUsersRequest (RestRequestCallback callback)
      : base (callback)
    {
      callback.RequestType = RestRequestType.GetAccountUsers;
    }
    #endregion

    #region Internal Methods
    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      List<JsonAccountUserData> accountUsersData = HttpResponseUtilities<List<JsonAccountUserData>>.Deserialize (
        httpResponseMessage);

      List<WildcatAccountUser> wildCatAccountUsers = new List<WildcatAccountUser>();
      foreach (JsonAccountUserData accountUserData in accountUsersData)
      {
        // Each entry passes through the WildcatUser base constructor first, and then its
        // invitation status, account role, account status and user type are copied.
        wildCatAccountUsers.Add (new WildcatAccountUser (accountUserData));
      }
      return wildCatAccountUsers;
    }
    #endregion

    #region Public Methods
    public bool Execute (string accountRefId, string accountRole)
    {
      // Both values are stored before sending, since a resend rebuilds the path from these fields
      // only.
      _accountRefId = accountRefId;
      _accountRole = accountRole;

      string subPath = UserRequestsUrls.GetAccountUsersUrl (_accountRefId, _accountRole);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return this.Execute (_accountRefId, _accountRole);
    }
    #endregion

    #region Members

    string _accountRefId;
    string _accountRole;
    #endregion
  }
}
