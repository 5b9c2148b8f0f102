/*
 * Data contract for one ACL entry, filled from JSON by DataContractJsonSerializer into private
 * fields. The same object implements both the user and group ACL interfaces, and the aclType value
 * decides which view it hands out.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  [DataContract]
  class JsonAclData : IWildcatUserAclData, IWildcatGroupAclData
  {
    [DataMember]
    private string aclType;

    [DataMember]
    private string aclGroupName;

    [DataMember]
    private string userRefId;

    [DataMember]
    private string accountRole;

    [DataMember]
    private string invitationStatus;

    [DataMember]
    private string emailAddress;

    [DataMember]
    private string firstName;

    [DataMember]
    private string lastName;

    [DataMember]
    private List<string> permissions;

    public IWildcatUserAclData UserAclData
    {
      // Returns this object only when aclType equals "USER" exactly, since the comparison is
      // case-sensitive; any other value, null included, gives null, so callers must null-check
      // before use.
      get { return aclType == "USER" ? this : null; }
    }

    public IWildcatGroupAclData GroupAclData
    {
      // Same rule as UserAclData with "GROUP"; an entry of any other type yields null from both
      // properties.
      get { return aclType == "GROUP" ? this : null; }
    }

    public string AclType
    {
      get { return aclType; }
    }

    public string AclGroupName
    {
      get { return aclGroupName; }
    }

    public string AccountRole
    {
      get { return accountRole; }
    }

    public string UserRefId
    {
      get { return userRefId; }
    }

    public string InvitationStatus
    {
      get { return invitationStatus; }
    }

    public string EmailAddress
    {
      get { return emailAddress; }
    }

    public string FirstName
    {
      get { return firstName; }
    }

    public string LastName
    {
      get { return lastName; }
    }

    public List<string> Permissions
    {
      get { return permissions; }
    }
  }
}
