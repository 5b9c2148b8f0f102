/*
 * Renames a file with a PUT to its item path. The body is built by CreateContent with the new name
 * under the key name.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to rename a Wildcat <see cref="WildcatFile"/>.
  /// </summary>
  public class WildcatRenameFileRequest : WildcatFileRequest
  {
    #region Constructor
    public WildcatRenameFileRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.RenameFile;
    }
    #endregion

    #region Public Methods
    public bool Execute (string fileId, string newName)
    {
      // Both fields are set before sending so ResendInternal replays the rename with the same file
      // and name.
      _fileId = fileId;
      _newName = newName;

      string subPath = RecordRequestsUrls.GetItemUrl (fileId);
      HttpContent content = CreateContent ("name", newName);
      return SendPutRequest (subPath, content);
    }

    internal override bool ResendInternal ()
    {
      return Execute (_fileId, _newName);
    }
    #endregion

    #region Members

    string _fileId;
    string _newName;
    #endregion
  }
}
