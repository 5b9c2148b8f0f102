using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to check the map limit status associated with a specified account.
  /// <remarks>The CloudConsole URL will return a status of TRUE if the total number of rows in
  /// the account is greater than or equal to the configured max_records_per_account for the
  /// cloud service.</remarks>
  /// </summary>
  public class WildcatGetMapLimitReachedRequest : WildcatRequest
  {
    #region Constructor
    public WildcatGetMapLimitReachedRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetMapLimitReachedStatus;
    }
    #endregion

    #region Public Methods
    public bool Execute (string accountId, string rootFolderId)
    {
      _accountId = accountId;
      _rootFolderId = rootFolderId;

      string subPath = AccountRequestsUrls.GetMapLimitReachedUrl (_accountId, _rootFolderId);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute(_accountId, _rootFolderId);
    }

    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      return bool.Parse (httpResponseMessage.Content.ReadAsString());
    }
    #endregion

    #region Members

    string _accountId;
    string _rootFolderId;
    #endregion
  }
}
