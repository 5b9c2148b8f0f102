/*
 * Adds the file-only fields to the shared record fields read from a response body. The file list
 * requests wrap each instance in a WildcatFile.
 */
using System;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  [DataContract]
  internal class JsonFileData : JsonWildcatRecordData, IWildcatFileData
  {
    [DataMember]
    string contentUrl;

    [DataMember]
    bool checkedOut;

    [DataMember]
    string checkedOutBy;

    /// <summary>
    /// Nullable so a response without a checkout time still deserializes; CheckedOutDate passes the
    /// value, null or not, straight to JsonUtilities.ConvertTimeDate.
    /// </summary>
    [DataMember]
    long? checkedOutDate;

    #region IWildcatFileData Members

    public string ContentUrl
    {
      get { return contentUrl; }
    }

    public bool CheckedOut
    {
      get { return checkedOut; }
    }

    public DateTime CheckedOutDate
    {
      get { return JsonUtilities.ConvertTimeDate (checkedOutDate); }
    }

    public string CheckedOutBy
    {
      get { return checkedOutBy; }
    }
    #endregion
  }
}
