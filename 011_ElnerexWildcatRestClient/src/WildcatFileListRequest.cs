/*
 * Gives the file list and file search requests a shared response step: the body is deserialized as
 * a list of JsonFileData and each entry is wrapped in a WildcatFile in the same order.
 */
using Microsoft.Http;
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a list of files from the service.
  /// </summary>
  public abstract class WildcatFileListRequest : WildcatRequest
  {
    #region Constructor
    protected WildcatFileListRequest (RestRequestCallback callback) : base (callback)
    {
    }
    #endregion

    #region Internal Methods

    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      List<JsonFileData> filesData = HttpResponseUtilities<List<JsonFileData>>.Deserialize (
        httpResponseMessage);

      List<WildcatFile> wildCatFiles = new List<WildcatFile>();
      // An empty JSON array yields an empty list; subclasses supply the URL and the resend logic.
      foreach (JsonFileData fileData in filesData)
      {
        wildCatFiles.Add (new WildcatFile (fileData));
      }
      return wildCatFiles;
    }
    #endregion
  }
}
