/*
 * Base for requests that send a JSON operation object for several records. An operation name, a
 * target folder, ids and optional new names are serialized, and the result is PUT to the records
 * base path. Execute serializes whatever RequestData holds at that moment. ResendInternal
 * therefore resends the most recent data set by a subclass's Execute.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public abstract class WildcatMultiRecordRequest : WildcatRequest
  {
    protected internal MultiRecordRequestData RequestData { get; set; }

    protected WildcatMultiRecordRequest(RestRequestCallback callback) : base(callback) { }

    protected bool Execute()
    {
      string json = JsonUtilities.CreateJsonString(RequestData);
      HttpContent textContent = HttpContent.Create(json, wwwFormUrlencodedContentTypeString);
      return SendPutRequest(RecordRequestsUrls.BasePath, textContent);
    }

    internal override bool ResendInternal()
    {
      return Execute();
    }

    [DataContract]
    protected internal class MultiRecordRequestData
    {
      [DataMember(Name = "operation")]
      protected string _operation;

      [DataMember(Name = "parentId")]
      protected string _folderId;

      [DataMember(Name = "ids")]
      protected List<string> _ids;

      /// <summary>
      /// When the list is null, EmitDefaultValue = false leaves the "newFileNames" key out of the
      /// JSON.
      /// </summary>
      [DataMember(Name = "newFileNames", EmitDefaultValue = false)]
      private List<string> _newItemNames;

      public MultiRecordRequestData(string operation, string folderId, List<string> ids, List<string> newItemNames)
      {
        _operation = operation;
        _folderId = folderId;
        _ids = ids;
        _newItemNames = newItemNames;
      }

      /// <summary>
      /// Always builds one-element lists; a null newItemName is still added and is written as
      /// "newFileNames":[null].
      /// </summary>
      public MultiRecordRequestData(string operation, string folderId, string itemId, string newItemName)
      {
        _operation = operation;
        _folderId = folderId;

        _ids = new List<string>();
        _ids.Add(itemId);

        _newItemNames = new List<string>();
        _newItemNames.Add(newItemName);
      }
    }
  }
}
