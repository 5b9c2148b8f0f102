/*
 * Move request that sends a "move" operation for several items or one item into a folder, through
 * WildcatMultiRecordRequest.
 */
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  public class WildcatMoveRecordsRequest : WildcatMultiRecordRequest
  {
    public WildcatMoveRecordsRequest(RestRequestCallback callback) : base(callback)
    {
      callback.RequestType = RestRequestType.MoveRecords;
    }

    public bool Execute(List<string> ids, List<string> newItemNames, string folderId)
    {
      RequestData = new MultiRecordRequestData("move", folderId, ids, newItemNames);
      return Execute();
    }

    public bool Execute(string itemId, string newItemName, string folderId)
    {
      RequestData = new MultiRecordRequestData("move", folderId, itemId, newItemName);
      return Execute();
    }
  }
}
