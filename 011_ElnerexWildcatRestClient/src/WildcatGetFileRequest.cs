/*
 * Fetches one file record by id with a GET on the item path. The response handling comes from the
 * WildcatFileRequest base, and the stored id lets a resend repeat the call.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a specific Wildcat file.
  /// </summary>
  public class WildcatGetFileRequest : WildcatFileRequest
  {
    #region Constructor
    public WildcatGetFileRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetFile;
    }
    #endregion

    #region Public Methods

    public bool Execute (string fileId)
    {
      _fileId = fileId;

      // This is the same item path the delete and rename requests use; only the HTTP method
      // differs.
      string subPath = RecordRequestsUrls.GetItemUrl(_fileId);
      return SendGetRequest(subPath);
    }
    internal override bool ResendInternal ()
    {
      return Execute(_fileId);
    }
    #endregion

    #region Members

    string _fileId;
    #endregion
  }
}
