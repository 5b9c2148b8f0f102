/*
 * Copy request that posts a "copy" operation through WildcatMultiRecordRequest, for a list of
 * items or one item, into a target folder. The JSON reply is turned into WildcatFile objects.
 */
using System.Collections.Generic;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public class WildcatCopyRecordsRequest : WildcatMultiRecordRequest
  {
    public WildcatCopyRecordsRequest(RestRequestCallback callback) : base(callback)
    {
      callback.RequestType = RestRequestType.CopyRecords;
    }

    public bool Execute(List<string> ids, List<string> newFileNames, string folderId)
    {
      RequestData = new MultiRecordRequestData("copy", folderId, ids, newFileNames);
      return Execute();
    }

    public bool Execute(string itemId, string newFileName, string folderId)
    {
      RequestData = new MultiRecordRequestData("copy", folderId, itemId, newFileName);
      return Execute();
    }

    internal override object DeserializeResponse(HttpResponseMessage httpResponseMessage)
    {
      // Builds one WildcatFile per returned entry, in the order the server returned them.
      List<JsonFileData> jsonFileDatas = HttpResponseUtilities<List<JsonFileData>>.Deserialize(httpResponseMessage);
      List<WildcatFile> wildcatFiles = new List<WildcatFile>();
      foreach (JsonFileData jsonData in jsonFileDatas)
      {
        wildcatFiles.Add(new WildcatFile(jsonData));
      }
     return wildcatFiles;
    }
  }
}
