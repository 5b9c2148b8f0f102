/*
 * Undelete request that runs the shared delete flow against the undelete URL.
 */
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  public class WildcatUndeleteRecordsRequest : WildcatDeleteRecordsRequestBase
  {
    public WildcatUndeleteRecordsRequest(RestRequestCallback callback)
      : base(callback, RestRequestType.UndeleteRecords)
    {
    }

    public bool Execute(List<string> itemIds)
    {
      return Execute(itemIds, RecordRequestsUrls.GetUndeleteUrl());
    }
  }
}
