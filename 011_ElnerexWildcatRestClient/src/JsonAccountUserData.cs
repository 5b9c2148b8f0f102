/*
 * Read-only data contract for an account user, deserialized from JSON into private fields and
 * exposed through getters. It adds the account role, invitation, account user status and user type
 * to the fields inherited from JsonUserData.
 */
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
    [DataContract]
    class JsonAccountUserData : JsonUserData, IWildcatAccountUserData
    {
        [DataMember]
        private string invitationStatus;

        [DataMember]
        private string accountRole;

        [DataMember]
        private string accountUserStatus;

        [DataMember]
        private string userType;

        public string InvitationStatus
        {
            get { return invitationStatus; }
        }

        public string AccountRole
        {
            get { return accountRole; }
        }

        public string AccountUserStatus
        {
            get { return accountUserStatus; }
        }

        public string UserType
        {
            get { return userType; }
        }
    }
}
