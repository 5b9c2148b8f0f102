using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get search for files using a specified query string. The response body contains the
  /// File assets described by the request along with metadata that describes whether the asset has been checked
  /// out and who has the lock.
  /// </summary>
  public class WildcatSearchFilesRequest : WildcatFileListRequest
  {
    #region Constructor
    public WildcatSearchFilesRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.SearchFiles;
    }
    #endregion

    #region Public Methods

    public bool Execute (string accountRefId, string query)
    {
      _accountRefId = accountRefId;
      _query = query;

      string subPath = RecordRequestsUrls.SearchFilesUrl (accountRefId, query);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute(_accountRefId, _query);
    }
    #endregion

    #region Members

    string _accountRefId;
    string _query;
    #endregion
  }
}
