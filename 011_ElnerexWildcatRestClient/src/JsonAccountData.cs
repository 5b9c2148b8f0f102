/*
 * Holds one account as read from a response body by the DataContract serializer, and exposes each
 * serialized field through a read-only IWildcatAccountData property. The connect request reads
 * Role from each entry and stores it next to the WildcatAccount it builds.
 */
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  [DataContract]
  internal class JsonAccountData : IWildcatAccountData
  {
    [DataMember]
    string accountRefId;

    [DataMember]
    string accountName;

    [DataMember]
    string description;

    [DataMember]
    string accountType;

    [DataMember]
    string ownerEmail;

    /// <summary>
    /// Exposed as Role; the connect response keeps it as the dictionary value paired with each
    /// account.
    /// </summary>
    [DataMember]
    string role;

    #region IWildcatAccountData Members

    public string AccountRefId
    {
      get { return accountRefId; }
    }

    public string AccountName
    {
      get { return accountName; }
    }

    public string Description
    {
      get { return description; }
    }

    public string AccountType
    {
      get { return accountType; }
    }

    public string Role
    {
      get { return role; }
    }

    public string OwnerEmail
    {
      get {return ownerEmail;}
    }
    #endregion
  }
}
