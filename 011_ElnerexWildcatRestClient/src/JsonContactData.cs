/*
 * Read-only contract for a contact, filled from JSON by the data contract serializer and exposed
 * through the contact interface.
 */
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{  
  [DataContract]
  class JsonContactData : IWildcatContact
  {
    [DataMember]
    private string contactRefId;

    [DataMember]
    private string firstName;

    [DataMember]
    private string lastName;

    [DataMember]
    private string primaryEmailAddress;

    public string ContactRefId
    {
      get { return contactRefId; }
    }

    public string PrimaryEmailAddress
    {
      get { return primaryEmailAddress; }
    }

    public string FirstName
    {
      get { return firstName; }
    }

    public string LastName
    {
      get { return lastName; }
    }
  }
}
