/*
 * Shared base for the delete, undelete and destroy requests. Each PUTs a JSON array of item ids to
 * its own URL and reads back lists of successful and failed items. Execute stores the ids and URL,
 * so ResendInternal replays the same call.
 */
using System.Runtime.Serialization;
using Microsoft.Http;
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  public abstract class WildcatDeleteRecordsRequestBase : WildcatRequest
  {
    #region Helpers

    public class RequestResults
    {
      internal RequestResults()
      {
      }

      public List<string> SuccessfulItems { get; internal set; }

      public List<string> FailedItems { get; internal set; }
    }

    /// <summary>
    /// Its field names match the JSON keys, so the serializer maps successfulItems and failedItems
    /// directly.
    /// </summary>
    [DataContract]
    protected class ResponseData
    {
      [DataMember]
      public List<string> successfulItems;

      [DataMember]
      public List<string> failedItems;
    }

    #endregion Helpers

    protected List<string> _itemIds;
    protected string _url;

    public RequestResults Results { get; internal set; }

    protected WildcatDeleteRecordsRequestBase(RestRequestCallback callback, RestRequestType requestType) : base(callback)
    {
      callback.RequestType = requestType;
    }

    protected bool Execute(List<string> itemIds, string url)
    {
      _itemIds = itemIds;
      _url = url;

      string json = JsonUtilities.CreateJsonString(_itemIds);
      // The body is a JSON array such as ["a","b"], sent with the form-encoded content type.
      HttpContent textContent = HttpContent.Create(json, wwwFormUrlencodedContentTypeString);
      return SendPutRequest(_url, textContent);
    }

    internal override bool ResendInternal()
    {
      return Execute(_itemIds, _url);
    }

    internal override object DeserializeResponse(HttpResponseMessage httpResponseMessage)
    {
      // Results is set on the request and also returned, so callers can read either one.
      Results = new RequestResults();

      ResponseData responseData = HttpResponseUtilities<ResponseData>.Deserialize(httpResponseMessage);

      Results.SuccessfulItems = responseData.successfulItems;
      Results.FailedItems = responseData.failedItems;

      return Results;
    }
  }
}
