/*
 * Delete request that passes the item ids and the delete URL to the shared base implementation.
 */
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  public class WildcatDeleteRecordsRequest : WildcatDeleteRecordsRequestBase
  {
    public WildcatDeleteRecordsRequest(RestRequestCallback callback)
      : base(callback, RestRequestType.DeleteRecords)
    {
    }

    public bool Execute(List<string> itemIds)
    {
      return Execute(itemIds, RecordRequestsUrls.GetDeleteUrl());
    }
  }
}
