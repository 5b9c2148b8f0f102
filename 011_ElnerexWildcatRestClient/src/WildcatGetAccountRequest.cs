/*
 * Fetches one account. Execute builds the account path from the id and sends a GET;
 * DeserializeResponse reads the body as JsonAccountData and returns it wrapped in a
 * WildcatAccount.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a specific Wildcat account.
  /// </summary>
  public class WildcatGetAccountRequest : WildcatRequest
  {
    #region Constructor
    public WildcatGetAccountRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetAccount;
    }
    #endregion

    #region Public Methods

    public bool Execute (string accountId)
    {
      // Kept in a field so ResendInternal sends the identical request when the call is retried.
      _accountId = accountId;

      string subPath = AccountRequestsUrls.GetAccountUrl (_accountId);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute(_accountId);
    }


    #endregion
    #region Internal Methods

    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      JsonAccountData accountData = HttpResponseUtilities<JsonAccountData>.Deserialize (httpResponseMessage);
      return new WildcatAccount (accountData);
    }
    #endregion

    #region Members

    string _accountId;
    #endregion
  }
}
