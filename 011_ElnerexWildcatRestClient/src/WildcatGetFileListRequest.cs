using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a list of <see cref="WildcatFile"/> objects.
  /// <remarks>
  /// The response data includes a valid session identifier and the retrieved list of File assets, each describing
  /// the non-deleted File assets underneath the parent folder specified in the request.Each entry also describes
  /// whether the asset has been checked out and who has the lock.</remarks>
  /// </summary>
  public class WildcatGetFileListRequest : WildcatFileListRequest
  {
    #region Constructor
    public WildcatGetFileListRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetFiles;
    }
    #endregion

    #region Public Methods

    public bool Execute (string parentFolderId)
    {
      return Execute (parentFolderId, false);
    }
    public bool Execute (string parentFolderId, bool showDeleted)
    {
      _parentFolderId = parentFolderId;
      _showDeleted = showDeleted;

      string subPath = RecordRequestsUrls.GetFilesUrl (parentFolderId, showDeleted);
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute (_parentFolderId, _showDeleted);
    }
    #endregion

    #region Members

    string _parentFolderId;
    bool _showDeleted;
    #endregion
  }
}
