/*
 * Base data contract for user identity fields filled from JSON. JsonAccountUserData and
 * JsonConnectResponseData inherit it, so these members are read from their JSON as well. Getters
 * return the raw strings, null when a key is absent.
 */
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
    [DataContract]
    class JsonUserData : IWildcatUserData
    {
        [DataMember]
        private string displayName;

        [DataMember]
        private string firstName;

        [DataMember]
        private string lastName;

        [DataMember]
        private string emailAddress;

        [DataMember]
        private string userRefId;

        [DataMember]
        private string userStatus;

        public string DisplayName
        {
            get { return displayName; }
        }

        public string EmailAddress
        {
            get { return emailAddress; }
        }

        public string UserRefId
        {
            get { return userRefId; }
        }

      public string FirstName
      {
        get { return firstName; }
      }

      public string LastName
      {
        get { return lastName; }
      }

        public string UserStatus
        {
            get { return userStatus; }
        }
    }
}
