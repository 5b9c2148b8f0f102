/*
 * Adds a folder's file and sub-folder counts to the shared record fields; both stay zero when the
 * response omits them.
 */
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  [DataContract]
  internal class JsonFolderData : JsonWildcatRecordData, IWildcatFolderData
  {
    [DataMember]
    int fileCount;

    [DataMember]
    int subFolderCount;

    #region IWildcatFolderData Members

    public int FileCount
    {
      get { return fileCount; }
    }

    public int SubFolderCount
    {
      get { return subFolderCount; }
    }
    #endregion
  }
}
