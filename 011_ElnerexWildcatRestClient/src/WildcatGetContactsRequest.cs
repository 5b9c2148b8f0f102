using Microsoft.Http;
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to get a collection of <see cref="WildcatContact"/> objects. 
  /// <remarks>The response body returns a dictionary array that contains summary-level information about the
  /// contacts (id, console_id, email, displayName, lastModified).</remarks>
  /// </summary>
  public class WildcatGetContactsRequest : WildcatRequest
  {
    #region Constructor
    public WildcatGetContactsRequest (RestRequestCallback callback) : base (callback)
    {
      callback.RequestType = RestRequestType.GetContacts;
    }
    #endregion

    #region Internal Methods
    internal override object DeserializeResponse (HttpResponseMessage httpResponseMessage)
    {
      List<JsonContactData> jsonContactsData = HttpResponseUtilities<List<JsonContactData>>.Deserialize (
        httpResponseMessage);

      List<WildcatContact> wildCatContacts = new List<WildcatContact>();
      foreach (JsonContactData contactData in jsonContactsData)
      {
        wildCatContacts.Add (new WildcatContact (contactData));
      }
      return wildCatContacts;
    }
    #endregion

    #region Public Methods
    public bool Execute ()
    {
      string subPath = ContactRequestsUrls.GetContactsUrl();
      return SendGetRequest (subPath);
    }

    internal override bool ResendInternal ()
    {
      return Execute();
    }
    #endregion
  }
}
