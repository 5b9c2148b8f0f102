/*
 * Sends a DELETE to the item path built from a file id, and keeps the id so a resend repeats the
 * same call.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to delete a Wildcat file.
  /// </summary>
  public class WildcatDeleteFileRequest : WildcatRequest
  {
    #region Constructor
    public WildcatDeleteFileRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.DeleteFile;
    }
    #endregion

    #region Public Methods
    public bool Execute (string fileId)
    {
      // Stored before sending, because ResendInternal rebuilds the request from this field alone.
      _fileId = fileId;

      string subPath = RecordRequestsUrls.GetItemUrl (fileId);
      return SendDeleteRequest (subPath);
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
