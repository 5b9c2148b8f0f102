/*
 * Destroy request that uses the shared delete flow with the destroy URL.
 */
using System.Collections.Generic;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public class WildcatDestroyRecordsRequest : WildcatDeleteRecordsRequestBase
  {
    public WildcatDestroyRecordsRequest(RestRequestCallback callback) : base(callback, RestRequestType.DestroyRecords)
    {
    }

    public bool Execute(List<string> itemIds)
    {
      return Execute(itemIds, RecordRequestsUrls.GetDestroyUrl());
    }

    /// <summary>
    /// Returns null without reading the body, so Results stays unset for this request.
    /// </summary>
    internal override object DeserializeResponse(HttpResponseMessage httpResponseMessage)
    {
      return null;
    }
  }
}
